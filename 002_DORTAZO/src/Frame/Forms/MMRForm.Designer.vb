Imports DORTAZO.Common

Namespace Frame.Forms

    Partial Class MMRForm
        Inherits MAINForm

        'フォームは、コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Protected WithEvents TC_DATA As System.Windows.Forms.TabControl

        'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
        'Windows フォーム デザイナを使用して変更できます。  
        'コード エディタを使って変更しないでください。
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.TC_DATA = New System.Windows.Forms.TabControl
            Me.SuspendLayout()
            '
            'MAINForm
            '
            Me.GB_MODE.Name = "GB_MODE"
            Me.RB_NewMode.Name = "RB_NewMode"
            Me.RB_NewMode.TabStop = False
            Me.RB_ModMode.Name = "RB_ModMode"
            Me.RB_RefMode.Name = "RB_RefMode"
            Me.TB_MENU.Name = "TB_MENU"
            Me.LA_TITLE.Name = "LA_TITLE"
            '
            'TC_DATA
            '
            Me.TC_DATA.Location = New System.Drawing.Point(273, 171)
            Me.TC_DATA.Name = "TC_DATA"
            Me.TC_DATA.SelectedIndex = 0
            Me.TC_DATA.Size = New System.Drawing.Size(363, 210)
            Me.TC_DATA.TabIndex = 77
            '
            'MMRForm
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(6, 12)
            Me.ClientSize = New System.Drawing.Size(792, 573)
            Me.Controls.Add(Me.TC_DATA)
            Me.Name = "MMRForm"
            Me.Text = "MAINFrame[ - ]"
            Me.Controls.SetChildIndex(Me.TC_DATA, 0)
            Me.Controls.SetChildIndex(Me.GB_MODE, 0)
            Me.Controls.SetChildIndex(Me.LA_TITLE, 0)
            Me.Controls.SetChildIndex(Me.TB_MENU, 0)
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
