''' <summary>
''' ST2機能モード
''' </summary>
''' <remarks>
''' </remarks>
Public Enum ST2FunctionMode

#Region "ST2FunctionMode"

    ''' <summary>
    ''' OPT_MODE is -1, so the other modes run from 0 (NEW_MODE) to 2.
    ''' </summary>
    OPT_MODE = -1          'オプション関連
    NEW_MODE = 0           '新規
    MOD_MODE = 1           '修正
    REF_MODE = 2           '参照

#End Region

End Enum
