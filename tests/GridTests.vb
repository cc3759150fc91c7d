Imports System.Reflection
Imports C1.Win.C1TrueDBGrid
Imports DORTAZO.Common
Imports DORTAZO.Common.Controls.Util
Imports DORTAZO.Frame.Forms

' D11 grids: MMTForm's numbered and coloured rows, combo columns, the calendar column
Public Class GridTests

    ' The application's screen with one grid on it.
    Private Class GridScreen
        Inherits MMTForm
        Public ReadOnly Grid As New ST2MMTGrid With {.Dock = DockStyle.Fill}
        Public Sub New()
            ' The screen is built with the id EXAMPLE, and the logic, toolbar and authority check
            ' are set up as an application screen does.
            MyBase.New("EXAMPLE")
            Controls.Add(Grid)
            FrmLg = New DORTAZO.Frame.Logics.MAINLogic
            SetToolBarInfo(New DORTAZO.ST2ToolBarGroupType() {DORTAZO.ST2ToolBarGroupType.All, DORTAZO.ST2ToolBarGroupType.All, DORTAZO.ST2ToolBarGroupType.All})
            FormCloseMessage = False
            CheckAuthority()
        End Sub
    End Class

    Public Sub New()
        TestEnv.Init()
    End Sub

    ''' <summary>
    ''' Three rows A, B and C with an empty YMD; AcceptChanges marks them unchanged, so only later
    ''' edits and additions count as changed.
    ''' </summary>
    Private Shared Function Table() As DataTable
        Dim tbl As New DataTable("MSND")
        tbl.Columns.Add("SND_ID_CD")
        tbl.Columns.Add("SND_ID_NM")
        tbl.Columns.Add("YMD")
        For Each code As String In {"A", "B", "C"}
            tbl.Rows.Add(code, "名称" & code, "")
        Next
        tbl.AcceptChanges()
        Return tbl
    End Function

    ' The text and back colour that the grid's cell shows.
    Private Shared Function Cell(ByVal grid As C1TrueDBGrid, ByVal row As Integer, ByVal col As Integer) As Tuple(Of String, Color)
        ' The grid hosts exactly one DataGridView, and Single throws if there is none or more than
        ' one.
        Dim view As DataGridView = grid.Controls.OfType(Of DataGridView).Single()
        Dim back As Color
        ' Reading FormattedValue raises CellFormatting, and the handler saves the back colour set
        ' for that cell; it is removed afterwards so handlers do not build up between calls.
        Dim handler As DataGridViewCellFormattingEventHandler = Sub(s, e) back = e.CellStyle.BackColor
        AddHandler view.CellFormatting, handler
        Dim text As String = CStr(view.Rows(row).Cells(col).FormattedValue)
        RemoveHandler view.CellFormatting, handler
        Return Tuple.Create(text, back)
    End Function

    <Fact>
    Public Sub D11_MMTFormNumbersRowsAndColoursAddedAndModifiedOnes()
        Using frm As New GridScreen
            Dim tbl As DataTable = Table()
            ' The No column has no data field, and InitGridParam fills it with three-digit row
            ' numbers.
            frm.Grid.Columns.Add(New C1DataColumn("No", ""))
            frm.Grid.Columns.Add(New C1DataColumn("コード", "SND_ID_CD"))
            frm.Grid.Columns.Add(New C1DataColumn("名称", "SND_ID_NM"))
            frm.Grid.DataSource = tbl
            frm.InitGridParam(frm.Grid, New String() {"SND_ID_CD"})
            tbl.Rows(1)("SND_ID_NM") = "変更"
            tbl.Rows.Add("D", "追加", "")
            ' Row 3 is added with a key, and row 4 is added with a null key.
            tbl.Rows.Add(DBNull.Value, "キー未入力", "")
            Assert.Equal("001", Cell(frm.Grid, 0, 0).Item1)
            ' Row index 3 is the fourth row, so it shows 004.
            Assert.Equal("004", Cell(frm.Grid, 3, 0).Item1)
            ' The unchanged row's colour is only used to check that yellow is not the normal
            ' colour.
            Dim normal As Color = Cell(frm.Grid, 0, 1).Item2
            Assert.NotEqual(Color.Yellow, normal)
            ' The edited row 1 shows yellow in column 1, while the added rows 3 and 4 show magenta
            ' in column 2, whether their key is filled or not.
            Assert.Equal(Color.Yellow, Cell(frm.Grid, 1, 1).Item2)
            Assert.Equal(Color.Magenta, Cell(frm.Grid, 3, 2).Item2)
            Assert.Equal(Color.Magenta, Cell(frm.Grid, 4, 2).Item2)
        End Using
    End Sub

    <Fact>
    Public Sub D11_ComboColumnShowsTheNamesOfItsCodes()
        Using frm As New GridScreen
            frm.Grid.DataSource = Table()
            Dim list As New ArrayList From {New ComboData("A", "甲"), New ComboData("B", "乙")}
            ' SetTGComboList turns the SND_ID_CD column into a combo that shows the name of each
            ' code, so row 1 with code B shows 乙.
            frm.SetTGComboList(list, frm.Grid, "SND_ID_CD")
            Assert.Equal("乙", Cell(frm.Grid, 1, 0).Item1)
            Dim combo As DataGridViewComboBoxColumn = frm.Grid.Controls.OfType(Of DataGridView).Single().Columns(0)
            Assert.Equal(2, CType(combo.DataSource, Array).Length)
            ' The cell still holds the code B under the name it shows.
            Assert.Equal("B", frm.Grid.Columns("SND_ID_CD").CellValue(1))
        End Using
    End Sub

    Private Shared Sub PressEnter(ByVal cal As ST2CalenderCol)
        Dim month As MonthCalendar = cal.Controls.OfType(Of MonthCalendar).Single()
        ' The calendar's MonthCalendar gets an Enter key by calling its protected OnKeyDown
        ' through reflection.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(month, New Object() {New KeyEventArgs(Keys.Enter)})
    End Sub

    <Fact>
    Public Sub D11_CalendarPutsTheChosenDateInTheCell()
        Using frm As New GridScreen
            Dim tbl As DataTable = Table()
            frm.Grid.DataSource = tbl
            frm.Show()
            frm.Grid.Row = 1
            Dim cal As New ST2CalenderCol(frm) With {.FormatChar = "yyyy/MM/dd"}
            ' The date string is given as yyyyMMdd, and ToDate and ToInteger both return the same
            ' date.
            cal.ShowCalender("20240510", frm.Grid, frm.Grid.Splits(0).DisplayColumns("YMD"))
            Assert.Equal(New Date(2024, 5, 10), cal.ToDate())
            Assert.Equal(20240510, cal.ToInteger())
            PressEnter(cal)
            ' Enter writes the date into the YMD cell of the current row (Row 1), formatted with
            ' FormatChar.
            Assert.Equal("2024/05/10", tbl.Rows(1)("YMD"))
            Assert.Same(frm.Grid, cal.ParentGrid)
            ' Enter goes through the check rule as a click does: a refused date leaves the cell.
            Dim refusing As New ST2CalenderCol(frm) With {.DeleGateCheckLogic = Function(d) True}
            frm.Grid.Row = 2
            refusing.ShowCalender("20240601", frm.Grid, frm.Grid.Splits(0).DisplayColumns("YMD"))
            PressEnter(refusing)
            Assert.Equal("", tbl.Rows(2)("YMD"))
        End Using
    End Sub

End Class
