' Numeric entry box with a configurable number of integer and decimal places. The constructor sets
' right alignment, 0 decimals and 18 integer places. GotFocus removes thousands separators for
' editing, and KeyPress checks each key against sign, dot and length rules. BeforeLostFocus warns
' when the text exceeds the configured lengths, and SetFormatText reformats numeric text with the
' pattern from GetFormatString. CheckNumberLength is the length rule shared by KeyPress and
' BeforeLostFocus; it reads the caret position, so its result depends on where the selection is
' when it runs.
Imports System.ComponentModel.Design.Serialization
Imports System.Runtime.InteropServices

Imports DORTAZO.Common.Util
Imports DORTAZO.Common.Util.ST2CharCodeUtil

Namespace Common.Controls

<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.TextBox))> _
Public Class ST2TextBoxNum

    ''' <summary>
    ''' Integer width used at construction and by KeyPress whenever IntegerLength is 0.
    ''' </summary>
    Dim mDefaultIntegerLength As Integer = 18

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.ImeMode = System.Windows.Forms.ImeMode.Disable
        _DecimalPointLength = 0
        _IntegerLength = Me.mDefaultIntegerLength
        Me.TextAlign = HorizontalAlignment.Right
        Me.Text = Format(Me.Text, GetFormatString)


    End Sub

#Region " プロパティ "

    ' 表示フォーマット定義の為のプロパティです

    '-------------------------------------------------------------
    ' 小数点以下のけた数
    '-------------------------------------------------------------
    Public Property DecimalPointLength() As Integer
        Get
            Return Me._DecimalPointLength
        End Get
        Set(ByVal oLength As Integer)
            Me._DecimalPointLength = oLength
        End Set
    End Property
    Dim _DecimalPointLength As Integer
    '-------------------------------------------------------------
    ' 整数部のけた数
    '-------------------------------------------------------------
    Public Property IntegerLength() As Integer
        Get
            Return Me._IntegerLength
        End Get
        Set(ByVal oLength As Integer)
            Me._IntegerLength = oLength
        End Set
    End Property
    Dim _IntegerLength As Integer

    '-------------------------------------------------------------
    ' 数値の値を返します。
    '-------------------------------------------------------------
    Dim mToValue As Decimal
    ''' <summary>
    ''' Reads 0 for non-numeric text, otherwise Decimal.Parse, whose default style accepts thousands
    ''' separators, so 1,234.50 reads as 1234.50. Setting writes the plain ToString form, without
    ''' separators, until SetFormatText runs.
    ''' </summary>
    Public Property ToValue() As Decimal
        Get
            If Not (IsNumeric(Me.Text)) Or Me.Text Is Nothing Then
                mToValue = Decimal.Parse("0")
            Else
                mToValue = Decimal.Parse(Me.Text)
            End If

            Return mToValue

        End Get
        Set(ByVal Value As Decimal)
            mToValue = Value
            _ValueText = mToValue
            Me.Text = mToValue.ToString

        End Set
    End Property

#End Region

    ''' <summary>
    ''' Non-numeric text, empty included, is left unformatted.
    ''' </summary>
    Protected Overrides Sub SetFormatText()
        If (IsNumeric(Me.Text)) Then
            Me.Text = Format(Decimal.Parse(Me.Text), GetFormatString())
        End If
    End Sub


    ''' <summary>
    ''' Returns True outright when both configured lengths are 0, False when
    ''' ST2NumUtil.GetNumberOfLengthInfo fails, and otherwise whether the part of Text the caret is
    ''' in still fits after AddLen more places. The caret counts as in the decimal part only when it
    ''' is right of a dot that is not the first character. For example, with IntegerLength 5 and 2
    ''' decimals, 123.4 with the caret at the end compares the decimal count plus AddLen with 2.
    ''' With the caret before the dot, the integer count plus AddLen is compared with 5.
    ''' </summary>
    Public Function CheckNumberLength(Optional ByVal AddLen As Integer = 0) As Boolean
        Dim IsCheck As Boolean = False
        Dim RetInt, RetDec As Integer

        'かなり強引に『数値の桁数チェック』をサボる方法
        If Me.DecimalPointLength + Me.IntegerLength = 0 Then
            IsCheck = True
            Return IsCheck
        End If

        If Not (ST2NumUtil.GetNumberOfLengthInfo(Me.Text, RetInt, RetDec)) Then
            Return IsCheck
        End If

        Dim DotPoint As Integer = Me.Text.IndexOf(".")
        If Me.SelectionStart > DotPoint And DotPoint > 0 Then
            If (RetDec + AddLen) > Me.DecimalPointLength Then
                Return IsCheck
            End If
        Else
            If (RetInt + AddLen) > Me.IntegerLength Then
                Return IsCheck
            End If
        End If
        IsCheck = True
        Return IsCheck

    End Function

    '-------------------------------------------------------------
    ' 数値であるかチェックします。
    '-------------------------------------------------------------
    Private Function CheckPeriod(ByVal checkString As String) As Boolean
        Return IsNumeric(checkString)
    End Function
#Region " 表示フォーマット作成用プライベートメソッド "
    '-------------------------------------------------------------
    ' 表示フォーマット作成
    '-------------------------------------------------------------
    Private Function GetFormatString() As String
        Dim DecString, DecimalPointFormat, ret As String
        ' In design mode the result is Nothing.
        If Me.DesignMode Then Exit Function
        DecimalPointFormat = New String("0"c, _DecimalPointLength)

        ' With IntegerLength 0 the grouping pattern is fixed; otherwise it is sized to the current
        ' value, and non-numeric text makes the function return Nothing.
        If _IntegerLength = 0 Then
            DecString = "###,###,###,###,##0"
        Else
            If Not IsNumeric(Text) Then Exit Function

            Dim z As Integer
            Dim Number As Long
            Try
                ' The text is converted to Long and then divided by 1000 until it reaches 0, with
                ' z counting the divisions after the first. VB's / is floating division and
                ' assigning to Long rounds to nearest even. So 1234567 goes 1235, 1, 0, which
                ' gives z 2 and the pattern ###,###,##0, while 500 rounds straight to 0, which
                ' gives z 0 and ##0.
                Number = Text
                z = 0
                Number = Number / 1000
                Do Until Number = 0
                    Number = Number / 1000
                    z = z + 1
                Loop

                DecString = ""
                For cnt As Integer = 0 To z - 1
                    DecString = DecString & New String("#"c, 3) & ","
                Next
                DecString = DecString & New String("#"c, 2) & "0"

            Catch ex0 As DivideByZeroException
                MsgBox(ex0.Message)
            End Try

        End If

        ' Appends a dot and one 0 per decimal place, so 2 places turn ###,##0 into ###,##0.00.
        If _DecimalPointLength = 0 Then
            ret = DecString
        Else
            ret = DecString & "." & DecimalPointFormat
        End If

        Return ret
    End Function
#End Region

#Region " フォームイベント "
    Private Sub ST2TextBoxNum_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If Me.DesignMode Then Return

        '小数点許可チェック
        If e.KeyChar = "." Then
            ' A dot is refused when no decimals are allowed, or when adding it to the end of the
            ' text gives a non-numeric string such as a second dot; the test appends at the end
            ' whatever the caret position.
            If _DecimalPointLength = 0 Then
                e.Handled = True
                Exit Sub
            End If

            If Not CheckPeriod(CType(sender, TextBox).Text & e.KeyChar) Then
                e.Handled = True
                Exit Sub
            End If
        End If


        ' A minus is accepted only with the caret at position 0 and no minus already in the text.
        If e.KeyChar = "-" Then
            If Me.SelectionStart > 0 Then
                MsgBox("マイナス記号は先頭にしか入力できません", MsgBoxStyle.Exclamation)
                e.Handled = True
                Exit Sub
            Else
                ' A minus that replaces the selected leading minus is let through unchecked.
                If Text.IndexOf("-") = 0 And Me.SelectionLength > 0 Then Exit Sub
                If Text.LastIndexOf("-") >= 0 Then
                    MsgBox("マイナス記号は先頭にしか入力できません", MsgBoxStyle.Exclamation)
                    e.Handled = True
                    Exit Sub
                End If
            End If
        End If

        '入力制限
        If (e.KeyChar < "0" Or e.KeyChar > "9") And e.KeyChar <> vbBack And e.KeyChar <> "." And e.KeyChar <> "-" Then
            e.Handled = True
            Exit Sub
        End If

        ' Non-numeric current text, such as empty or a lone minus, skips the length check, so the
        ' first digit typed is never limited.
        If Not IsNumeric(Me.Text) Then
            Exit Sub
        End If

        '数値桁数チェック
        Dim IsOverNum As Boolean
        Try
            ' Only digit keys are length-checked; backspace, dot and minus leave here.
            If Not System.Char.IsNumber(e.KeyChar) Then Return
            IsOverNum = False
            '数値総桁数
            Dim NumberLength As Integer = Me.IntegerLength
            If NumberLength = 0 Then
                NumberLength = mDefaultIntegerLength
            End If
            ' Total allowed length, e.g. IntegerLength 5 and 2 decimals give 7. It is compared
            ' with the full text, including any dot; a minus adds one place.
            NumberLength = NumberLength + Me.DecimalPointLength
            '数値部（整数）
            Dim NumberInt As Integer = 1
            If Me.Text.IndexOf("-") > -1 Then
                NumberLength = NumberLength + 1
            End If

            'パラメータの追加長をプラスしてチェック
            IsOverNum = Not Me.CheckNumberLength(NumberInt)
            If Me.Text.Length > NumberLength Then
                IsOverNum = True
            End If

            If IsOverNum Then
                ' With a selection the digit replaces it, so an over-length result is let through.
                If Me.SelectionLength > 0 Then
                    '範囲選択中
                    IsOverNum = False

                Else
                    IsOverNum = True
                End If
            End If

            If IsOverNum Then
                MsgBox("数値の桁数( " _
                    & Me.IntegerLength.ToString _
                    & "," _
                    & Me.DecimalPointLength.ToString _
                    & ") が最大桁数を超えました", _
                      MsgBoxStyle.Exclamation)
                e.Handled = True
                Exit Sub
            End If


        Catch ex As OverflowException
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

    End Sub


    Dim _ValueText As Decimal


    Private Sub ST2TextBoxNum_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        If Me.DesignMode Then Return

        ' Records the value on entry (0 for non-numeric text); for numeric text it also removes
        ' commas so plain digits are edited, and SetFormatText can add them back.
        If Not (IsNumeric(Me.Text)) Or Me.Text Is Nothing Then
            _ValueText = Decimal.Parse("0")
        Else
            _ValueText = Decimal.Parse(Me.Text)
            Me.Text = Me.Text.Replace(",", "")
        End If


    End Sub

    Dim mDecPointValue As Long

    Dim NumUtil As New ST2NumUtil
    Private Sub ST2TextBoxNum_BeforeLostFocus(ByVal sender As Object, ByVal OldVal As String, ByVal NewVal As String, ByRef HasError As Boolean) Handles Me.BeforeLostFocus
        Dim AddLen As Integer = 0
        ' With a minus in the text the allowed length gains one, since AddLen -1 is added to the
        ' counted length.
        If Me.Text.IndexOf("-") > -1 Then
            AddLen = -1
        End If


        ' Only warns: HasError is left unchanged and the text is not altered.
        If Not (Me.CheckNumberLength(AddLen)) Then
            MsgBox("数値の桁数( " _
                & Me.IntegerLength.ToString _
                & "," _
                & Me.DecimalPointLength.ToString _
                & ") が最大桁数を超えました", _
                  MsgBoxStyle.Exclamation)
            Exit Sub
        End If

    End Sub

#End Region

End Class

End Namespace
