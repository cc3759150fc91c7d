Namespace Frame.Forms

Partial Public Class MESSAGEForm

#Region " Windows フォーム デザイナで生成されたコード "

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents LA_Message As DORTAZO.Common.Controls.Base.ST2Label
    Friend WithEvents GB_Frame As System.Windows.Forms.GroupBox
    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更してください。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GB_Frame = New System.Windows.Forms.GroupBox
        Me.LA_Message = New DORTAZO.Common.Controls.Base.ST2Label
        Me.GB_Frame.SuspendLayout()
        Me.SuspendLayout()
        '
        'GB_Frame
        '
        Me.GB_Frame.Controls.Add(Me.LA_Message)
        Me.GB_Frame.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GB_Frame.Location = New System.Drawing.Point(0, 0)
        Me.GB_Frame.Name = "GB_Frame"
        Me.GB_Frame.Size = New System.Drawing.Size(348, 69)
        Me.GB_Frame.TabIndex = 1
        Me.GB_Frame.TabStop = False
        '
        'LA_Message
        '
        Me.LA_Message.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LA_Message.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LA_Message.Location = New System.Drawing.Point(3, 15)
        Me.LA_Message.Name = "LA_Message"
        Me.LA_Message.Size = New System.Drawing.Size(342, 51)
        Me.LA_Message.SQLCode = Nothing
        Me.LA_Message.TabIndex = 1
        Me.LA_Message.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MESSAGEForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 12)
        Me.ClientSize = New System.Drawing.Size(348, 69)
        Me.ControlBox = False
        Me.Controls.Add(Me.GB_Frame)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "MESSAGEForm"
        Me.ShowInTaskbar = False
        Me.GB_Frame.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region ' Windows フォーム デザイナで生成されたコード 

End Class

End Namespace
