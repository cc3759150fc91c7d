Namespace Frame.Logics
    Public Enum EaseyFieldType
        eString = 0         '文字列
        eNumber             '数値
        eBool               '真偽

        ''' <summary>
        ''' eOther is set explicitly to -1. The others run eString 0, eNumber 1, eBool 2.
        ''' </summary>
        eOther = -1         '未定義

    End Enum
End Namespace
