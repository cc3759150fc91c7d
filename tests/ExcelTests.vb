Imports System.IO
Imports DORTAZO.Common.Controls.Util
Imports DORTAZO.Common.Util

' D16 Excel export of a table, a view, rows and a grid, its settings dialog and its button
Public Class ExcelTests

    ''' <summary>
    ''' This runs before each test, as xUnit makes a new instance for every test.
    ''' </summary>
    Public Sub New()
        TestEnv.Init()
    End Sub

    ''' <summary>
    ''' Builds ITEMS with a text CODE column, an Integer AMOUNT column and extraColumns text columns
    ''' X1 to Xn; Table(14) gives 16 columns.
    ''' </summary>
    Private Shared Function Table(Optional ByVal extraColumns As Integer = 0) As DataTable
        Dim tbl As New DataTable("ITEMS")
        tbl.Columns.Add("CODE")
        tbl.Columns.Add("AMOUNT", GetType(Integer))
        For i As Integer = 1 To extraColumns
            tbl.Columns.Add("X" & i)
        Next
        ' Concat pads each row with as many "a" or "b" values as there are extra columns, so the
        ' row array length matches the column count.
        tbl.Rows.Add(New Object() {"0012", 1234}.Concat(Enumerable.Repeat(CObj("a"), extraColumns)).ToArray())
        tbl.Rows.Add(New Object() {"0013", 5678}.Concat(Enumerable.Repeat(CObj("b"), extraColumns)).ToArray())
        Return tbl
    End Function

    ' Exports the source into a file and gives back its lines and the sheet.
    Private Shared Function Export(ByVal source As Object, ByRef sheet As Excel.Worksheet) As String()
        ' IsSaveAsFile is off, and the test saves the workbook itself below, through the
        ' application it captures.
        Dim xls As New ST2ExcelUtil With {.IsSaveAsFile = False, .DataSource = source}
        Dim app As Excel.Application = Nothing
        ' OnAfterExecute hands over the Excel application that was used, which is the only way
        ' here to reach its workbook.
        AddHandler xls.OnAfterExecute, Sub(s As Object, ByRef used As Object) app = used
        Dim pasted As XlsDataColumns = Nothing
        ' The columns given to OnBeforePaste are captured so the test can check they are the same
        ' object as xls.XlsDataColumns.
        AddHandler xls.OnBeforePaste, Sub(s As Object, ByRef columns As XlsDataColumns, ByRef cancel As Boolean) pasted = columns
        ' BeforeExecute must succeed before Execute is called.
        Assert.True(xls.BeforeExecute())
        Assert.True(xls.Execute())
        Assert.Same(xls.XlsDataColumns, pasted)
        sheet = app.ActiveWorkbook.ActiveSheet
        ' Every call overwrites the same temp file, and its lines are read back tab-separated, as
        ' the expected strings show.
        Dim file As String = Path.Combine(Path.GetTempPath(), "st2export.txt")
        app.ActiveWorkbook.SaveAs(file)
        Return IO.File.ReadAllLines(file)
    End Function

    <Fact>
    Public Sub D16_TableViewAndRowsAreExportedWithARowNumber()
        Dim sheet As Excel.Worksheet = Nothing
        ' A table export adds a first No column with a three-digit row number starting at 001.
        Dim expected() As String = {"No" & vbTab & "CODE" & vbTab & "AMOUNT", "001" & vbTab & "0012" & vbTab & "1234", "002" & vbTab & "0013" & vbTab & "5678"}
        Assert.Equal(expected, Export(Table(), sheet))
        Assert.Equal(expected, Export(Table().DefaultView, sheet))
        ' Select returns only the 0012 row, so the header and that one line are expected.
        Assert.Equal(expected.Take(2).ToArray(), Export(Table().Select("CODE = '0012'"), sheet))
        ' Each data column keeps its own number format beside the "No" column.
        Assert.Equal("@", sheet.NumberFormat(2))
        Assert.Equal("###0", sheet.NumberFormat(3))
    End Sub

    <Fact>
    Public Sub D16_WideSheetsFormatEachColumnOnItsOwn()
        Dim sheet As Excel.Worksheet = Nothing
        Export(Table(14), sheet)
        Assert.Equal("@", sheet.NumberFormat(2))
        Assert.Equal("###0", sheet.NumberFormat(3))
        ' With 14 extra columns, column 16 is X14, a text column, and it is still formatted "@".
        Assert.Equal("@", sheet.NumberFormat(16))
    End Sub

    <Fact>
    Public Sub D16_GridIsExportedAsShown()
        Using frm As New Form
            Dim grid As New C1.Win.C1TrueDBGrid.C1TrueDBGrid
            frm.Controls.Add(grid)
            grid.DataSource = Table()
            frm.Show()
            Dim sheet As Excel.Worksheet = Nothing
            ' The grid export has no No column, unlike the table, view and row exports.
            Assert.Equal(New String() {"CODE" & vbTab & "AMOUNT", "0012" & vbTab & "1234", "0013" & vbTab & "5678"}, Export(grid, sheet))
        End Using
    End Sub

    <Fact>
    Public Sub D16_SettingsDialogOkWritesBackAndTheButtonExports()
        Dim file As String = Path.Combine(Path.GetTempPath(), "st2button.xls")
        ' The old file is deleted so the line count below can only come from this click.
        IO.File.Delete(file)
        Using frm As New Form
            Dim button As New ST2XlsButton With {.ClickOnShowProperty = True, .IsSilentMode = True}
            frm.Controls.Add(button)
            button.SetDataSource(Table())
            Dim clicks As Integer = 0
            ' Counting Click events checks that PerformClick raises Click exactly once while the
            ' dialog is shown.
            AddHandler button.Click, Sub() clicks += 1
            frm.Show()
            ' The dialog opens with the current settings; OK keeps what was set in it.
            Using answer As New TestEnv.ModalAnswer(DialogResult.OK, AddressOf FillDialog)
                button.PerformClick()
            End Using
            Assert.Equal(1, clicks)
            Assert.Equal("明細", button.SheetName)
            ' The file named in the dialog holds the header line and the two data lines.
            Assert.Equal(3, IO.File.ReadAllLines(file).Length)
        End Using
    End Sub

    ''' <summary>
    ''' Controls.Find searches nested containers because its second argument is True, and indexing
    ''' (0) throws if a control name is not found.
    ''' </summary>
    Private Sub FillDialog(ByVal dlg As Form)
        dlg.Controls.Find("TX_ExcelSheetName", True)(0).Text = "明細"
        CType(dlg.Controls.Find("CK_SaveAs", True)(0), CheckBox).Checked = True
        dlg.Controls.Find("TX_ExcelFileName", True)(0).Text = Path.Combine(Path.GetTempPath(), "st2button.xls")
    End Sub

End Class
