Namespace Tools
Partial Class SystemInfoViewer
    Inherits Common.App.ST2Form

#Region " Windows フォーム デザイナーで生成されたコード "

    'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Friend WithEvents BT_OK As Common.Controls.Base.ST2Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TX_LoginId = New Common.Controls.Base.ST2TextBox
        Me.TX_EnvironmentFilePath = New Common.Controls.Base.ST2TextBox
        Me.TX_ErrLogFilePath = New Common.Controls.Base.ST2TextBox
        Me.BT_OK = New Common.Controls.Base.ST2Button
        Me.TX_USERID = New Common.Controls.Base.ST2TextBox
        Me.TX_PASSWORD = New Common.Controls.Base.ST2TextBox
        Me.TX_TNSNAME = New Common.Controls.Base.ST2TextBox
        Me.SuspendLayout()
        '
        'TX_LoginId
        '
        Me.TX_LoginId.DefBackColor = System.Drawing.Color.White
        Me.TX_LoginId.ErrorBackColor = System.Drawing.Color.Red
        Me.TX_LoginId.Location = New System.Drawing.Point(108, 81)
        Me.TX_LoginId.Name = "TX_LoginId"
        Me.TX_LoginId.ReadOnly = True
        Me.TX_LoginId.Size = New System.Drawing.Size(234, 19)
        Me.TX_LoginId.SQLCode = Nothing
        Me.TX_LoginId.TabIndex = 1
        Me.TX_LoginId.Text = ""
        Me.TX_LoginId.ToolTipMessage = ""
        '
        'TX_EnvironmentFilePath
        '
        Me.TX_EnvironmentFilePath.DefBackColor = System.Drawing.Color.White
        Me.TX_EnvironmentFilePath.ErrorBackColor = System.Drawing.Color.Red
        Me.TX_EnvironmentFilePath.Location = New System.Drawing.Point(108, 100)
        Me.TX_EnvironmentFilePath.Name = "TX_EnvironmentFilePath"
        Me.TX_EnvironmentFilePath.ReadOnly = True
        Me.TX_EnvironmentFilePath.Size = New System.Drawing.Size(234, 19)
        Me.TX_EnvironmentFilePath.SQLCode = Nothing
        Me.TX_EnvironmentFilePath.TabIndex = 2
        Me.TX_EnvironmentFilePath.Text = ""
        Me.TX_EnvironmentFilePath.ToolTipMessage = ""
        '
        'TX_ErrLogFilePath
        '
        Me.TX_ErrLogFilePath.DefBackColor = System.Drawing.Color.White
        Me.TX_ErrLogFilePath.ErrorBackColor = System.Drawing.Color.Red
        Me.TX_ErrLogFilePath.Location = New System.Drawing.Point(108, 119)
        Me.TX_ErrLogFilePath.Name = "TX_ErrLogFilePath"
        Me.TX_ErrLogFilePath.ReadOnly = True
        Me.TX_ErrLogFilePath.Size = New System.Drawing.Size(234, 19)
        Me.TX_ErrLogFilePath.SQLCode = Nothing
        Me.TX_ErrLogFilePath.TabIndex = 3
        Me.TX_ErrLogFilePath.Text = ""
        Me.TX_ErrLogFilePath.ToolTipMessage = ""
        '
        'BT_OK
        '
        Me.BT_OK.Location = New System.Drawing.Point(366, 294)
        Me.BT_OK.Name = "BT_OK"
        Me.BT_OK.Size = New System.Drawing.Size(96, 24)
        Me.BT_OK.SQLCode = Nothing
        Me.BT_OK.TabIndex = 7
        Me.BT_OK.Text = "OK"
        Me.BT_OK.ToolTipMessage = ""
        '
        'TX_USERID
        '
        Me.TX_USERID.DefBackColor = System.Drawing.Color.White
        Me.TX_USERID.ErrorBackColor = System.Drawing.Color.Red
        Me.TX_USERID.Location = New System.Drawing.Point(108, 138)
        Me.TX_USERID.Name = "TX_USERID"
        Me.TX_USERID.ReadOnly = True
        Me.TX_USERID.Size = New System.Drawing.Size(234, 19)
        Me.TX_USERID.SQLCode = Nothing
        Me.TX_USERID.TabIndex = 8
        Me.TX_USERID.Text = ""
        Me.TX_USERID.ToolTipMessage = ""
        '
        'TX_PASSWORD
        '
        Me.TX_PASSWORD.DefBackColor = System.Drawing.Color.White
        Me.TX_PASSWORD.ErrorBackColor = System.Drawing.Color.Red
        Me.TX_PASSWORD.Location = New System.Drawing.Point(108, 157)
        Me.TX_PASSWORD.Name = "TX_PASSWORD"
        Me.TX_PASSWORD.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TX_PASSWORD.ReadOnly = True
        Me.TX_PASSWORD.Size = New System.Drawing.Size(234, 19)
        Me.TX_PASSWORD.SQLCode = Nothing
        Me.TX_PASSWORD.TabIndex = 9
        Me.TX_PASSWORD.Text = ""
        Me.TX_PASSWORD.ToolTipMessage = ""
        '
        'TX_TNSNAME
        '
        Me.TX_TNSNAME.DefBackColor = System.Drawing.Color.White
        Me.TX_TNSNAME.ErrorBackColor = System.Drawing.Color.Red
        Me.TX_TNSNAME.Location = New System.Drawing.Point(108, 176)
        Me.TX_TNSNAME.Name = "TX_TNSNAME"
        Me.TX_TNSNAME.ReadOnly = True
        Me.TX_TNSNAME.Size = New System.Drawing.Size(234, 19)
        Me.TX_TNSNAME.SQLCode = Nothing
        Me.TX_TNSNAME.TabIndex = 10
        Me.TX_TNSNAME.Text = ""
        Me.TX_TNSNAME.ToolTipMessage = ""
        '
        'SystemInfoViewer
        '
        Me.AcceptButton = Me.BT_OK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 12)
        Me.ClientSize = New System.Drawing.Size(475, 329)
        Me.Controls.Add(Me.TX_TNSNAME)
        Me.Controls.Add(Me.TX_PASSWORD)
        Me.Controls.Add(Me.TX_USERID)
        Me.Controls.Add(Me.TX_ErrLogFilePath)
        Me.Controls.Add(Me.TX_EnvironmentFilePath)
        Me.Controls.Add(Me.TX_LoginId)
        Me.Controls.Add(Me.BT_OK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = FormTypeID
        Me.Text = "システム情報"
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents TX_LoginId As Common.Controls.Base.ST2TextBox
    Friend WithEvents TX_EnvironmentFilePath As Common.Controls.Base.ST2TextBox
    Friend WithEvents TX_ErrLogFilePath As Common.Controls.Base.ST2TextBox
    Friend WithEvents TX_USERID As Common.Controls.Base.ST2TextBox
    Friend WithEvents TX_PASSWORD As Common.Controls.Base.ST2TextBox
    Friend WithEvents TX_TNSNAME As Common.Controls.Base.ST2TextBox

End Class
End Namespace
