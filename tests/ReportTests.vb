Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports DORTAZO
Imports DORTAZO.Common.App
Imports DORTAZO.Frame.Logics
Imports DORTAZO.Reports

' D15 reports: report items from ReportsXml into ST2PrintManager, each output type
Public Class ReportTests

    ' The application's report, its print manager and its print logic.
    Private Class SlipReport
        Inherits ReportClass
        Public Sub New()
            ' These three names are the formulas whose values appear in every non-CSV output file.
            MyBase.New("STLOGINID", "TITLE", "NOTE")
        End Sub
    End Class

    Private Class SlipPrintManager
        Inherits ST2PrintManager
        Public Sub New(ByVal outputType As ST2OutPutType)
            RptObj = New SlipReport
            DSet = New DataSet("SLIP")
            DSet.Tables.Add("LINES").Columns.Add("ITEM")
            DSet.Tables(0).Rows.Add("りんご")
            OutType = outputType
            ' The key R01 and GetOutFileId's F1 make up the output file name EXAMPLE_F1_R01 with
            ' the type's extension.
            RptKeyCd = "R01"
        End Sub
        Protected Overrides Function GetOutFileId() As Object
            Return "F1"
        End Function
    End Class

    Private Class SlipPrtLogic
        Inherits PRTLogic
        Public Function Items() As Hashtable
            ' ReportTypeId must be set before GetRptItem, because it chooses
            ' ReportsXml/TESTR01.xml.
            ReportTypeId = "TESTR01"
            Return GetRptItem()
        End Function
    End Class

    Public Sub New()
        TestEnv.Init()
    End Sub

    Private Shared Function Items() As Hashtable
        Dim xmlFile As String = Path.Combine(ST2App.GetSystemInfo().GetEnvironmentFilePath(), "ReportsXml", "TESTR01.xml")
        Directory.CreateDirectory(Path.GetDirectoryName(xmlFile))
        ' The XML comment between the items must be skipped. NOTE's apostrophe comes out doubled
        ' in the formula as 'O''Neil'.
        File.WriteAllText(xmlFile, "<DefFormItems><FormItem Name=""TITLE"" Text=""納品書""/><!-- x --><FormItem Name=""NOTE"" Text=""O'Neil""/></DefFormItems>")
        Try
            ' The items are read before the Finally deletes the file.
            Return New SlipPrtLogic().Items()
        Finally
            File.Delete(xmlFile)
        End Try
    End Function

    <Fact>
    Public Sub D15_EachFileOutputHoldsTheFormulaValuesAndTheRows()
        Dim outDir As String = ST2App.GetSystemInfo().GetOutPutPath()
        For Each pair In {Tuple.Create(ST2OutPutType.CrToAcrobatReader, ".pdf"), Tuple.Create(ST2OutPutType.CrToExcel, ".xls"),
                          Tuple.Create(ST2OutPutType.CrToWord, ".doc"), Tuple.Create(ST2OutPutType.CrToHTML40, ".html"),
                          Tuple.Create(ST2OutPutType.ToCsvFile, ".csv"), Tuple.Create(ST2OutPutType.ToTextFile, ".txt")}
            Dim outFile As String = Path.Combine(outDir, "EXAMPLE_F1_R01" & pair.Item2)
            ' The file is deleted first, so the text read afterwards comes from this output and
            ' not an earlier run.
            File.Delete(outFile)
            Dim manager As New SlipPrintManager(pair.Item1)
            manager.OutPutData(Items())
            Dim text As String = File.ReadAllText(outFile)
            Assert.Contains("りんご", text)
            ' CSV holds the rows alone.
            If pair.Item2 = ".csv" Then Continue For
            Assert.Contains("STLOGINID = ' EXAMPLE '", text)
            Assert.Contains("TITLE = '納品書'", text)
            Assert.Contains("NOTE = 'O''Neil'", text)
        Next
    End Sub

    <Fact>
    Public Sub D15_PreviewShowsTheReportAndTheDebugWindowTheData()
        Using answer As New TestEnv.ModalAnswer(DialogResult.OK)
            Dim manager As New SlipPrintManager(ST2OutPutType.CrToPreview)
            manager.OutPutData(Items())
            ' The preview box is answered OK, and its text carries the TITLE formula.
            Assert.Contains("TITLE = '納品書'", answer.Texts.Single())
        End Using
        Dim debugManager As New SlipPrintManager(ST2OutPutType.ToDebugWindow)
        ' An empty item table is enough for the debug window, which shows the DataSet named SLIP.
        debugManager.OutPutData(New Hashtable)
        Dim viewer As Form = Application.OpenForms.OfType(Of DORTAZO.Tools.DataSetViewer).Single()
        Assert.Contains("SLIP", viewer.Text)
        viewer.Close()
    End Sub

    <Fact>
    Public Sub D15_PrinterOutputReachesThePrinter()
        Dim since As DateTime = DateTime.Now
        Using answer As New TestEnv.ModalAnswer(DialogResult.OK)
            Dim manager As New SlipPrintManager(ST2OutPutType.CrToPrinter)
            manager.OutPutData(Items())
            ' Printer output raises exactly one modal box.
            Assert.Single(answer.Texts)
        End Using
        Assert.True(TestEnv.PrintedSince(since))
    End Sub

End Class
