' A settings dialog for an ST2ExcelUtil export object. Either constructor stores the util in Xls
' and sets its DataSource to the data object or grid it is given. On Load the font list is filled
' and InitExcelProp copies the util's current settings into the controls. The font, size and
' line-type controls then keep a live preview in LB_SampleFont and PB_Line. On closing, a blank
' file name with save-as checked cancels the close, and an OK result writes the control values
' back into Xls.
Namespace Common.Util
Public Class ExcelProperty

    ''' <summary> データテーブル </summary>
    Private mDtTable As DataTable
    ''' <summary> データビュー </summary>
    Private mDtView As DataView
    ''' <summary> データロー </summary>
    Private mDtRows As DataRow()
    ''' <summary> データグリッド </summary>
    Private mGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid

    ''' <summary>出力オブジェクト</summary>
    Public Xls As ST2ExcelUtil

    ''' <summary>
    ''' Used for plain data objects; the settings the dialog shows and edits all come from this same
    ''' util.
    ''' </summary>
    Public Sub New(ByVal dtObject As Object, ByRef ExcelUtil As ST2ExcelUtil)
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        Xls = ExcelUtil
        Xls.DataSource = dtObject

    End Sub

    ''' <summary>
    ''' Same as the other constructor, except that the grid becomes the DataSource.
    ''' </summary>
    Public Sub New(ByVal Grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByRef ExcelUtil As ST2ExcelUtil)
        MyBase.New()

        '
        ' Windows フォーム デザイナ サポートに必要です
        '
        InitializeComponent()
        Xls = ExcelUtil
        Xls.DataSource = Grid
    End Sub

    ''' <summary> 
    ''' 出力プロパティの初期化処理 
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub InitExcelProp()
        ' The weight-to-index mapping 0 to 4 must match the one in Closing and the cases in
        ' PB_Line_Paint; a weight outside these five leaves the combo's selection unchanged.
        With Xls
            CK_DispTitel.Checked = .IsDisplayTitle
            Select Case .CellBorderLineType
                Case TCellBorderWeight.bwNone
                    Cbo_LineType.SelectedIndex = 0
                Case TCellBorderWeight.bwHairline
                    Cbo_LineType.SelectedIndex = 1
                Case TCellBorderWeight.bwThin
                    Cbo_LineType.SelectedIndex = 2
                Case TCellBorderWeight.bwMedium
                    Cbo_LineType.SelectedIndex = 3
                Case TCellBorderWeight.bwThick
                    Cbo_LineType.SelectedIndex = 4
            End Select
            ' These four lines write to the util rather than read from it, so every time the
            ' dialog initialises, the colours are reset whatever they held before.
            .CellColor = Color.White
            .CellBorderLineColor = Color.Black
            .FixedCellColor = Color.GhostWhite
            .IsSetFixedCellColor = True
            Dim i As Integer
            ' Needs Cbo_Font already filled by SetFonts; if the util's font name is not listed,
            ' the selection made in Load stays. Setting SelectedIndex fires
            ' Cbo_Font_SelectedIndexChanged, which rebuilds the sample font.
            For i = 0 To Cbo_Font.Items.Count - 1
                If .CellFont.Name = Cbo_Font.Items(i) Then
                    Cbo_Font.SelectedIndex = i
                    Exit For
                End If
            Next
            ' This fires Num_FontSize_ValueChanged, so LB_SampleFont ends with both the util's
            ' font name and its size.
            Num_FontSize.Value = .CellFont.Size
            TX_ExcelSheetName.Text = .SheetName
            CK_AutoFit.Checked = .ISAutoFit
            Num_Col.Value = .StartCol
            Num_Row.Value = .StartRow
            CK_SaveAs.Checked = .IsSaveAsFile
            TX_ExcelFileName.Text = .FileName
        End With
    End Sub

    ''' <summary> フォント一覧の取得 </summary>
    Private Sub SetFonts(ByRef Itms As ComboBox.ObjectCollection)
        ' Lists the names of all installed font families, in the order FontFamily.Families returns
        ' them.
        Itms.Clear()
        Dim fo As Font
        Dim i As Integer
        For i = 0 To FontFamily.Families.Length - 1
            Itms.Add(FontFamily.Families(i).Name)
        Next
    End Sub

    Private Sub CK_SaveAs_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CK_SaveAs.CheckedChanged
        ' The name box is editable only while saving to a file; Closing then requires it to be
        ' non-blank.
        TX_ExcelFileName.Enabled = CK_SaveAs.Checked
    End Sub

    Private Sub ExcelProperty_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The order matters: fill the list, pre-select the sample label's own font as a fallback,
        ' then let InitExcelProp override it with the util's font when that font is listed.
        SetFonts(Cbo_Font.Items)
        Dim i As Integer
        For i = 0 To Cbo_Font.Items.Count - 1
            If LB_SampleFont.Font.Name = Cbo_Font.Items(i) Then
                Cbo_Font.SelectedIndex = i
                Exit For
            End If
        Next
        InitExcelProp()
    End Sub
    ''' <summary>
    ''' 保存ファイル選択用ダイアログを開く
    ''' </summary>
    ''' <param name="Sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TX_ExcelFileName_ButtonClick(ByVal Sender As Object, ByVal e As System.EventArgs) Handles TX_ExcelFileName.ButtonClick
        ' DefaultExt is added when the user types a name without an extension; cancelling leaves
        ' the current text untouched.
        Dim sd As New SaveFileDialog
        sd.DefaultExt = "Xls"
        Dim r As DialogResult
        r = sd.ShowDialog()
        If r <> DialogResult.OK Then Exit Sub
        '
        TX_ExcelFileName.Text = sd.FileName
    End Sub


    ''' <summary> フォントを変更する </summary>
    Private Sub Cbo_Font_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cbo_Font.SelectedIndexChanged
        ' Index -1 (no selection) would throw on Items lookup, so nothing is rebuilt.
        If Cbo_Font.SelectedIndex < 0 Then Exit Sub
        ' Closing later stores this rebuilt font object as CellFont, so the preview is exactly
        ' what gets saved.
        LB_SampleFont.Font = New Font(CStr(Cbo_Font.Items(Cbo_Font.SelectedIndex)), CSng(Num_FontSize.Value))
    End Sub

    ''' <summary> 罫線プレビューを変更する </summary>
    Private Sub Cbo_LineType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cbo_LineType.SelectedIndexChanged
        ' Refresh forces a repaint, so the preview follows the new selection.
        PB_Line.Refresh()
    End Sub

    ''' <summary> 罫線のプレビューを見せる </summary>
    Private Sub PB_Line_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PB_Line.Paint
        ' The dotted pen is drawn only in the hairline case.
        Dim Pen As New Pen(Color.Black, 1)
        Pen.DashStyle = Drawing2D.DashStyle.Dot
        Select Case Cbo_LineType.SelectedIndex
            Case 0
                ' None clears the box; an index of -1 matches no case and draws nothing.
                e.Graphics.Clear(Control.DefaultBackColor)
            Case 1
                ' Hairline previews as a dotted 1 px line. Thin, medium and thick use 1, 3 and 5
                ' px. Y 10 is the middle of the 20 px box.
                e.Graphics.DrawLine(Pen, 0, 10, PB_Line.Width, 10)
            Case 2
                Using LinePen As New Pen(Color.Black, 1)
                    e.Graphics.DrawLine(LinePen, 0, 10, PB_Line.Width, 10)
                End Using
            Case 3
                Using LinePen As New Pen(Color.Black, 3)
                    e.Graphics.DrawLine(LinePen, 0, 10, PB_Line.Width, 10)
                End Using
            Case 4
                Using LinePen As New Pen(Color.Black, 5)
                    e.Graphics.DrawLine(LinePen, 0, 10, PB_Line.Width, 10)
                End Using
        End Select
        Pen.Dispose()
    End Sub
    ''' <summary>
    ''' Replaces the sample font with the dialog's Font whatever button closed the dialog, and
    ''' Closing would then save it.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim fb As New FontDialog()

        fb.ShowDialog(Me)
        LB_SampleFont.Font = fb.Font
    End Sub
    ''' <summary> フォントサイズ変更 </summary>
    Private Sub Num_FontSize_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Num_FontSize.ValueChanged
        ' Reuses the font handler, so a size change rebuilds the sample with the currently
        ' selected name.
        Cbo_Font_SelectedIndexChanged(sender, e)
    End Sub
    ''' <summary> フォームクロージング(OK押下時、値の退避) </summary>
    Private Sub ExcelProperty_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' This check runs on every close, Cancel included: with save-as checked and a name of "
        ' ", Trim gives "" and the form stays open until a name is entered or the box is
        ' unchecked.
        If CK_SaveAs.Checked AndAlso TX_ExcelFileName.Text.Trim() = "" Then
            MessageBox.Show("保存先を指定してください", "ExcelUtil", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            If TX_ExcelFileName.Enabled = True Then TX_ExcelFileName.Focus()
            e.Cancel = True
            Exit Sub
        End If
        ' Only an OK result writes back; any other result leaves Xls as it was, apart from the
        ' colours reset in InitExcelProp.
        If Me.DialogResult = DialogResult.OK Then
            With Xls
                .CellFont = LB_SampleFont.Font
                .IsSaveAsFile = CK_SaveAs.Checked
                .FileName = TX_ExcelFileName.Text
                .SheetName = TX_ExcelSheetName.Text
                ' This is the reverse of the mapping in InitExcelProp; index -1 leaves the weight
                ' unchanged.
                Select Case Cbo_LineType.SelectedIndex
                    Case 0
                        .CellBorderLineType = TCellBorderWeight.bwNone
                    Case 1
                        .CellBorderLineType = TCellBorderWeight.bwHairline
                    Case 2
                        .CellBorderLineType = TCellBorderWeight.bwThin
                    Case 3
                        .CellBorderLineType = TCellBorderWeight.bwMedium
                    Case 4
                        .CellBorderLineType = TCellBorderWeight.bwThick
                End Select
                .IsDisplayTitle = CK_DispTitel.Checked
                .ISAutoFit = CK_AutoFit.Checked
                .StartRow = Num_Row.Value
                .StartCol = Num_Col.Value
            End With
        End If
    End Sub
End Class
End Namespace
