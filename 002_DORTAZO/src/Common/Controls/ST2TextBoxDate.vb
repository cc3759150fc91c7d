' Date entry box that shows bare digits while it has focus and a slashed date otherwise. On focus
' the slashes are stripped, and keystrokes are limited to digits and backspace. Before focus
' leaves, DateState records whether the slashed form of the text is a valid date. SetFormatText
' writes that slashed form back when it is called. The conversion methods and the focus handler
' share the _FormatText and _FlatText fields, and each call overwrites both with the newest raw
' and converted pair.
Imports DORTAZO.Common.Util.ST2DateUtil
Imports DORTAZO.Common.Util.ST2CharCodeUtil
Namespace Common.Controls

<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.TextBox))> _
Public Class ST2TextBoxDate

#Region " ウィンドウズコントロールデザイナで生成されたコード "

    Const NONCHECK_DATE As String = "9999/99/99"

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.MaxLength = 8
        ' The 8-character limit applies only to what the user types; text assigned in code, such
        ' as the slashed form set by SetFormatText, is not cut by MaxLength.
        Me.ImeMode = System.Windows.Forms.ImeMode.Disable
        _DateCheck = True
    End Sub

#End Region

#Region " プロパティ"

#Region " Dateプロパティ "


    ''' <summary>
    ''' False until the first BeforeLostFocus runs, then whatever that check found; ToDate gives a
    ''' date only while this is True.
    ''' </summary>
    Public ReadOnly Property DateState() As Boolean
        Get
            Return Me._DateState
        End Get
    End Property
    Dim _DateState As Boolean

    Public Property DateCheck() As Boolean
        Get
            Return Me._DateCheck
        End Get
        Set(ByVal oIsCheck As Boolean)
            Me._DateCheck = oIsCheck
        End Set
    End Property
    Dim _DateCheck As Boolean

    Dim mText As String


#End Region

#End Region

#Region " メソッド "

#Region "Date変換関数"
    ''' <summary>
    ''' 書式化文字列を返す
    ''' </summary>
    Public Function ToDateText() As String
        ' Same result as TextWithSlash: the raw text goes to _FlatText and its converted form to
        ' _FormatText.
        _FlatText = Me.Text
        _FormatText = ConvDateStringToWithSlash(_FlatText)

        Return _FormatText
    End Function

    ''' <summary>
    ''' スラッシュで整形する
    ''' </summary>
    Public Function TextWithSlash() As String
        _FlatText = Me.Text
        _FormatText = ConvDateStringToWithSlash(_FlatText)

        Return _FormatText
    End Function

    ''' <summary>
    ''' スラッシュをなくす
    ''' </summary>
    Public Function TextWithOutSlash() As String
        _FormatText = Me.Text
        _FlatText = ConvDateStringToRemoveSlash(_FormatText)
        Return _FlatText
    End Function

    ''' <summary>
    ''' Date型を返す
    ''' </summary>
    Public Function ToDate() As Date
        If Me._DateState Then
            If IsDate(Me.Text) Then
                Return CType(Me.Text, System.DateTime)
            Else
                ' Nothing as a Date is Date.MinValue, so a caller cannot tell an empty or invalid
                ' box from that value without checking DateState.
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function

#End Region

#End Region

#Region " イベント "
    Dim _FormatText, _FlatText As String
    Private Sub ST2TextBoxDate_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        ' Keeps the shown text and its slash-free form, then shows the slash-free form so only
        ' digits are edited.
        _FormatText = Me.Text
        _FlatText = ConvDateStringToRemoveSlash(_FormatText)
        Me.Text = _FlatText
    End Sub

    Private Sub ST2TextBoxDate_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus

    End Sub

    Private Sub ST2TextBoxDate_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' Digits and backspace pass; every other key, the slash included, is swallowed.
        If (e.KeyChar < "0" Or e.KeyChar > "9") And e.KeyChar <> vbBack Then
            e.Handled = True
            Exit Sub
        End If

        Dim DateStr As String
        DateStr = Me.Text & e.KeyChar

        Console.WriteLine(DateStr.ToString)

    End Sub

    Private Sub ST2TextBoxDate_BeforeLostFocus(ByVal sender As Object, ByVal OldVal As String, ByVal NewVal As String, ByRef HasError As Boolean) Handles Me.BeforeLostFocus
        ' ToDate gives a date only while the text left in the box is one.
        _DateState = IsDate(Me.TextWithSlash())
    End Sub


    Protected Overrides Sub SetFormatText()


        Dim FormatString As String = Me.TextWithSlash
        ' When TextWithSlash gives an empty string the text is left as it is.
        If FormatString = "" Then
            Exit Sub
        End If
        Me.Text = FormatString
    End Sub

#End Region

End Class

End Namespace
