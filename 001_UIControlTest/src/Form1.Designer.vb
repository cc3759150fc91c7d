Partial Class Form1
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
    Friend WithEvents DrawButton1 As DrawControls.DrawButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents DrawText1 As DrawControls.DrawText
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.DrawButton1 = New DrawControls.DrawButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.DrawText1 = New DrawControls.DrawText
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.SuspendLayout()
        '
        'DrawButton1
        '
        Me.DrawButton1.Location = New System.Drawing.Point(32, 12)
        Me.DrawButton1.MultiLine = True
        Me.DrawButton1.MultiLineText = New String() {"aaa" & Global.Microsoft.VisualBasic.ChrW(9) & "bbb" & Global.Microsoft.VisualBasic.ChrW(9) & "ccc" & Global.Microsoft.VisualBasic.ChrW(9) & "ddd" & Global.Microsoft.VisualBasic.ChrW(9) & "eee" & Global.Microsoft.VisualBasic.ChrW(9) & "fff", "aaa" & Global.Microsoft.VisualBasic.ChrW(9) & "bbb" & Global.Microsoft.VisualBasic.ChrW(9) & "ccc" & Global.Microsoft.VisualBasic.ChrW(9) & "ddd" & Global.Microsoft.VisualBasic.ChrW(9) & "eee" & Global.Microsoft.VisualBasic.ChrW(9) & "fff", "aaa" & Global.Microsoft.VisualBasic.ChrW(9) & "bbb" & Global.Microsoft.VisualBasic.ChrW(9) & "ccc" & Global.Microsoft.VisualBasic.ChrW(9) & "ddd" & Global.Microsoft.VisualBasic.ChrW(9) & "eee" & Global.Microsoft.VisualBasic.ChrW(9) & "fff"}
        Me.DrawButton1.MyButtonState = System.Windows.Forms.ButtonState.Normal
        Me.DrawButton1.Name = "DrawButton1"
        Me.DrawButton1.Size = New System.Drawing.Size(92, 32)
        Me.DrawButton1.TabIndex = 0
        Me.DrawButton1.Text = "DrawwButton1"
        Me.DrawButton1.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Location = New System.Drawing.Point(16, 88)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(272, 352)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "コントロールの描画"
        '
        'DrawText1
        '
        Me.DrawText1.Angle = 0
        Me.DrawText1.BackColor = System.Drawing.SystemColors.Control
        Me.DrawText1.DrawPoint = New System.Drawing.Point(10, 10)
        Me.DrawText1.Location = New System.Drawing.Point(332, 28)
        Me.DrawText1.MyRect = New System.Drawing.Rectangle(0, 0, 0, 0)
        Me.DrawText1.Name = "DrawText1"
        Me.DrawText1.Size = New System.Drawing.Size(164, 48)
        Me.DrawText1.TabIndex = 8
        Me.DrawText1.TabStopValue = 25
        Me.DrawText1.Text = "111" & Global.Microsoft.VisualBasic.ChrW(9) & "222" & Global.Microsoft.VisualBasic.ChrW(9) & "333" & Global.Microsoft.VisualBasic.ChrW(9) & "444" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "555" & Global.Microsoft.VisualBasic.ChrW(9) & "666" & Global.Microsoft.VisualBasic.ChrW(9) & "777" & Global.Microsoft.VisualBasic.ChrW(9) & "888" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.DrawText1.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(332, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(164, 16)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "テキストを描画するDrawText"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox2.Location = New System.Drawing.Point(308, 92)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(256, 348)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "DrawString"
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(628, 497)
        Me.Controls.Add(Me.DrawText1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.DrawButton1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.ResumeLayout(False)

    End Sub

End Class
