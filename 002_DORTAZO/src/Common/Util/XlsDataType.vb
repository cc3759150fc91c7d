Namespace Common.Util

    ''' <summary>
    ''' データタイプ
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Enum XlsDataType
        ' MEMO: 実体は整数型

#Region "XlsDataType"
        ''' <summary>
        ''' Implicit values run from 0 to 7. dtNone is 0, which is also the default of an unset
        ''' variable.
        ''' </summary>
        dtNone              '書式設定なし
        dtString            '文字列
        dtNumber            '数値
        dtCommaNumber
        dtDate              '日付
        dtTime
        dtCurrency
        dtAnywayString      '数値文字列でも強制的に文字列として設定
#End Region

    End Enum

End Namespace
