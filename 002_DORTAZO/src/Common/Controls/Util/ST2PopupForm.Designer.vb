Namespace Common.Controls.Util
    Partial Class ST2PopupForm
        Inherits Form

        Private components As System.ComponentModel.IContainer

#Region " Dispose "
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub
#End Region

#Region " Component Designer generated code "
        'Required by the Windows Form Designer
        Private Sub InitializeComponent()
            '
            'ST2PopupForm
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
            Me.ClientSize = New System.Drawing.Size(104, 0)
            Me.Name = "ST2PopupForm"

        End Sub
#End Region

    End Class

End Namespace
