' Shows a message in a form: a caller stores the text with SetMessageString before the form loads,
' and the Load handler copies it into the LA_Message label.
Imports DORTAZO.Common.App

Namespace Frame.Forms

Partial Public Class MESSAGEForm
    Inherits ST2Form

#Region "Member"
    Public Const FormTypeID As String = "MESSAGE"

    Protected MessageString As String

#End Region ' Member

#Region " Windows フォーム デザイナで生成されたコード "

    Public Sub New()
        MyBase.New("MESSAGE", "")

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' KeyPreveiw無効
        MyBase.KeyPreview = False

    End Sub

#End Region ' Windows フォーム デザイナで生成されたコード 

#Region "Property"

    ' 表示メッセーじ列に値をセットする関数
    Public Sub SetMessageString(ByVal strMessageString As String)
        MessageString = strMessageString
    End Sub

#End Region ' Property

#Region "Initialize"

    Private Sub MESSAGEForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The stored text is read here once, at load, so calling SetMessageString after the form
        ' has loaded does not change the shown text.
        LA_Message.Text = MessageString
    End Sub

#End Region ' Initialize

End Class

End Namespace
