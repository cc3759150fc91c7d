''' <summary>
''' 出力タイプ
''' </summary>
''' <remarks>
''' </remarks>
Public Enum ST2OutPutType
#Region "ST2OutPutType"
    ''' <summary>
    ''' After CrToPrinter = 1 the values continue implicitly, so ToCsvFile = 7 and ToDebugWindow
    ''' = 9.
    ''' </summary>
    RPT_TYPE = 0            'レポートタイプによる動的変更
    CrToPrinter = 1         'Crystal印刷
    CrToExcel               'Crystal Excel出力
    CrToWord                'Crystal Word出力
    CrToAcrobatReader       'Crystal PDF出力
    CrToPreview             'Crystal Preview
    CrToHTML40              'Crystal HTML
    ToCsvFile               '一覧CSVファイル出力
    ToTextFile              '一覧テキストファイル出力
    ToDebugWindow           '一覧デバッグウィンドウ出力

#End Region
End Enum
