''' <summary>
''' ST2系ツールバーの各種モード時のグループ定義列挙体
''' </summary>
''' <remarks></remarks>
Public Enum ST2ToolBarGroupType As Long
#Region "ST2ToolBarGroupType"
    'Start
    All = 123456789
    ''' <summary>
    ''' The digits of each value match ST2ToolBarButton numbers; for example, 1239 reads as Execute
    ''' 1, Delete 2, Clear 3 and Finish 9.
    ''' </summary>
    EndOnly = 9 'Finish
    ReferenceOnly = 39
    EntryNoDelete = 139
    DeleteOnly = 239
    EntryNormal = 1239
    UpdateOnly = 1369
    InquiryOnly = 369
    InquiryAndToExcel = 3469
    UpdateAndToExcel = 13469
    'ここから 印刷を含む
    ReferenceOnlyWithPrint = 3789
    InquiryOnlyWithPrint = 36789
    EntryNoDeleteWithPrint = 13789
    DeleteOnlyWithPrint = 23789
    EntryNormalWithPrint = 123789
    UpdateOnlyWithPrint = 136789
    ''' <summary>
    ''' Same value as ReferenceOnlyWithPrint, so the two names compare equal.
    ''' </summary>
    PrintOnly = 3789
#End Region
End Enum
