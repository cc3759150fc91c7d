''' <summary>
''' ST2系ツールバーの標準ボタン一覧
''' </summary>
''' <remarks></remarks>
Public Enum ST2ToolBarButton
#Region "ST2ToolBarButton"
    'Start
    Execute = 1             '実行
    ''' <summary>
    ''' Each button number is a single digit, 1 to 9, because ST2ToolBarGroupType lists buttons
    ''' by digit.
    ''' </summary>
    Delete = 2              '削除
    Clear = 3               'クリア
    ToExcel = 4             'Excel出力
    Serch = 5               '検索
    List = 6                '一覧
    OutPutSetting = 7       '一覧出力設定
    OutPut = 8              '印刷
    Finish = 9              '閉じる
    'End
#End Region
End Enum
