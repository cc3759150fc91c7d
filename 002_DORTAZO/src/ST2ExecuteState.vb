''' <summary>
''' 処理結果状態
''' </summary>
''' <remarks>
''' </remarks>
Public Enum ST2ExecuteState
#Region "ST2ExecuteState"
    ''' <summary>
    ''' Implicit values run from 0 to 3, and ExecuteOK is 0.
    ''' </summary>
    ExecuteOK                   '正常終了
    ExecuteCancel               'キャンセル
    ExecuteError                '異常終了
    ExecuteExclusive            '排他エラー
#End Region
End Enum
