Namespace Common.Util
Partial Class ExcelProperty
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

    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents CK_AutoFit As System.Windows.Forms.CheckBox
    Friend WithEvents CK_DispTitel As System.Windows.Forms.CheckBox
    Friend WithEvents TX_ExcelSheetName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TX_ExcelFileName As DORTAZO.Common.Controls.Util.ST2LabelTextBox
    Friend WithEvents CK_SaveAs As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Num_FontSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents Cbo_Font As System.Windows.Forms.ComboBox
    Friend WithEvents LB_SampleFont As System.Windows.Forms.Label
    Friend WithEvents BT_OK As System.Windows.Forms.Button
    Friend WithEvents BT_Cancel As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Cbo_LineType As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents PB_Line As System.Windows.Forms.PictureBox
    Friend WithEvents Num_Row As System.Windows.Forms.NumericUpDown
    Friend WithEvents Num_Col As System.Windows.Forms.NumericUpDown

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.TX_ExcelSheetName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TX_ExcelFileName = New DORTAZO.Common.Controls.Util.ST2LabelTextBox()
        Me.CK_SaveAs = New System.Windows.Forms.CheckBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.PB_Line = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Num_FontSize = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Cbo_Font = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LB_SampleFont = New System.Windows.Forms.Label()
        Me.CK_AutoFit = New System.Windows.Forms.CheckBox()
        Me.CK_DispTitel = New System.Windows.Forms.CheckBox()
        Me.Cbo_LineType = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Num_Row = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Num_Col = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.BT_OK = New System.Windows.Forms.Button()
        Me.BT_Cancel = New System.Windows.Forms.Button()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.Num_FontSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Num_Row, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Num_Col, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.TX_ExcelSheetName)
        Me.GroupBox5.Controls.Add(Me.Label2)
        Me.GroupBox5.Controls.Add(Me.TX_ExcelFileName)
        Me.GroupBox5.Controls.Add(Me.CK_SaveAs)
        Me.GroupBox5.Location = New System.Drawing.Point(20, 16)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(620, 92)
        Me.GroupBox5.TabIndex = 1
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Excel出力設定"
        '
        'TX_ExcelSheetName
        '
        Me.TX_ExcelSheetName.Location = New System.Drawing.Point(328, 24)
        Me.TX_ExcelSheetName.Name = "TX_ExcelSheetName"
        Me.TX_ExcelSheetName.Size = New System.Drawing.Size(124, 19)
        Me.TX_ExcelSheetName.TabIndex = 2
        Me.TX_ExcelSheetName.Text = ""
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(232, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 15)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "出力先シート名："
        '
        'TX_ExcelFileName
        '
        Me.TX_ExcelFileName.BoldFocus = False
        Me.TX_ExcelFileName.ButtonSplit = 5
        Me.TX_ExcelFileName.ButtonText = "..."
        Me.TX_ExcelFileName.ButtonWidth = 24
        Me.TX_ExcelFileName.Enabled = False
        Me.TX_ExcelFileName.InText = ""
        Me.TX_ExcelFileName.LabelBorder = System.Windows.Forms.BorderStyle.None
        Me.TX_ExcelFileName.LabelSplit = 10
        Me.TX_ExcelFileName.LabelText = "ファイル出力先"
        Me.TX_ExcelFileName.LabelTop = "3"
        Me.TX_ExcelFileName.Location = New System.Drawing.Point(12, 56)
        Me.TX_ExcelFileName.Name = "TX_ExcelFileName"
        Me.TX_ExcelFileName.Size = New System.Drawing.Size(472, 23)
        Me.TX_ExcelFileName.TabIndex = 3
        '
        'CK_SaveAs
        '
        Me.CK_SaveAs.Location = New System.Drawing.Point(16, 20)
        Me.CK_SaveAs.Name = "CK_SaveAs"
        Me.CK_SaveAs.Size = New System.Drawing.Size(180, 28)
        Me.CK_SaveAs.TabIndex = 1
        Me.CK_SaveAs.Text = "Excelに名前を付けて保存する"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.PB_Line)
        Me.GroupBox7.Controls.Add(Me.GroupBox1)
        Me.GroupBox7.Controls.Add(Me.CK_AutoFit)
        Me.GroupBox7.Controls.Add(Me.CK_DispTitel)
        Me.GroupBox7.Controls.Add(Me.Cbo_LineType)
        Me.GroupBox7.Controls.Add(Me.Label4)
        Me.GroupBox7.Controls.Add(Me.Num_Row)
        Me.GroupBox7.Controls.Add(Me.Label5)
        Me.GroupBox7.Controls.Add(Me.Num_Col)
        Me.GroupBox7.Controls.Add(Me.Label6)
        Me.GroupBox7.Location = New System.Drawing.Point(20, 120)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(616, 200)
        Me.GroupBox7.TabIndex = 2
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "詳細設定"
        '
        'PB_Line
        '
        Me.PB_Line.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PB_Line.Location = New System.Drawing.Point(236, 164)
        Me.PB_Line.Name = "PB_Line"
        Me.PB_Line.Size = New System.Drawing.Size(96, 20)
        Me.PB_Line.TabIndex = 28
        Me.PB_Line.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Num_FontSize)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Cbo_Font)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.LB_SampleFont)
        Me.GroupBox1.Location = New System.Drawing.Point(236, 28)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(364, 116)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "フォントの設定"
        '
        'Num_FontSize
        '
        Me.Num_FontSize.Location = New System.Drawing.Point(276, 28)
        Me.Num_FontSize.Maximum = New Decimal(New Integer() {48, 0, 0, 0})
        Me.Num_FontSize.Minimum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.Num_FontSize.Name = "Num_FontSize"
        Me.Num_FontSize.Size = New System.Drawing.Size(44, 19)
        Me.Num_FontSize.TabIndex = 2
        Me.Num_FontSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Num_FontSize.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(236, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 15)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "サイズ"
        '
        'Cbo_Font
        '
        Me.Cbo_Font.Location = New System.Drawing.Point(92, 28)
        Me.Cbo_Font.Name = "Cbo_Font"
        Me.Cbo_Font.Size = New System.Drawing.Size(132, 20)
        Me.Cbo_Font.TabIndex = 1
        Me.Cbo_Font.Text = "ComboBox1"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 15)
        Me.Label3.TabIndex = 27
        Me.Label3.Text = "フォントの種類"
        '
        'LB_SampleFont
        '
        Me.LB_SampleFont.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LB_SampleFont.Location = New System.Drawing.Point(16, 60)
        Me.LB_SampleFont.Name = "LB_SampleFont"
        Me.LB_SampleFont.Size = New System.Drawing.Size(304, 40)
        Me.LB_SampleFont.TabIndex = 3
        Me.LB_SampleFont.Text = "サンプル ｻﾝﾌﾟﾙ ABC abc 012"
        Me.LB_SampleFont.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CK_AutoFit
        '
        Me.CK_AutoFit.Location = New System.Drawing.Point(16, 28)
        Me.CK_AutoFit.Name = "CK_AutoFit"
        Me.CK_AutoFit.Size = New System.Drawing.Size(172, 24)
        Me.CK_AutoFit.TabIndex = 1
        Me.CK_AutoFit.Text = "セル幅を自動調整する"
        '
        'CK_DispTitel
        '
        Me.CK_DispTitel.Location = New System.Drawing.Point(16, 64)
        Me.CK_DispTitel.Name = "CK_DispTitel"
        Me.CK_DispTitel.Size = New System.Drawing.Size(176, 24)
        Me.CK_DispTitel.TabIndex = 2
        Me.CK_DispTitel.Text = "セルにタイトルを表示する"
        '
        'Cbo_LineType
        '
        Me.Cbo_LineType.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cbo_LineType.Items.AddRange(New Object() {"非表示", "罫線(極細)", "罫線(細)", "罫線(中)", "罫線(太)"})
        Me.Cbo_LineType.Location = New System.Drawing.Point(128, 164)
        Me.Cbo_LineType.Name = "Cbo_LineType"
        Me.Cbo_LineType.Size = New System.Drawing.Size(96, 20)
        Me.Cbo_LineType.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 168)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(106, 15)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "セルの罫線幅を設定"
        '
        'Num_Row
        '
        Me.Num_Row.Location = New System.Drawing.Point(132, 100)
        Me.Num_Row.Maximum = New Decimal(New Integer() {65536, 0, 0, 0})
        Me.Num_Row.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Num_Row.Name = "Num_Row"
        Me.Num_Row.Size = New System.Drawing.Size(52, 19)
        Me.Num_Row.TabIndex = 4
        Me.Num_Row.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Num_Row.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(16, 104)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(106, 15)
        Me.Label5.TabIndex = 27
        Me.Label5.Text = "セルの開始行を設定"
        '
        'Num_Col
        '
        Me.Num_Col.Location = New System.Drawing.Point(132, 132)
        Me.Num_Col.Maximum = New Decimal(New Integer() {256, 0, 0, 0})
        Me.Num_Col.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Num_Col.Name = "Num_Col"
        Me.Num_Col.Size = New System.Drawing.Size(52, 19)
        Me.Num_Col.TabIndex = 5
        Me.Num_Col.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Num_Col.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(16, 136)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(106, 15)
        Me.Label6.TabIndex = 27
        Me.Label6.Text = "セルの開始列を設定"
        '
        'BT_OK
        '
        Me.BT_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BT_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BT_OK.Location = New System.Drawing.Point(444, 332)
        Me.BT_OK.Name = "BT_OK"
        Me.BT_OK.Size = New System.Drawing.Size(86, 20)
        Me.BT_OK.TabIndex = 3
        Me.BT_OK.Text = "OK"
        '
        'BT_Cancel
        '
        Me.BT_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BT_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BT_Cancel.Location = New System.Drawing.Point(550, 332)
        Me.BT_Cancel.Name = "BT_Cancel"
        Me.BT_Cancel.Size = New System.Drawing.Size(86, 20)
        Me.BT_Cancel.TabIndex = 4
        Me.BT_Cancel.Text = "キャンセル"
        '
        'ExcelProperty
        '
        Me.AcceptButton = Me.BT_OK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.CancelButton = Me.BT_Cancel
        Me.ClientSize = New System.Drawing.Size(658, 370)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.BT_OK)
        Me.Controls.Add(Me.BT_Cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ExcelProperty"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Excel出力設定"
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.Num_FontSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Num_Row, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Num_Col, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
