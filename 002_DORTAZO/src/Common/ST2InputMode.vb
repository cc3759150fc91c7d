Namespace Common

    ''' <summary>
    ''' ST2システムカスタムコントロールの入力モード
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Enum ST2InputMode

#Region " ST2半角英数入力モード "

        ''' <summary>半角英数</summary>
        HankakuOnly

        ''' <summary>半角英数ゼロフォーマット</summary>
        HankakuNumZeroFormat

        ''' <summary>半角英数ゼロサプレス</summary>
        HankakuNumZeroSuppress

#End Region

#Region " ST2半角カナ入力モード "

        ''' <summary>半角カナ</summary>
        HankakuKana

#End Region

#Region " ST2全角入力モード "

        'ST2TextBoxStrに必要
        ''' <summary>全角英数</summary>
        Zenkaku

#End Region

    End Enum

End Namespace
