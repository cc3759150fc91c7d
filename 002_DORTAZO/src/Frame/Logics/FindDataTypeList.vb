' Only two values exist: dtString, dtDate, dtTime and dtDateTime all equal 1, while dtNumber,
' dtBool and dtObjecet all equal 0.
Namespace Frame.Logics
    Public Enum FindDataTypeList
        dtString = 1                 'Stringシングル括弧
        dtNumber = 0                 'Stringダブル括弧
        dtDate = 1                   'Stringシングル括弧
        dtTime = 1                   'Stringシングル括弧
        dtDateTime = 1               'Stringシングル括弧
        dtBool = 0                   'Stringダブル括弧
        dtObjecet = 0
    End Enum
End Namespace
