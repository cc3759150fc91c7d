Imports System.Reflection
Imports DORTAZO
Imports DORTAZO.Common
Imports DORTAZO.Frame.Forms
Imports DORTAZO.Frame.Logics

' D9 main screen commands, closing and DataSet viewer; D10 the screen's capture
Public Class MainFormTests

    ' The application's screen: every hook writes its name to the log.
    Private Class LoggingScreen
        Inherits MAINForm
        ''' <summary>
        ''' The same list is handed to LoggingLogic, so hooks from the form and from the logic land
        ''' in one ordered log.
        ''' </summary>
        Public ReadOnly Log As New List(Of String)
        ''' <summary>
        ''' CheckExecute returns this value. Setting it False lets a test stop a command at its
        ''' first check.
        ''' </summary>
        Public CheckAnswer As Boolean = True

        Public Sub New(ByVal toolbar As ST2ToolBarGroupType)
            MyBase.New("EXAMPLE", "")
            ' The form's logic is replaced so that Execute and Delete write to the shared log.
            FrmLg = New LoggingLogic(Log)
            ' T1 has no rows, which is why the DataSet viewer's tab reads "T1 (0)".
            FrmLg.GetDataSet().Tables.Add("T1").Columns.Add("C1")
            SetToolBarInfo(New ST2ToolBarGroupType() {toolbar, toolbar, toolbar})
            ' Closing normally asks no question here. Tests that need the question set this back
            ' to True.
            FormCloseMessage = False
        End Sub

        Public Sub PressKey(ByVal key As Keys)
            ' OnKeyDown is called directly, so the form's function-key handling runs without real
            ' keyboard input.
            OnKeyDown(New KeyEventArgs(key))
        End Sub

        Public Function Button(ByVal name As String) As Button
            ' The search includes nested containers. Indexing (0) throws if no control has that
            ' name.
            Return Controls.Find(name, True)(0)
        End Function

        Public Overrides Function CheckExecute() As Boolean
            Log.Add("CheckExecute")
            Return CheckAnswer
        End Function
        Public Overrides Sub BeforExecute()
            Log.Add("BeforExecute")
        End Sub
        Public Overrides Sub AfterExecute()
            Log.Add("AfterExecute")
        End Sub
        Public Overrides Sub BeforDelete()
            Log.Add("BeforDelete")
        End Sub
        Public Overrides Sub FormClear()
            Log.Add("FormClear")
        End Sub
        Public Overrides Sub BeforeOutPutData()
            Log.Add("BeforeOutPutData")
        End Sub
        Public Overrides Sub OutPutData()
            ' Enabled is logged to show the form is disabled while output runs. It is enabled
            ' again afterwards.
            Log.Add("OutPutData enabled=" & Me.Enabled)
        End Sub
        Public Overrides Sub AfterOutPutData()
            Log.Add("AfterOutPutData")
        End Sub
    End Class

    Private Class LoggingLogic
        Inherits MAINLogic
        Private ReadOnly mLog As List(Of String)
        Public Sub New(ByVal log As List(Of String))
            mLog = log
        End Sub
        Public Overrides Function Execute() As ST2ExecuteState
            mLog.Add("Execute")
        End Function
        Public Overrides Function Delete() As ST2ExecuteState
            mLog.Add("Delete")
        End Function
    End Class

    Public Sub New()
        TestEnv.Init()
    End Sub

    Private Function Open(ByVal toolbar As ST2ToolBarGroupType) As LoggingScreen
        Dim frm As New LoggingScreen(toolbar)
        ' Authority must pass before the form is shown. DoEvents then lets the pending load and
        ' show messages run.
        Assert.True(frm.CheckAuthority())
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    <Fact>
    Public Sub D9_EachCommandRunsItsHooksInOrder()
        Using frm As LoggingScreen = Open(ST2ToolBarGroupType.EntryNormalWithPrint)
            frm.Button("BT_EXECUTE").PerformClick()
            frm.PressKey(Keys.F2)
            frm.PressKey(Keys.F3)
            frm.Button("BT_OUTPUT").PerformClick()
            ' The button click runs the execute hooks. F2 runs delete, F3 clears the form, and the
            ' output button runs the three output hooks.
            Assert.Equal(New String() {"CheckExecute", "BeforExecute", "Execute", "AfterExecute", "BeforDelete", "Delete", "FormClear",
                                       "BeforeOutPutData", "OutPutData enabled=False", "AfterOutPutData"}, frm.Log.ToArray())
            Assert.True(frm.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub D9_AFalseCheckStopsAndADisabledButtonsKeyDoesNothing()
        ' This toolbar has no delete, so F2 adds nothing to the log.
        Using frm As LoggingScreen = Open(ST2ToolBarGroupType.EntryNoDeleteWithPrint)
            frm.CheckAnswer = False
            frm.PressKey(Keys.F1)
            frm.PressKey(Keys.F2)
            Assert.Equal(New String() {"CheckExecute"}, frm.Log.ToArray())
            ' Enter with no active control (the form itself has focus) does nothing.
            frm.SetFocus(frm, Nothing, Keys.Enter)
            ' F12 closes the screen, which leaves it hidden.
            frm.PressKey(Keys.F12)
            Assert.False(frm.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub D9_ClosingAsksFirstAndStaysOpenOnCancel()
        Using frm As LoggingScreen = Open(ST2ToolBarGroupType.EntryNormalWithPrint)
            frm.FormCloseMessage = True
            ' Answering Cancel to the close question keeps the form open. The box's text is
            ' recorded.
            Using answer As New TestEnv.ModalAnswer(DialogResult.Cancel)
                frm.Close()
                Assert.Equal("画面を閉じます。よろしいですか？", answer.Texts.Single())
            End Using
            Assert.True(frm.Visible)
            Using answer As New TestEnv.ModalAnswer(DialogResult.OK)
                frm.Close()
            End Using
            Assert.False(frm.Visible)
        End Using
    End Sub

    ' A screen whose title and label come from FormsXml.
    Public Class LabelledScreen
        Inherits DORTAZO.Common.App.ST2Form
        Public LB_Name As New Label
        Public Sub New()
            ' The id TESTFORM makes the screen read FormsXml/TESTFORM.xml.
            MyBase.New("TESTFORM", "")
            Controls.Add(LB_Name)
        End Sub
    End Class

    <Fact>
    Public Sub D9_TitleAndLabelsComeFromFormsXml()
        Dim xmlFile As String = IO.Path.Combine(DORTAZO.Common.App.ST2App.GetSystemInfo().GetEnvironmentFilePath(), "FormsXml", "TESTFORM.xml")
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(xmlFile))
        ' The file must exist before the screen is built and shown. The Finally removes it even
        ' when an assertion fails.
        IO.File.WriteAllText(xmlFile, "<DefFormItems><FormTitle Text=""テスト画面""/><FormItem Name=""LB_Name"" Text=""名称""/></DefFormItems>")
        Try
            Using frm As New LabelledScreen
                frm.Show()
                Assert.Equal("テスト画面", frm.Text)
                Assert.Equal("名称", frm.LB_Name.Text)
            End Using
        Finally
            IO.File.Delete(xmlFile)
        End Try
    End Sub

    <Fact>
    Public Sub D9_TitleDoubleClickShowsTheDataSet()
        Using frm As LoggingScreen = Open(ST2ToolBarGroupType.EntryNormalWithPrint)
            Dim title As Control = frm.Controls.Find("LA_TITLE", True)(0)
            ' OnDoubleClick is protected, so it is invoked through reflection on the title label.
            GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(title, New Object() {EventArgs.Empty})
            Dim viewer As DORTAZO.Tools.DataSetViewer = Application.OpenForms.OfType(Of DORTAZO.Tools.DataSetViewer).Single()
            ' The tab text combines the table name with its row count, 0.
            Assert.Equal("T1 (0)", viewer.Controls.OfType(Of TabControl).Single().TabPages(0).Text)
            viewer.Close()
        End Using
    End Sub

    <Fact>
    Public Sub D10_CaptureHoldsTheFormsPixels()
        Using frm As LoggingScreen = Open(ST2ToolBarGroupType.EntryNormalWithPrint)
            ' The colour is compared through ToArgb, so only the pixel's value matters.
            frm.BackColor = Color.FromArgb(10, 200, 30)
            frm.Refresh()
            Application.DoEvents()
            Dim capture As New ST2CaptureScreen
            capture.SetFormImageToCapture(frm)
            ' The centre of the client area is sampled because no child control lies there in this
            ' screen.
            Dim px As Color = capture.GetFormImage().GetPixel(frm.ClientSize.Width \ 2, frm.ClientSize.Height \ 2)
            Assert.Equal(Color.FromArgb(10, 200, 30).ToArgb(), px.ToArgb())
            ' The hard copy button prints the screen on the printer stand-in.
            Dim since As DateTime = DateTime.Now
            frm.Button("BT_HARDCOPY").PerformClick()
            Assert.True(TestEnv.PrintedSince(since))
        End Using
    End Sub

End Class
