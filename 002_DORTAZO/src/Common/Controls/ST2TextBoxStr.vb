' Keeps a text box within a byte limit and an input mode that sets the IME and, for the numeric
' modes, digit-only typing. TextChanged checks each edit against the limit and rolls it back to
' OriginalText on failure. GotFocus and each accepted edit refresh OriginalText. KeyPress blocks
' non-digit keys, and SetFormatText zero-pads numbers to MaxByte digits. A MaxByte of 0 turns off
' all length and width checks.
Imports DORTAZO.Common.Util
Imports DORTAZO.Common.Util.ST2StringUtil

Namespace Common.Controls

    <System.Drawing.ToolboxBitmap(GetType(TextBox))> _
    Public Class ST2TextBoxStr

        ''' <summary>
        ''' Sets the fields directly rather than through InputMode, so ImeMode and NumericMode stay
        ''' at their defaults until InputMode is assigned.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            'この呼び出しは Windows フォーム デザイナで必要です。
            InitializeComponent()

            _InputMode = ST2InputMode.Zenkaku
            ' Zero means no byte limit: TextChanged returns at once and SetFormatText does no
            ' padding.
            _MaxByte = 0

            ' Windows フォーム デザイナーは InitializeComponent() 呼び出しの後に初期化を追加する
            '必要があります。
        End Sub

#Region "最大バイト数"
        ''**********************************
        ''<summary>
        ''最大バイト数
        ''</summary>
        Private _MaxByte As Integer
        Public Property MaxByte() As Integer
            Get
                Return (Me._MaxByte)
            End Get
            Set(ByVal Value As Integer)
                Me._MaxByte = Value
            End Set
        End Property
#End Region

#Region "入力モード"
        Private _InputMode As ST2InputMode

        ''' <summary>
        ''' True only after InputMode is assigned one of the two numeric modes; KeyPress and
        ''' SetFormatText test it together with _InputMode.
        ''' </summary>
        Private NumericMode As Boolean

        Public Property InputMode() As ST2InputMode
            Get
                Return _InputMode
            End Get
            Set(ByVal Value As ST2InputMode)
                ' Any mode not listed here still gets stored below, but ImeMode and NumericMode
                ' keep their previous values.
                Select Case Value
                    Case ST2InputMode.HankakuNumZeroFormat, ST2InputMode.HankakuNumZeroSuppress
                        NumericMode = True
                        Me.ImeMode = ImeMode.Disable
                    Case ST2InputMode.HankakuOnly
                        NumericMode = False
                        Me.ImeMode = ImeMode.Disable
                    Case ST2InputMode.Zenkaku
                        NumericMode = False
                        Me.ImeMode = ImeMode.Hiragana
                    Case ST2InputMode.HankakuKana
                        NumericMode = False
                        Me.ImeMode = ImeMode.KatakanaHalf
                End Select
                _InputMode = Value
            End Set
        End Property

        ''' <summary>
        ''' Pads a numeric value with leading zeros to MaxByte digits. With MaxByte 5 and Text "42",
        ''' CDec gives 42 and the format "00000" gives "00042".
        ''' </summary>
        Protected Overrides Sub SetFormatText()
            If NumericMode And _InputMode = ST2InputMode.HankakuNumZeroFormat Then
                If IsNumeric(Me.Text) Then
                    If _MaxByte > 0 Then
                        Me.Text = Format(CDec(Me.Text), New String("0"c, _MaxByte))
                    End If
                End If
            End If
        End Sub

#End Region

#Region "イベント"
        ''' <summary>
        ''' Last text that passed the checks; rejected edits are restored from it.
        ''' </summary>
        Private OriginalText As String

        ''' <summary>
        ''' Rolls back any edit that breaks the byte limit. In modes other than Zenkaku, it also
        ''' rolls back an edit where GetByte's count differs from the character count. After a
        ''' rollback the caret goes to the end. Assigning Me.Text raises this handler again, and
        ''' that call sees the restored text.
        ''' </summary>
        Private Sub ST2TextBoxStr_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.TextChanged
            Dim myself As TextBox
            myself = CType(sender, TextBox)
            Console.WriteLine("Sender.text:  {0}", sender.text)

            ' With no limit set, neither check runs and OriginalText is not updated.
            If _MaxByte = 0 Then Exit Sub

            If _InputMode <> ST2InputMode.Zenkaku Then '半角入力
                If myself.Text.Length <> GetByte(myself.Text) Then
                    Me.Text = OriginalText
                    Me.Select(Me.Text.Length, 0)
                    Exit Sub
                End If
            End If

            ' After a rollback here, flow goes on to the next assignment, which then records the
            ' restored text.
            If GetByte(myself.Text) > _MaxByte Then
                Me.Text = OriginalText
                Me.Select(Me.Text.Length, 0)
            End If

            OriginalText = myself.Text
        End Sub

        ''' <summary>
        ''' Takes the starting point for rollbacks when the user enters the box.
        ''' </summary>
        Private Sub ST2TextBoxStr_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
            OriginalText = CType(sender, TextBox).Text
        End Sub

        Private Sub ST2TextBoxStr_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        End Sub

        ''' <summary>
        ''' In the two numeric modes, only 0–9 and Backspace get through; setting Handled drops
        ''' every other key before it reaches the text.
        ''' </summary>
        Private Sub ST2TextBoxNum_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
            If NumericMode And (_InputMode = ST2InputMode.HankakuNumZeroFormat Or _InputMode = ST2InputMode.HankakuNumZeroSuppress) Then
                If (e.KeyChar < "0"c Or e.KeyChar > "9"c) And e.KeyChar <> ControlChars.Back Then
                    e.Handled = True
                End If
            End If
        End Sub

#End Region

    End Class
End Namespace
