Imports System.Collections

Imports System.Xml

Imports System.Data
Imports DORTAZO.Reports.Common
Imports DORTAZO.Common.Util
Imports DORTAZO.Common
Imports DORTAZO.Database

Namespace Frame.Logics

    ''' <summary>
    ''' PRTLogic ClassCD Application Logic Class
    ''' </summary>
    ''' <remarks></remarks>
    Public Class PRTLogic

        ' DB Reference
        Protected DB As New DORTAZO.Database.ST2DBAccess
        Protected OutType As String
        Protected RptKeyCd As String
        Protected ClaYMDCd As String
        Protected CliCDCd As String

        '帳票プレビュー用データセット
        Protected DSet As DataSet = New System.Data.DataSet

        Protected RptID As String
        Protected RptPrvFlg As Integer
        Protected Const CLISpeKbn As String = "51" 'The clinic character divisions
        Protected ReportTypeId As String

        Public Sub New()

            ' The connection opened here stays open until CreateDataTable closes it in its Finally
            ' block.
            DB.CnOpen()

        End Sub

        ''' <summary>
        ''' print process
        ''' </summary>
        ''' <remarks></remarks>
        Public Overridable Sub Print(ByVal PrintMode As ST2OutPutType)

        End Sub

        ''' <summary>
        ''' DORTAZO.Database.ST2Command Object Create
        ''' </summary>
        ''' <param name="Sql">SQL Statement</param>
        ''' <returns>DORTAZO.Database.ST2Command</returns>
        ''' <remarks></remarks>
        Protected Function CreateDataCommand(ByVal Sql As String) As DORTAZO.Database.ST2Command
            Return DB.CreateCommand(Sql)
        End Function

        ''' <summary>
        ''' DORTAZO.Database.ST2DataAdapter Object Create
        ''' </summary>
        ''' <param name="Cmd">DORTAZO.Database.ST2Command Object</param>
        ''' <returns>DORTAZO.Database.ST2DataAdapter</returns>
        ''' <remarks></remarks>
        Protected Function CreateDataAdapter(ByVal Cmd As DORTAZO.Database.ST2Command) As DORTAZO.Database.ST2DataAdapter
            Return DB.CreateDataAdapter(Cmd)
        End Function

        ''' <summary>
        ''' Execute A Sql Statement
        ''' </summary>
        ''' <param name="Sql">SQL Statement</param>
        ''' <returns>strLetterType(String)</returns>
        ''' <remarks></remarks>
        Protected Function GetOneRecord(ByVal Sql As String) As String
            Dim Cmd As DORTAZO.Database.ST2Command = CreateDataCommand(Sql)
            Dim strLetterType As String
            strLetterType = DB.ExecuteScalar(Cmd)

            Return strLetterType
        End Function

        ''' <summary>
        ''' Report Data Get Event
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overridable Function GetData() As Integer

        End Function

        ''' <summary>
        ''' Get Report Item Information
        ''' </summary>
        ''' <remarks></remarks>
        Protected Function GetRptItem() As Hashtable
            Dim xmlDoc As New XmlDocument
            Dim rtn As New Hashtable
            Dim strName As String
            Dim strText As String

            ' ReportTypeId must be set before this call. For example, "R01" gives <environment
            ' path>\ReportsXml\R01.xml.
            Dim xmlPath As String = DORTAZO.Common.App.ST2App.GetSystemInfo.GetEnvironmentFilePath() & "\ReportsXml\" & ReportTypeId & ".xml"

            xmlDoc.Load(xmlPath)
            ' The root element must be DefFormItems, or xmlDoc("DefFormItems") returns Nothing and
            ' the loop throws. Only FormItem children are read, and every other node is skipped.
            For Each chldNd As XmlNode In xmlDoc("DefFormItems")
                If chldNd.Name = "FormItem" Then
                    ' A FormItem without a Name or Text attribute makes GetNamedItem return
                    ' Nothing, and this line throws. A repeated Name makes Hashtable.Add throw, so
                    ' names must be unique within one file.
                    strName = chldNd.Attributes.GetNamedItem("Name").Value
                    strText = chldNd.Attributes.GetNamedItem("Text").Value
                    rtn.Add(strName, strText)
                End If
            Next

            Return rtn
        End Function

        ''' <summary>
        ''' Get DataTable
        ''' </summary>
        ''' <param name="tbNm">Table Name</param>
        ''' <returns>DataTable</returns>
        ''' <remarks></remarks>
        Public Function GetTb(ByVal tbNm As String) As System.Data.DataTable


            ' Returns Nothing when DSet holds no table of that name.
            Return DSet.Tables(tbNm)
        End Function

        ''' <summary>
        ''' Clear DataTable
        ''' </summary>
        ''' <param name="tname">table name</param>
        ''' <remarks>
        ''' </remarks>
        Public Sub ClearDataTable(ByVal tname As String)
            ' Only rows are removed; the table and its columns stay. A name that is not in DSet
            ' does nothing.
            If Not (DSet.Tables(tname) Is Nothing) Then
                DSet.Tables(tname).Clear()
            End If
        End Sub

        ''' <summary>
        ''' creat SQL to take data
        ''' </summary>
        ''' <param name="tableName"> Name </param>
        ''' <param name="sql"> SQL statement </param>
        ''' <remarks>
        ''' March 5, 2012, Version 1.10
        ''' </remarks>
        Public Sub CreateDataTable(ByVal tableName As String, ByVal sql As String)
            Dim da As DORTAZO.Database.ST2DataAdapter
            Try
                DB.CnOpen()

                da = DB.CreateDataAdapter(sql) ' Create adapter

                DB.Fill(DSet, tableName, da) 'Execute
                da = Nothing
            Catch eX As System.Exception
                ST2ErrorManager.WriteLog(eX)
                ST2Message2.Show("SYS012", , ST2ErrorManager.GetErrorInfo(eX))
            Finally
                ' This runs on success and on failure, so each call leaves the connection closed.
                DB.CnClose()
                da = Nothing
            End Try
        End Sub
    End Class

End Namespace
