Namespace Common.Controls.Util

    Partial Public Class ST2LabelTextBox
        Inherits System.Windows.Forms.Control

#Region "UIパーツ"
        Friend WithEvents InTextBox As System.Windows.Forms.TextBox
        Friend WithEvents InButton As System.Windows.Forms.Button
        Friend WithEvents InLabel As System.Windows.Forms.Label

#End Region

        Private components As System.ComponentModel.IContainer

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
        ''' デザイナ サポートに必要なメソッドです。コード エディタで変更しないでください。
        ''' </summary>
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.InTextBox = New System.Windows.Forms.TextBox()
            Me.InButton = New System.Windows.Forms.Button()
            Me.InLabel = New System.Windows.Forms.Label()
            Me.SuspendLayout()
            '
            'InTextBox
            '
            Me.InTextBox.Location = New System.Drawing.Point(105, 17)
            Me.InTextBox.Name = "InTextBox"
            Me.InTextBox.Size = New System.Drawing.Size(100, 19)
            Me.InTextBox.TabIndex = 0
            Me.InTextBox.Text = ""
            '
            'InButton
            '
            Me.InButton.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold)
            Me.InButton.Location = New System.Drawing.Point(150, 1)
            Me.InButton.Name = "InButton"
            Me.InButton.Size = New System.Drawing.Size(24, 23)
            Me.InButton.TabIndex = 1
            Me.InButton.TabStop = False
            Me.InButton.Text = "..."
            Me.InButton.TextAlign = System.Drawing.ContentAlignment.TopLeft
            '
            'InLabel
            '
            Me.InLabel.AutoSize = True
            Me.InLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.InLabel.Location = New System.Drawing.Point(17, 17)
            Me.InLabel.Name = "InLabel"
            Me.InLabel.Size = New System.Drawing.Size(43, 18)
            Me.InLabel.TabIndex = 2
            Me.InLabel.Text = "InLabel"
            Me.InLabel.TabStop = False
            Me.Controls.Add(Me.InLabel)
            Me.Controls.Add(Me.InButton)
            Me.Controls.Add(Me.InTextBox)
            Me.Size = New System.Drawing.Size(180, 28)
            Me.ResumeLayout(False)

        End Sub

#End Region

    End Class

End Namespace
