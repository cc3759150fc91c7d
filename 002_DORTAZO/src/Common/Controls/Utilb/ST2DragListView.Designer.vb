Namespace Common.Controls.Utilb

    Partial Public Class St2DragListView
        Inherits DORTAZO.Common.Controls.Base.ST2ListView

        ''' <summary>
        ''' 必要なデザイナ変数です。
        ''' </summary>
        Private components As System.ComponentModel.IContainer

        ''' <summary>
        ''' 使用されているリソースをすべてクリーンアップします。
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

#Region "Windows フォーム デザイナで生成されたコード"
        ''' <summary>
        ''' デザイナ サポートに必要なメソッドです。このメソッドの内容を
        ''' コード エディタで変更しないでください。
        ''' </summary>
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            components = New System.ComponentModel.Container()
        End Sub
#End Region

    End Class

End Namespace
