Imports DORTAZO.Common

Namespace Frame.Forms

    Partial Class PRTForm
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

        'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
        'Windows フォーム デザイナを使用して変更できます。  
        'コード エディタを使って変更しないでください。
        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            '
            'MAINForm
            '
            Me.RB_NewMode.Name = "RB_NewMode"
            Me.RB_ModMode.Name = "RB_ModMode"
            Me.RB_RefMode.Name = "RB_RefMode"
            Me.TB_MENU.Name = "TB_MENU"
            Me.GB_MODE.Name = "GB_MODE"
            Me.GB_MODE.Visible = False
            Me.LA_TITLE.Name = "LA_TITLE"
            Me.AutoScaleBaseSize = New System.Drawing.Size(6, 12)
            Me.ClientSize = New System.Drawing.Size(610, 431)
            Me.Name = "PRTForm"

        End Sub

    End Class

End Namespace
