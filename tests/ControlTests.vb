Imports System.Reflection
Imports DORTAZO
Imports DORTAZO.Common
Imports DORTAZO.Common.Controls
Imports DORTAZO.Common.Controls.Additional
Imports DORTAZO.Common.Controls.Util
Imports DORTAZO.Common.Util

' D17 input controls, D18 utilities, D19 the system information viewer
Public Class ControlTests

    Public Sub New()
        TestEnv.Init()
    End Sub

    ' Raises a control's protected event method, as the user's action would.
    Private Shared Sub Raise(ByVal ctl As Control, ByVal method As String, ByVal e As EventArgs)
        ' GetMethod also finds protected methods of base classes, but it matches the parameter
        ' type exactly, so e must be of the very type the method declares, such as
        ' KeyPressEventArgs for OnKeyPress; otherwise no method is found and Invoke is called on
        ' Nothing.
        ctl.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Type() {e.GetType()}, Nothing).Invoke(ctl, New Object() {e})
    End Sub

    Private Shared Function Typed(ByVal ctl As Control, ByVal c As Char) As Boolean
        Dim e As New KeyPressEventArgs(c)
        Raise(ctl, "OnKeyPress", e)
        ' A control refuses a key by setting Handled, so True means the key was taken.
        Return Not e.Handled
    End Function

    ''' <summary>
    ''' Its signature matches the BeforeLostFocus handler; setting hasError to True tells the box to
    ''' keep the focus.
    ''' </summary>
    Private Shared Sub RefuseLeaving(ByVal sender As Object, ByVal oldVal As String, ByVal newVal As String, ByRef hasError As Boolean)
        hasError = True
    End Sub

    Private Shared Sub EnterAndLeave(ByVal ctl As Control)
        ' Imitates the user tabbing into and out of the control: focus arrives, then leaves, then
        ' validation runs, the events after which the tests expect the text to be reformatted.
        Raise(ctl, "OnGotFocus", EventArgs.Empty)
        Raise(ctl, "OnLeave", EventArgs.Empty)
        Raise(ctl, "OnValidating", New System.ComponentModel.CancelEventArgs())
    End Sub

    <Fact>
    Public Sub D17_StringBoxCountsShiftJisBytesAndTakesDigitsInNumericModes()
        Dim box As New ST2TextBoxStr With {.MaxByte = 4, .InputMode = ST2InputMode.Zenkaku}
        ' MaxByte counts Shift_JIS bytes, two for each full-width character: "あい" is 4 bytes and
        ' fits, while "あいう" is 6, so it is refused and the earlier text stays.
        box.Text = "あい"
        box.Text = "あいう"
        Assert.Equal("あい", box.Text)
        box.InputMode = ST2InputMode.HankakuOnly
        box.Text = "ab"
        ' In HankakuOnly the full-width あ gets the whole value refused, so "ab" stays.
        box.Text = "aあ"
        Assert.Equal("ab", box.Text)
        box.InputMode = ST2InputMode.HankakuNumZeroFormat
        Assert.False(Typed(box, "a"c))
        Assert.True(Typed(box, "7"c))
        box.Text = "42"
        EnterAndLeave(box)
        ' On leave the digits are padded with zeros to four places, the MaxByte set above.
        Assert.Equal("0042", box.Text)
    End Sub

    <Fact>
    Public Sub D17_NumberBoxFormatsOnLeaveAndEditsPlainDigits()
        Dim box As New ST2TextBoxNum With {.DecimalPointLength = 2}
        Assert.False(Typed(box, "a"c))
        Assert.True(Typed(box, "-"c))
        box.Text = "1234.5"
        EnterAndLeave(box)
        ' With two decimals, leaving formats 1234.5 as 1,234.50, and focusing again strips the
        ' group separator for editing, while ToValue still gives the number.
        Assert.Equal("1,234.50", box.Text)
        Raise(box, "OnGotFocus", EventArgs.Empty)
        Assert.Equal("1234.50", box.Text)
        Assert.Equal(1234.5D, box.ToValue)
        box.DecimalPointLength = 0
        ' With no decimal places the point is refused as a key.
        Assert.False(Typed(box, "."c))
        ' A leading minus takes a place of its own: -1234 still takes a fifth digit.
        box.IntegerLength = 5
        box.Text = "-1234"
        box.SelectionStart = 5
        Using answer As New TestEnv.ModalAnswer(DialogResult.OK)
            ' "-1234" holds four digits within an IntegerLength of 5, so a fifth digit typed at
            ' the caret, after the last character, is still accepted.
            Assert.True(Typed(box, "5"c))
        End Using
    End Sub

    <Fact>
    Public Sub D17_DateBoxAddsSlashesOnLeaveAndGivesTheDate()
        Dim box As New ST2TextBoxDate
        ' The slash is refused as a key; the box inserts the slashes itself on leave and removes
        ' them on focus.
        Assert.False(Typed(box, "/"c))
        box.Text = "20240510"
        EnterAndLeave(box)
        Assert.Equal("2024/05/10", box.Text)
        Assert.Equal(New Date(2024, 5, 10), box.ToDate())
        Raise(box, "OnGotFocus", EventArgs.Empty)
        Assert.Equal("20240510", box.Text)
        box.Text = "20241399"
        EnterAndLeave(box)
        ' Month 13 makes no date, so ToDate gives Date.MinValue rather than throwing.
        Assert.Equal(Date.MinValue, box.ToDate())
    End Sub

    <Fact>
    Public Sub D17_CalendarsOpenOnTheGivenDateAndGiveTheChosenOne()
        Using frm As New Form
            Dim button As New ST2PopCalenderButton With {.Location = New Point(200, 10), .WithSlashDate = True}
            Dim chosen As String = Nothing
            AddHandler button.OnSelectedDate, Sub(s, d) chosen = d
            Dim box As New ST2TextBoxCalender With {.Location = New Point(10, 10), .OutPutLastDay = True}
            frm.Controls.Add(button)
            frm.Controls.Add(box)
            frm.Show()
            ' The calendar that the click opens starts on the date given to InitDate.
            button.InitDate("20240510")
            Raise(button, "OnClick", EventArgs.Empty)
            Dim calendar As ST2CalenderForm = Application.OpenForms.OfType(Of ST2CalenderForm).Single()
            Dim month As MonthCalendar = calendar.Controls.OfType(Of MonthCalendar).Single()
            Assert.Equal(New Date(2024, 5, 10), month.SelectionStart.Date)
            ' Calling MonthCalendar's protected OnDateSelected imitates the user picking the
            ' selected day; WithSlashDate makes the button send it as yyyy/MM/dd.
            GetType(MonthCalendar).GetMethod("OnDateSelected", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(month, New Object() {New DateRangeEventArgs(month.SelectionStart, month.SelectionEnd)})
            Assert.Equal("2024/05/10", chosen)
            Assert.Equal(New Date(2024, 5, 10), calendar.ToDate())
            calendar.Close()
            ' Escape closes the calendar without sending a date.
            chosen = Nothing
            Raise(button, "OnClick", EventArgs.Empty)
            calendar = Application.OpenForms.OfType(Of ST2CalenderForm).Single()
            ' Escape only hides the calendar, so it is still closed by hand after the checks.
            Raise(calendar, "OnKeyDown", New KeyEventArgs(Keys.Escape))
            Assert.False(calendar.Visible)
            Assert.Null(chosen)
            calendar.Close()
            ' yyyy/MM/99 becomes the month's last day on leave.
            box.InTextBox.Text = "20240299"
            EnterAndLeave(box.InTextBox)
            ' With OutPutLastDay set, day 99 in February 2024, a leap year, becomes the 29th.
            Assert.Equal("2024/02/29", box.InTextBox.Text)
            ' A subscriber's error keeps the focus in the box.
            AddHandler box.BeforeLostFocus, AddressOf RefuseLeaving
            Dim leaving As New System.ComponentModel.CancelEventArgs()
            Raise(box.InTextBox, "OnValidating", leaving)
            Assert.True(leaving.Cancel)
        End Using
    End Sub

    <Fact>
    Public Sub D17_ButtonsMenusListsAndSqlCodeControls()
        Using frm As New Form
            Dim speed As New ST2SpeedButton With {.Caption = "OK", .Size = New Size(60, 24)}
            Dim clicks As Integer = 0
            AddHandler speed.Click, Sub() clicks += 1
            Dim menu As New DORTAZO.Common.Controls.Menu.ST2MenuButton
            Dim list As New DORTAZO.Common.Controls.Utilb.St2DragListView With {.View = View.Details, .Size = New Size(200, 120)}
            list.Columns.Add("名称", 150)
            For Each name As String In {"一", "二", "三"}
                list.Items.Add(name)
            Next
            frm.Controls.AddRange(New Control() {speed, menu, list})
            frm.Show()
            ' Lets the shown form handle its pending messages before the controls are driven.
            Application.DoEvents()
            Raise(speed, "OnClick", EventArgs.Empty)
            Assert.Equal(1, clicks)
            ' A name, a program id, the "01" value and an image list make the menu button enabled
            ' and valid; with all of them blank it is disabled.
            menu.SetProgInfo("売上入力", "URI001", "01", New ImageList, Nothing)
            Assert.True(menu.Enabled)
            Assert.True(menu.IsValidProgInfo())
            menu.SetProgInfo("", "", "", Nothing, Nothing)
            Assert.False(menu.Enabled)
            ' Dragging the first row onto the third moves it there.
            list.Items(0).Selected = True
            ' The drag starts from the selected first row, and the mouse is released five pixels
            ' right of and two below the third row's top-left corner, inside its bounds.
            Raise(list, "OnItemDrag", New ItemDragEventArgs(MouseButtons.Left, list.Items(0)))
            Dim target As Rectangle = list.Items(2).Bounds
            Raise(list, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, target.X + 5, target.Y + 2, 0))
            Assert.Equal(New String() {"二", "三", "一"}, list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
            ' Setting the SQL code of a condition control raises ChangeSQLCode.
            Dim check As New ST2DlgCheck
            Dim code As String = Nothing
            AddHandler check.ChangeSQLCode, Sub(s, c) code = c
            check.SQLCode = "A = '1' AND"
            Assert.Equal("A = '1' AND", code)
            ' A joint counts only as a whole word at either end; none, or IS NOT NULL, parses too.
            check.Checked = True
            check.CheckValue = "BRAND = 'BAND' AND"
            ' BRAND and 'BAND' both contain AND, yet only the final AND is taken as the joint, so
            ' the source comes back unchanged.
            Assert.Equal("BRAND = 'BAND' AND", check.CheckCurrentSQLCode.GetSQLSource())
            check.CheckValue = "COLOR = 'RED'"
            Assert.Equal(DORTAZO.Frame.Logics.JointType.tNone, check.CheckCurrentSQLCode.JointType)
            ' COLOR contains OR, but no joint is found; the expected source then ends in a single
            ' space, while with a joint, as in the IS NOT NULL case, two spaces come before it.
            Assert.Equal("COLOR = 'RED' ", check.CheckCurrentSQLCode.GetSQLSource())
            check.CheckValue = "A IS NOT NULL OR"
            Assert.Equal("A IS NOT NULL  OR", check.CheckCurrentSQLCode.GetSQLSource())
            ' A combo or list with nothing chosen gives no condition.
            Dim combo As New ST2DlgCombo With {.SQLCodeValue = New String() {"X = '1' AND", "X = '2' AND"}}
            Dim choices As New ST2DlgList With {.SQLCodeValue = combo.SQLCodeValue}
            combo.Items.AddRange(New Object() {"一", "二"})
            choices.Items.AddRange(New Object() {"一", "二"})
            frm.Controls.AddRange(New Control() {combo, choices})
            combo.SelectedIndex = 1
            choices.SelectedIndex = 1
            Assert.Equal("X = '2' AND", combo.SQLCode)
            Assert.Equal("X = '2' AND", choices.SQLCode)
            combo.SelectedIndex = -1
            choices.SelectedIndex = -1
            ' Index -1, with nothing chosen, gives an empty condition from both.
            Assert.Equal("", combo.SQLCode & choices.SQLCode)
        End Using
    End Sub

    <Fact>
    Public Sub D18_DateArithmeticLastDaysAndTheJapaneseEra()
        Dim util As New ST2DateUtil
        ' Dates are yyyyMMdd strings; one month back from January 2024 crosses into December 2023.
        Assert.Equal("20250110", util.ChangeYear("20240110", 1))
        Assert.Equal("20231210", util.ChangeMonth("20240110", -1))
        ' GetLastDay takes a slashed date, and its output is compared with the slashes removed.
        Assert.Equal("20240229", ST2DateUtil.GetLastDay("2024/02/01").Replace("/", ""))
        Assert.True(ST2DateUtil.IsDateString("20240229"))
        ' 2023 is no leap year, so February 29 is not a date.
        Assert.False(ST2DateUtil.IsDateString("20230229"))
        Assert.Equal(ST2JapaneseEra.Heisei, ST2DateUtil.GregorianDateToEra("19950101"))
        ' 1995 is year 7 of Heisei; the year string is compared with any leading zeros trimmed.
        Assert.Equal("7", ST2DateUtil.GregorianDateToYear("19950101").TrimStart("0"c))
        Assert.Equal(ST2JapaneseEra.Reiwa, ST2DateUtil.GregorianDateToEra("20200101"))
        Assert.True(ST2DateUtil.IsJapaneseDate("20200101"))
        ' A date before the eras the utility knows, or an invalid date, is not a Japanese date.
        Assert.False(ST2DateUtil.IsJapaneseDate("18000101"))
        Assert.False(ST2DateUtil.IsJapaneseDate("20230229"))
        Assert.True(ST2NumUtil.CheckRange(5, 1, 10))
        Assert.False(ST2NumUtil.CheckRange(11, 1, 10))
        Assert.True(ST2StringUtil.IsDoubleByteString("あい"))
    End Sub

    <Fact>
    Public Sub D19_SystemInfoViewerShowsTheSettings()
        Using viewer As New DORTAZO.Tools.SystemInfoViewer
            viewer.Show()
            ' OfType reads only the viewer's direct child text boxes, while Find below also
            ' searches nested containers.
            Dim texts() As String = viewer.Controls.OfType(Of TextBox).Select(Function(t) t.Text).ToArray()
            Assert.Contains("EXAMPLE", texts)
            Assert.Contains("ST2", texts)
            Assert.Contains(Common.App.ST2App.GetSystemInfo().GetEnvironmentFilePath(), texts)
            ' The password is masked.
            Assert.NotEqual(ChrW(0), CType(viewer.Controls.Find("TX_PASSWORD", True)(0), TextBox).PasswordChar)
        End Using
    End Sub

End Class
