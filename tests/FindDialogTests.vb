Imports DORTAZO.Common.Controls
Imports DORTAZO.Common.Controls.Additional
Imports DORTAZO.Frame.Forms
Imports DORTAZO.Frame.Logics

' D13 find dialog with its conditions and 30-row pages, D14 the dialog base
Public Class FindDialogTests

    ' The application's find dialog on MSND: a name typed in a text box, and a check box that
    ' keeps the first ten codes.
    Private Class MsndFindDialog
        Inherits FINDDLGForm
        Public ReadOnly TX_Name As New ST2TextBoxStr With {.Name = "TX_Name", .Location = New Point(120, 12)}
        ''' <summary>
        ''' The checked value is an SQL fragment ending in AND; the check box adds it to the query
        ''' only while checked, and adds nothing when unchecked.
        ''' </summary>
        Public ReadOnly CK_First As New ST2DlgCheck With {.Name = "CK_First", .Location = New Point(240, 12), .Text = "先頭10件", .CheckValue = "SND_ID_CD <= 'C010' AND", .UnCheckValue = ""}

        Public Sub New(ByVal joint As JointType, Optional ByVal operand As FindOperandType = FindOperandType.LeftLike)
            MyBase.New("FINDMSND", "")
            PL_TOP.Controls.Add(TX_Name)
            PL_TOP.Controls.Add(CK_First)
            ' SpecialQuery keeps the search to the FD rows and ends in AND, so the conditions from
            ' the controls can follow it.
            SpecialQuery = "SND_CLS_KBN = 'FD' AND "
            FindLg.TableName = "MSND"
            ' The constant TAG column lets a test check that BaseSQL's select list reaches the
            ' grid unchanged.
            FindLg.BaseSQL = "SELECT SND_ID_CD, SND_ID_NM, 'abc' AS TAG FROM MSND"
            FindLg.oFieldList.Add("SND_ID_CD", "コード")
            FindLg.oFieldList.Add("SND_ID_NM", "名称")
            ' Sorting by code ascending puts C001 first on the first page.
            FindLg.oSortList.Add("SND_ID_CD", SortTypeList.Asc)
            ' The operand and joint of the name condition come from the constructor so tests can
            ' vary them; with the default LeftLike, 偶 matches 偶2, 偶4 and the other even names.
            FindLg.oFindList.Add("SND_ID_NM", FindDataTypeList.dtString, "", operand, joint)
            FindLg.oFindList.Add("SND_ID_CD", FindDataTypeList.dtString)
            FindLg.oCtrlList.Add(TX_Name)
            FindLg.oCtrlList.Add(CK_First)
        End Sub

        Public ReadOnly Property Logic As FINDDLGLogic
            Get
                Return FindLg
            End Get
        End Property

        Public Function Codes() As String()
            ' The result grid's DataSource is cast to a DataView, and Codes gives the codes in the
            ' view's order.
            Dim view As DataView = TDB_Result.DataSource
            Return view.Cast(Of DataRowView).Select(Function(r) CStr(r("SND_ID_CD"))).ToArray()
        End Function

        Public Function TDB() As Object
            Return TDB_Result.DataSource
        End Function

        Public Sub SelectRow(ByVal row As Integer)
            ' Setting the grid's current row picks the row that OK returns.
            TDB_Result.Row = row
        End Sub

        Public Sub AddToTop(ByVal ctl As Control)
            PL_TOP.Controls.Add(ctl)
        End Sub

        Public Sub Press(ByVal name As String)
            ' OnClick is protected, so it is called by reflection on the named control in PL_TOP,
            ' and the button's handler runs without a real mouse click.
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(PL_TOP.Controls(name), New Object() {EventArgs.Empty})
        End Sub
    End Class

    Public Sub New()
        TestEnv.Init()
        ' The 70 FD rows are rebuilt only when their count is not 70, so they are made once and
        ' then reused by every test.
        If CInt(TestEnv.Sql("SELECT COUNT(*) FROM MSND WHERE SND_CLS_KBN = 'FD'")) <> 70 Then
            TestEnv.Sql("DELETE FROM MSND WHERE SND_CLS_KBN = 'FD'",
                        "INSERT INTO MSND (SND_CLS_KBN, SND_ID_CD, SND_ID_NM) SELECT 'FD', 'C' || LPAD(n::text, 3, '0'), CASE WHEN n % 2 = 0 THEN '偶' ELSE '奇' END || n FROM generate_series(1, 70) n")
        End If
    End Sub

    <Fact>
    Public Sub D13_PagesOfThirtyRowsGoForwardAndBack()
        Using dlg As New MsndFindDialog(JointType.tAnd)
            dlg.Show()
            ' Pages hold 30 rows, so the 70 rows split into pages of 30, 30 and 10.
            Assert.Equal(30, dlg.Codes().Length)
            Assert.Equal("C001", dlg.Codes()(0))
            Assert.Equal("abc", CType(dlg.TDB(), DataView)(0)("TAG"))
            ' The number after the slash is the total of matching rows: 70 here, 35 when only even
            ' names match.
            Assert.Equal(" 1/70", dlg.Logic.PageCounter())
            Assert.True(dlg.Logic.IsPageBof())
            dlg.MoveNextPage()
            Assert.Equal("C031", dlg.Codes()(0))
            Assert.Equal(30, dlg.Logic.RowCount)
            dlg.MoveNextPage()
            ' The third page holds only the last ten rows, and it is the end page.
            Assert.Equal(New String() {"C061", "C062", "C063", "C064", "C065", "C066", "C067", "C068", "C069", "C070"}, dlg.Codes())
            Assert.True(dlg.Logic.IsPageEof())
            dlg.MovePrevPage()
            Assert.Equal("C031", dlg.Codes()(0))
            Assert.False(dlg.Logic.IsPageBof())
        End Using
    End Sub

    <Fact>
    Public Sub D13_ConditionsFromATextBoxAndACheckBoxNarrowTheRows()
        Using dlg As New MsndFindDialog(JointType.tAnd)
            dlg.Show()
            dlg.TX_Name.Text = "偶"
            ' Find runs the query again with the conditions now set in the controls.
            dlg.Find()
            Assert.Equal(30, dlg.Codes().Length)
            Assert.Equal(" 1/35", dlg.Logic.PageCounter())
            dlg.CK_First.Checked = True
            dlg.Find()
            ' The check box adds codes up to C010, and among those only the even names are left,
            ' five rows.
            Assert.Equal(New String() {"C002", "C004", "C006", "C008", "C010"}, dlg.Codes())
        End Using
    End Sub

    <Fact>
    Public Sub D13_LastConditionWithoutAJointAndTheNotNullOperand()
        ' A joint of tNone on the last condition must still give a valid query, with the same 35
        ' rows as tAnd.
        Using dlg As New MsndFindDialog(JointType.tNone)
            dlg.Show()
            dlg.TX_Name.Text = "偶"
            dlg.Find()
            Assert.Equal(" 1/35", dlg.Logic.PageCounter())
        End Using
        ' With NotIsNull, the name is only tested for not being null, so the typed text narrows
        ' nothing and all 70 rows match.
        Using dlg As New MsndFindDialog(JointType.tAnd, FindOperandType.NotIsNull)
            dlg.Show()
            dlg.TX_Name.Text = "偶"
            dlg.Find()
            Assert.Equal(" 1/70", dlg.Logic.PageCounter())
        End Using
    End Sub

    <Fact>
    Public Sub D13_TypedTextKeepsItsCaseJointsAreWholeWordsAndClearedConditionsCountAll()
        TestEnv.Sql("DELETE FROM MSND WHERE SND_CLS_KBN = 'FM'",
                    "INSERT INTO MSND (SND_CLS_KBN, SND_ID_CD, SND_ID_NM) VALUES ('FM', 'M1', 'Apple pie'), ('FM', 'M2', 'Apple'), ('FM', 'M3', 'apple')")
        Using answer As New TestEnv.ModalAnswer(DialogResult.OK), dlg As New MsndFindDialog(JointType.tAnd)
            ' Clearing SpecialQuery lets the search see rows of any class, including the FM rows.
            dlg.SpecialQuery = ""
            ' A condition on a table alias that begins with the letters OR.
            dlg.Logic.TableName = "MSND ORIG"
            dlg.Logic.BaseSQL = "SELECT SND_ID_CD, SND_ID_NM FROM MSND ORIG"
            dlg.CK_First.CheckValue = "ORIG.SND_ID_CD <> 'M2' AND"
            dlg.Show()
            dlg.TX_Name.Text = "Apple"
            dlg.Find()
            ' The prefix match keeps case: Apple pie and Apple match, but lower-case apple does
            ' not.
            Assert.Equal(New String() {"M1", "M2"}, dlg.Codes())
            dlg.CK_First.Checked = True
            dlg.Find()
            Assert.Equal(New String() {"M1"}, dlg.Codes())
            Assert.Equal(" 1/1", dlg.Logic.PageCounter())
            ' A joint written against a parenthesis.
            dlg.CK_First.Checked = False
            ' Here the joint AND is written right against a parenthesis, with no space, and must
            ' still be taken as a joint.
            dlg.CK_First.CheckValue = "AND(ORIG.SND_ID_CD <> 'M1')"
            dlg.CK_First.Checked = True
            dlg.Find()
            Assert.Equal(New String() {"M2"}, dlg.Codes())
            dlg.TX_Name.Text = ""
            dlg.CK_First.Checked = False
            dlg.Find()
            ' With no conditions and no SpecialQuery, the total is every row in MSND.
            Assert.Equal(" 1/" & TestEnv.Sql("SELECT COUNT(*) FROM MSND").ToString(), dlg.Logic.PageCounter())
        End Using
    End Sub

    <Fact>
    Public Sub D13_AddedQueryLinesNarrowEveryPageAndAreRemovedByTextOrPosition()
        Using dlg As New MsndFindDialog(JointType.tAnd)
            ' Added query lines apply to every page; the first one ends in AND so it joins the
            ' second.
            dlg.Logic.AdditionalQuery("SND_ID_CD <> 'C001' AND")
            dlg.Logic.AdditionalQuery("SND_ID_CD <> 'C032'")
            dlg.Show()
            Assert.True(dlg.Logic.ExecSQL())
            Assert.Equal(29, dlg.Codes().Length)
            Assert.Equal("C002", dlg.Codes()(0))
            dlg.MoveNextPage()
            ' The second page starts at C031 and skips C032, which shows that the added lines
            ' narrow later pages too.
            Assert.Equal(New String() {"C031", "C033"}, dlg.Codes().Take(2).ToArray())
            dlg.Logic.AdditionalQueryRemoveTo("SND_ID_CD <> 'C032'")
            ' After the removal by text, position 0 is the remaining first line, so both added
            ' lines are gone and the first page is full again from C001.
            dlg.Logic.AdditionalQueryRemoveTo(0)
            dlg.Find()
            Assert.Equal(30, dlg.Codes().Length)
            Assert.Equal("C001", dlg.Codes()(0))
            ' The lists give their items by name and their sort as text.
            Assert.Equal("名称", dlg.Logic.oFieldList.Field("SND_ID_NM").ColName)
            ' CommaText writes each sort item as the column and its direction, ending with a
            ' trailing space.
            Assert.Equal("SND_ID_CD ASC ", dlg.Logic.oSortList.CommaText())
        End Using
    End Sub

    <Fact>
    Public Sub D13_OkReturnsTheChosenRowAndCancelReturnsCancel()
        Using dlg As New MsndFindDialog(JointType.tAnd)
            dlg.Show()
            ' Row numbers count from zero, so row 2 is C003.
            dlg.SelectRow(2)
            dlg.Press("ST2SB_OK")
            Assert.Equal(DialogResult.OK, dlg.DialogResult)
            Assert.Equal("C003", dlg.ReturnRow("SND_ID_CD"))
        End Using
        Using dlg As New MsndFindDialog(JointType.tAnd)
            dlg.Show()
            dlg.TX_Name.Text = "X"
            dlg.Press("ST2SB_Cancel")
            Assert.Equal(DialogResult.Cancel, dlg.DialogResult)
            ' After Cancel, ReturnRow is Nothing even though text was typed into a condition.
            Assert.Null(dlg.ReturnRow)
        End Using
    End Sub

    <Fact>
    Public Sub D14_FormClearEmptiesTheTextBoxesOnTheTopPanel()
        Using dlg As New MsndFindDialog(JointType.tAnd)
            ' A plain TextBox, not one of the framework's controls, is still emptied when the form
            ' is shown.
            Dim plain As New TextBox With {.Text = "abc"}
            dlg.AddToTop(plain)
            dlg.Show()
            Assert.Equal("", plain.Text)
        End Using
    End Sub

End Class
