Namespace Common.Controls.Additional

    Partial Class ST2DlgCheck

        Private components As System.ComponentModel.IContainer

        'コンポーネントは、Component の一覧をクリーンアップするために、dispose をオーバーライドします。
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Windows フォーム デザイナで必要です。
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            components = New System.ComponentModel.Container
        End Sub

    End Class

End Namespace
