Namespace Common.Controls.Util

    Partial Class ST2CalenderCol
        Inherits ST2PopupForm

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (Me.components Is Nothing) Then
                    Me.components.Dispose()
                End If
            End If
            Me.DeleGateCheckLogic = Nothing
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            '
            'ST2CalenderCol
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
            Me.ClientSize = New System.Drawing.Size(20, 12)
            Me.Name = "ST2CalenderCol"

        End Sub

    End Class
End Namespace
