Namespace Common.App

    Partial Class ST2Form
        Inherits System.Windows.Forms.Form ' フォームのベース

        ''' <summary>
        ''' 後始末
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then

                If Not (components Is Nothing) Then
                    components.Dispose()
                End If

            End If

            MyBase.Dispose(disposing)
        End Sub

#Region " Windows フォーム デザイナで生成されたコード "

        Private components As System.ComponentModel.IContainer

        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ST2Form))
            '
            'ST2Form
            '
            '----------------------------------------------------------
            'ロジック希薄化対応(クライアント起動XPテーマ表示対応）2011/02/23
            Me.AutoScaleBaseSize = New System.Drawing.Size(6, 12)
            '2011/02/23　ここまで 
            '----------------------------------------------------------
            Me.ClientSize = New System.Drawing.Size(277, 261)
            '-------------------------------------------------------------
            ' ロジック希薄化対応　ＭＳゴシック化 2012/01/17
            Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
            ' 2012/01/17 ここまで
            '-------------------------------------------------------------
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.Name = "ST2Form"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "ST2Form"

        End Sub

#End Region

    End Class

End Namespace
