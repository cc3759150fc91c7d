Option Explicit On
Option Strict On

Namespace Reports
    Partial Class ST2PreviewForm
        Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

        ' フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

        ' メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
        ' Windows フォーム デザイナを使用して変更できます。  
        ' コード エディタを使って変更しないでください。
        Friend WithEvents CRV_PRV01 As CrystalDecisions.Windows.Forms.CrystalReportViewer
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.CRV_PRV01 = New CrystalDecisions.Windows.Forms.CrystalReportViewer
            Me.SuspendLayout()
            '
            'CRV_PRV01
            '
            Me.CRV_PRV01.ActiveViewIndex = -1
            Me.CRV_PRV01.DisplayGroupTree = False
            Me.CRV_PRV01.Dock = System.Windows.Forms.DockStyle.Fill
            Me.CRV_PRV01.Location = New System.Drawing.Point(0, 0)
            Me.CRV_PRV01.Name = "CRV_PRV01"
            Me.CRV_PRV01.ReportSource = Nothing
            Me.CRV_PRV01.Size = New System.Drawing.Size(292, 273)
            Me.CRV_PRV01.TabIndex = 0
            '
            'ST2PreviewForm
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
            Me.ClientSize = New System.Drawing.Size(292, 273)
            Me.Controls.Add(Me.CRV_PRV01)
            Me.Name = "ST2PreviewForm"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "ST2PreviewForm"
            Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
            Me.ResumeLayout(False)

        End Sub

#End Region

    End Class
End Namespace
