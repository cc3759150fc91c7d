Namespace Common.Controls.Base
    Partial Class ST2TreeView
        Inherits System.Windows.Forms.TreeView

        'Windows フォーム デザイナのコンポーネントで必要です。
        Private components As System.ComponentModel.IContainer

        'コンポーネントは Dispose() を使ってクリーンアップする必要があります。
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Windows フォーム デザイナで必要です。
        '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
        'Windows フォーム デザイナを使用して変更できます。  
        'コード エディタを使って変更しないでください。
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            components = New System.ComponentModel.Container()
        End Sub

    End Class
End Namespace
