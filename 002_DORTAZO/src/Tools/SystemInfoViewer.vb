' Dialog that fills its text boxes at load time with the login, file-path and database connection
' values from the application's system info, then closes when OK is clicked.
Namespace Tools
Public Class SystemInfoViewer

    Public Const FormTypeID As String = "SystemInfoViewer"

    Public Sub New()
        ' Passes FormTypeID and an empty string to the base constructor before the designer builds
        ' the controls.
        MyBase.New(FormTypeID, "")

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加します。

    End Sub

    '***************************************************************************
    '* Form固有イベント
    '***************************************************************************
    Private Sub BT_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_OK.Click
        Me.Close()
    End Sub

    '***************************************************************************
    '* フレームワーク処理
    '***************************************************************************
    Private Sub SystemInfoViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'SystemInfo設定
        TX_LoginId.Text = Common.App.ST2App.GetSystemInfo().GetLoginId
        ' GetSystemInfo is called again for each field, and the values are read only once at load,
        ' so they are not refreshed while the dialog stays open.
        TX_EnvironmentFilePath.Text = Common.App.ST2App.GetSystemInfo().GetEnvironmentFilePath
        TX_ErrLogFilePath.Text = Common.App.ST2App.GetSystemInfo().GetErrLogFilePath
        TX_USERID.Text = Common.App.ST2App.GetSystemInfo().GetConnectUser
        TX_PASSWORD.Text = Common.App.ST2App.GetSystemInfo().GetConnectUserPassword
        TX_TNSNAME.Text = Common.App.ST2App.GetSystemInfo().GetConnectTNSName

    End Sub

End Class
End Namespace
