Imports System
Imports System.Data
Imports System.Text
Imports DORTAZO.Common.Util
Imports DORTAZO.Common
Imports DORTAZO.Database
Imports DORTAZO.Frame.Logics.Common
Imports System.Threading       '20031227 add

Namespace Frame.Logics

    ''' <summary>
    ''' 画面制御機能 Layer
    ''' </summary>
    ''' <remarks>
    ''' <para>Update History</para>
    ''' <list type="table">
    '''    <listheader>
    '''        <term>Update Date</term>
    '''        <description>Contents</description>
    '''    </listheader>
    '''    <item>
    '''        <term>4/17/2003</term>
    '''        <description>4/17/2003 Version：1.0.0000 
    '''        <para>Test Start</para></description>
    '''    </item>
    ''' </list>  
    ''' </remarks>
    Public Class MAINLogic

        '----------------------------------------------------------------------------- DEC
        ' メンバー変数宣言
        '----------------------------------------------------------------------------- DEC
        ' DB Reference
        Protected DB As New DORTAZO.Database.ST2DBAccess

        ' DataSet
        Protected DSet As New DataSet

        ' File Working Mode
        Protected Mode As ST2FunctionMode       ' Mode
        Private MaxNum As Integer               ' The maximal number of the additional code


        '----------------------------------------------------------------------------- DEC
        ' Constructor Method
        '----------------------------------------------------------------------------- PRC
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()
            ' With constraints off, rows filled from separate queries into one DataSet raise no
            ' unique-key or relation errors.
            DSet.EnforceConstraints = False
        End Sub

        '----------------------------------------------------------------------------- DEC
        ' Public Method
        '----------------------------------------------------------------------------- PRC
        ' ******************************************************************************
        '      処 理 名 Execute 処理
        '      機能説明 データの Execute 処理を行う
        ' -----------------------------------------------------------------------------
        ' ******************************************************************************
        Public Overridable Function Execute() As ST2ExecuteState
        End Function

        ' ******************************************************************************
        '      処 理 名 Delete 処理
        '      機能説明 データの削除処理を行う
        ' -----------------------------------------------------------------------------
        ' ******************************************************************************
        Public Overridable Function Delete() As ST2ExecuteState
        End Function

        ' ******************************************************************************
        '      処 理 名 DataSet の 初期化
        '      機能説明 DataSet(TableName) の 初期値の設定を行う
        ' -----------------------------------------------------------------------------
        ' ******************************************************************************
        Public Overridable Sub dataSetIni()

        End Sub

        Public Overridable Sub DataSetIni2()

        End Sub

        ' ******************************************************************************
        '      処 理 名 File Working Mode Get Event
        '      機能説明 File Working Mode Get を行う
        ' -----------------------------------------------------------------------------
        ' ******************************************************************************
        Public Function GetMode() As ST2FunctionMode
            Return Mode
        End Function

        ' ******************************************************************************
        '      処 理 名 File Working Mode Set Event
        '      機能説明 File Working Mode Set を行う
        ' -----------------------------------------------------------------------------
        ' ******************************************************************************
        Public Function SetMode(ByVal mode As ST2FunctionMode)
            Me.Mode = mode
        End Function

        ' ******************************************************************************
        '      処 理 名 MaxNum Get
        ' -----------------------------------------------------------------------------
        ' ******************************************************************************
        Public Function GetMaxNum() As Integer
            Return MaxNum
        End Function

        ' ******************************************************************************
        '      処 理 名 MaxNum Set
        ' -----------------------------------------------------------------------------
        ' ******************************************************************************
        Public Function SetMaxNum(ByVal MaxNum As Integer)
            Me.MaxNum = MaxNum
        End Function


        '----------------------------------------------------------------------------- PRC
        ' Working Data Source of function Mode. 
        '----------------------------------------------------------------------------- PRC
        ' ******************************************************************************
        '      機能説明 Working Data Source 取得処理
        ' -----------------------------------------------------------------------------
        '      パラメタ I         DB Table 名
        '               I         SQL 文
        '               I         並び順
        '      戻 り値  DataView
        ' -----------------------------------------------------------------------------
        '      機能説明 
        '               
        ' -----------------------------------------------------------------------------
        '      備 考　  
        '               
        ' -----------------------------------------------------------------------------
        '      履 歴   2/10/2003  
        ' ******************************************************************************
        Public Function GetDataView(ByVal strTbNm As String, ByVal strSQL As String, ByVal strSort As String) As DataView
            ' DataView の 取得
            Dim dtView As New DataView(DSet.Tables(strTbNm), strSQL, strSort, DataViewRowState.CurrentRows)

            ' strSQL is a DataView row filter expression, not a database query. An empty string
            ' keeps all current rows, and CurrentRows leaves deleted rows out.
            Return dtView
        End Function


        ' ******************************************************************************
        '      処 理 名 Unique 番号 設定
        '      機能説明 
        '               
        ' -----------------------------------------------------------------------------
        '      パラメタ I         ビュー
        '      戻 り値  
        ' -----------------------------------------------------------------------------
        '      機能説明 
        '               
        ' -----------------------------------------------------------------------------
        '      備 考　  
        '               
        ' -----------------------------------------------------------------------------
        '      履 歴    2/10/2003
        ' ******************************************************************************
        Public Function SetSeqNum(ByVal dtView As DataView) As DataView
            Dim cnt As Integer

            ' SEQ is written in the view's order, from 1 up to Count, so three rows in view order
            ' get 1, 2 and 3. The table must have a SEQ column, and rows filtered out of the view
            ' keep their old SEQ.
            For cnt = 0 To (dtView.Count - 1)
                ' UniqueNo created by a quantity SEQ column
                dtView(cnt)("SEQ") = cnt + 1
            Next
            Return dtView
        End Function

        ' ******************************************************************************
        '      機能説明 コンボボーックス 作成用 データ セット
        ' -----------------------------------------------------------------------------
        '      パラメタ I         KindCD
        '      戻 り値  DataSet
        ' -----------------------------------------------------------------------------
        '      機能説明 
        '               
        ' -----------------------------------------------------------------------------
        '      備 考　  
        '               
        ' -----------------------------------------------------------------------------
        '      履 歴     1/16/2003 Test Part
        ' ******************************************************************************
        Public Sub SetCBData(ByVal kindCD As String)
            ' The connection is opened for this load and closed at the end of the method.
            DB.CnOpen()

            Dim da As DORTAZO.Database.ST2DataAdapter
            Dim strSQL As New System.Text.StringBuilder
            Dim wSQL As String

            strSQL.Append("SELECT SND_ID_CD, " & vbCrLf)
            strSQL.Append("       SND_ID_NM " & vbCrLf)
            strSQL.Append("FROM MSND " & vbCrLf)
            '' Modify added blank space to the 'KindCD' After Key
            strSQL.Append("WHERE SND_CLS_KBN = '" + Replace(kindCD, "'", "''") & "' " & vbCrLf)
            ' Only codes whose REC_DEL_FLG is '1' are listed.
            strSQL.Append("  AND REC_DEL_FLG = '1' ")

            da = DB.CreateDataAdapter(strSQL.ToString)

            ' The table is named after kindCD itself, which is how GetCBData and GetCBDataNm find
            ' it later.
            DB.Fill(DSet, kindCD, da)
            da = Nothing

            wSQL = Nothing

            DB.CnClose()

        End Sub

        ' ******************************************************************************
        '      機能説明 コンボボックス 作成用 Array Get
        ' -----------------------------------------------------------------------------
        '      パラメタ I         KindCD
        '                    O         コンボボックス 作成用 Array ArrayList
        '      戻 り値  
        ' -----------------------------------------------------------------------------
        '      機能説明 
        '               
        ' -----------------------------------------------------------------------------
        '      備 考　  
        '               
        ' -----------------------------------------------------------------------------
        '      履 歴    1/16/2003 Test Part
        ' ******************************************************************************
        Public Function GetCBData(ByVal kindCD As String, ByVal flg As Boolean) As ArrayList
            Dim tb As DataTable
            ' SetCBData must have run for this kindCD first; otherwise tb is Nothing and the loop
            ' throws NullReferenceException.
            tb = DSet.Tables(kindCD)

            ' When flg is True, the list starts with an empty ComboData, followed by the codes in
            ' table row order. For example, two codes with flg True give three items.
            Dim ad As ArrayList = New ArrayList

            'Whether there is necessity by a condition blank ComboData 
            If flg = True Then
                ' blank
                ad.Add(New ComboData("", ""))
            End If

            ' Elements added  12/09/2002
            Dim iCount As Integer  ' Loop variable
            For iCount = 0 To tb.Rows.Count - 1
                ad.Add(New ComboData(tb.Rows(iCount)("SND_ID_CD"), tb.Rows(iCount)("SND_ID_NM")))
            Next

            tb = Nothing

            Return ad
        End Function

        ' ******************************************************************************
        '      機能説明 コンボボックス 作成用 Name Get
        ' -----------------------------------------------------------------------------
        '      パラメタ I         KindCD
        '                    I         KeyCD
        '                    O         名称 String
        '      戻 り値  
        ' -----------------------------------------------------------------------------
        '      機能説明 
        '               
        ' -----------------------------------------------------------------------------
        '      備 考　  
        '               
        ' -----------------------------------------------------------------------------
        '      履 歴    2/17/2003 Test Part
        ' ******************************************************************************
        Public Function GetCBDataNm(ByVal kindCD As String, ByVal keyCD As String) As String
            Dim tb As DataTable
            Dim iCount As Integer
            Dim rtn As String = ""

            tb = DSet.Tables(kindCD)
            ' Returns the name of the first row whose code equals keyCD, or "" when none matches.
            ' SetCBData must have loaded kindCD first.
            For iCount = 0 To (tb.Rows.Count - 1)
                If tb.Rows(iCount)("SND_ID_CD") = keyCD Then
                    rtn = tb.Rows(iCount)("SND_ID_NM")
                    Exit For
                End If
            Next
            tb = Nothing

            Return rtn
        End Function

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
        Public Function GetDataSet() As DataSet
            Return DSet
        End Function

        Public Sub SetDataSet(ByVal ds As DataSet)
            ' This replaces the set, so tables loaded earlier are no longer reachable here. The
            ' constructor's EnforceConstraints setting does not carry over to ds.
            DSet = ds
        End Sub

        ' ******************************************************************************
        '      Process Name Table取得処理
        '      機能説明 consultation slip of table
        ' -----------------------------------------------------------------------------
        '      パラメタ I         Table
        '      戻 り値  DataTable
        ' -----------------------------------------------------------------------------
        '      機能説明 
        '               
        ' -----------------------------------------------------------------------------
        '      備 考　  
        '               
        ' -----------------------------------------------------------------------------
        '      履 歴    2005.06.06
        ' ******************************************************************************
        Public Function GetTb(ByVal tbNm As String) As System.Data.DataTable

            ' Returns Nothing when DSet holds no table of that name.
            Return DSet.Tables(tbNm)
        End Function

        Public Sub ClearDtSet()
            ' Clears the rows of every table but keeps the tables themselves. GetTb still finds
            ' them, and the transaction lookups reload through SetMTRKBData on their next call.
            If Not (DSet Is Nothing) Then
                DSet.Clear()
            End If
        End Sub

        ' ******************************************************************************
        '      機能説明 the check box Boolean  define
        ' -----------------------------------------------------------------------------
        '      パラメタ I         boolean
        ' -----------------------------------------------------------------------------
        '      機能説明 
        '               
        ' -----------------------------------------------------------------------------
        '      備 考　  
        '               
        ' -----------------------------------------------------------------------------
        '      履 歴     1/11/2006
        ' ******************************************************************************
        Public Function IsChecked(ByVal DataValue As String, ByVal ChkBoxValue As String) As Boolean
            Dim rtn As Boolean = False

            ' This is a plain string comparison; with VB's = on strings, Nothing and "" count as
            ' equal.
            If DataValue = ChkBoxValue Then
                rtn = True
            End If

            Return rtn
        End Function

        ' ******************************************************************************
        '      処 理 名 Return Value Get
        '      機能説明 Return Value Get を行う
        ' -----------------------------------------------------------------------------
        '      パラメタ I     Status       True → 1 - False → 0
        '               I     TrueCode    True 時のコード値
        '               I     FalseCode   False 時のコード値
        ' -----------------------------------------------------------------------------
        '      機能説明 Return Value Get
        '               
        ' -----------------------------------------------------------------------------
        '      備 考　  
        '               
        ' -----------------------------------------------------------------------------
        '      履 歴    20031227  Add
        ' ******************************************************************************
        Public Function GetCodeByBoolean(ByVal Status As Boolean, ByVal TrueCode As String, ByVal FalseCode As String) As String
            If Status Then
                Return TrueCode
            Else
                Return FalseCode
            End If
        End Function

        ' ******************************************************************************
        '      処 理 名 Clear DataTable
        '      機能説明 
        ' -----------------------------------------------------------------------------
        '      パラメタ I      tname   table name
        ' -----------------------------------------------------------------------------
        '      機能説明 Clear DataTable
        '               
        ' -----------------------------------------------------------------------------
        '      備 考　  
        '               
        ' -----------------------------------------------------------------------------
        '      履 歴   1/31/2013 VS201305 Add
        ' ******************************************************************************
        Public Sub ClearDataTable(ByVal tname As String)
            ' Only rows are removed; the table and its columns stay. A name that is not in DSet
            ' does nothing.
            If Not (DSet.Tables(tname) Is Nothing) Then
                DSet.Tables(tname).Clear()
            End If
        End Sub

        ' ******************************************************************************
        '      処 理 名 Get Transaction Class Kbn(実施処理区分)
        '      機能説明 Get Transaction Class Kbn(実施処理区分)を行う
        ' -----------------------------------------------------------------------------
        '      パラメタ I     String prgId
        '      戻 り値  DataTable
        ' -----------------------------------------------------------------------------
        '      機能説明 Get Transaction Class Kbn(実施処理区分)を行う
        '               
        ' -----------------------------------------------------------------------------
        '      備 考　  
        '               
        ' -----------------------------------------------------------------------------
        '      履 歴    2013.01.31
        ' ******************************************************************************
        Public Function SetMTRKBData(ByVal prgId As String)
            Dim strSql As New StringBuilder

            'プログラムに設定されている実施区分を取得
            strSql.Append("SELECT")
            strSql.Append("       SPRG.PRG_ID_CD    PRG_ID_CD," & vbCrLf) 'プログラムID
            strSql.Append("       MTRST.TRN_CLS_KBN TRN_CLS_KBN, " & vbCrLf) '実施区分
            strSql.Append("       MTRST.TRN_ID_KBN  TRN_ID_KBN,  " & vbCrLf) '処理区分
            strSql.Append("       MTRKB.TRN_ID_NM   TRN_ID_NM" & vbCrLf) '処理名称
            strSql.Append("     , MTRKB.STC_CTL_FLG STC_CTL_FLG" & vbCrLf) '在庫制御フラグ
            strSql.Append("     , MTRST.TRN_DFL_FLG TRN_DFL_FLG" & vbCrLf) '表示既定
            strSql.Append("FROM  (" & vbCrLf)

            strSql.Append("       SPRG " & vbCrLf) 'プログラムマスタ
            '結合
            strSql.Append("       INNER JOIN MTRST " & vbCrLf) '処理パターンマスタ 
            strSql.Append("       ON SPRG.TRN_PTN_KBN = MTRST.TRN_PTN_KBN  " & vbCrLf)
            strSql.Append("       AND SPRG.TRN_CLS_KBN = MTRST.TRN_CLS_KBN " & vbCrLf)
            strSql.Append("       ) " & vbCrLf)

            '結合
            strSql.Append("       INNER JOIN MTRKB                       " & vbCrLf) '取引区分マスタ

            strSql.Append("       ON MTRST.TRN_ID_KBN = MTRKB.TRN_ID_KBN  " & vbCrLf)
            strSql.Append("       AND MTRST.TRN_CLS_KBN = MTRKB.TRN_CLS_KBN  " & vbCrLf)

            ' 機能設定
            strSql.Append("WHERE SPRG.PRG_ID_CD = '" + Replace(prgId, "'", "''") & "' " & vbCrLf)
            ' Only rows whose REC_DEL_FLG is '1' are loaded from MTRST and MTRKB; SPRG has no such
            ' condition.
            strSql.Append("  AND MTRST.REC_DEL_FLG = '1' " & vbCrLf)
            strSql.Append("  AND MTRKB.REC_DEL_FLG = '1' " & vbCrLf)

            ' The full statement is written to the console on every call.
            Console.WriteLine("-- SetMTRKBData.S ------------------------")
            Console.WriteLine(strSql.ToString())
            Console.WriteLine("-- SetMTRKBData.E ------------------------")

            '作業データ取得
            ClearDataTable(ST2TableInfo.GetTableName(TBLIdx.ID_MTRKB))
            ' If the query fails, CreateDataTable shows SYS012, and the table is left empty after
            ' the clear above.
            CreateDataTable(ST2TableInfo.GetTableName(TBLIdx.ID_MTRKB), strSql.ToString)

        End Function

        ' ******************************************************************************
        '      処 理 名 Get Transaction Array of (実施処理区分)
        '      機能説明 Get Transaction Array of (実施処理区分)を行う
        ' -----------------------------------------------------------------------------
        '      パラメタ I         String prgId
        '      戻 り値  ArrayList
        ' -----------------------------------------------------------------------------
        '      機能説明 
        '               
        ' -----------------------------------------------------------------------------
        '      備 考　  
        '               
        ' -----------------------------------------------------------------------------
        '      履 歴    2013.01.31
        ' ******************************************************************************
        Public Function GetMTRKBArray(ByVal prgId As String) As ArrayList
            ' Reads only the rows SetMTRKBData has already loaded. Items come out ordered by
            ' TRN_ID_KBN, with TRN_ID_KBN as the value and TRN_ID_NM as the text.
            Dim dtView As DataView = GetDataView(ST2TableInfo.GetTableName(TBLIdx.ID_MTRKB), "", "TRN_ID_KBN")
            Dim iCount As Integer

            Dim ad As New ArrayList
            '' Elements added
            For iCount = 0 To dtView.Count - 1
                ad.Add(New ComboData(dtView(iCount)("TRN_ID_KBN"), dtView(iCount)("TRN_ID_NM")))
            Next
            dtView = Nothing

            Return ad
        End Function

        ' ******************************************************************************
        '      処 理 名 Get Transaction Class Kbn(実施処理区分)
        '      機能説明 Get Transaction Class Kbn(実施処理区分)を行う
        ' -----------------------------------------------------------------------------
        '      パラメタ I     String prgId
        '      戻 り値  DataTable
        ' -----------------------------------------------------------------------------
        '      機能説明 Get Transaction Class Kbn(実施処理区分)を行う
        '               
        ' -----------------------------------------------------------------------------
        '      備 考　  
        '               
        ' -----------------------------------------------------------------------------
        '      履 歴    2013.01.31
        ' ******************************************************************************
        Public Function GetTRNCLSKB(ByVal prgId As String) As String
            Dim DtRtn As DataTable = GetTb(ST2TableInfo.GetTableName(TBLIdx.ID_MTRKB))

            If DtRtn Is Nothing Then
                Return ""
            End If

            ' The table must already exist, because a missing table returns "" without loading
            ' anything. When it exists but is empty, SetMTRKBData loads the rows for prgId. Once
            ' rows are there, they are reused for any prgId until the table is cleared.
            If DtRtn.Rows.Count() = 0 Then
                SetMTRKBData(prgId)
            End If

            ' DtRtn still refers to the table fetched before the load, so this count only sees
            ' rows that the fill adds to that same table object.
            If DtRtn.Rows.Count() = 0 Then
                Return ""
            End If

            ' Every row is joined to the program's SPRG row on TRN_CLS_KBN. For one matching SPRG
            ' row, the first row's value therefore stands for all rows.
            GetTRNCLSKB = DtRtn.Rows(0).Item("TRN_CLS_KBN")

            DtRtn = Nothing

            Return GetTRNCLSKB
        End Function

        ' ******************************************************************************
        '      処 理 名 Get Default Transaction Class Kbn(実施処理区分既定値)
        '      機能説明 Get Default Transaction Class Kbn(実施処理区分既定値)を行う
        ' -----------------------------------------------------------------------------
        '      パラメタ I     String prgId
        '      戻 り値  String
        ' -----------------------------------------------------------------------------
        '      機能説明 Get Transaction Class Kbn(実施処理区分)を行う
        '               
        ' -----------------------------------------------------------------------------
        '      備 考　  
        '               
        ' -----------------------------------------------------------------------------
        '      履 歴    2013.01.31
        ' ******************************************************************************
        Public Function GetDefTRNCLSKB(ByVal prgId) As String
            Dim DtRtn As DataTable = GetTb(ST2TableInfo.GetTableName(TBLIdx.ID_MTRKB))

            If DtRtn Is Nothing Then
                Return ""
            End If

            If DtRtn.Rows.Count() = 0 Then
                SetMTRKBData(prgId)
            End If

            If DtRtn.Rows.Count() = 0 Then
                Return ""
            End If

            Dim TRNIDKBN As String = ""
            ' The first row flagged TRN_DFL_FLG='1' wins; without one, the lowest TRN_ID_KBN in
            ' sort order is taken. Example: rows "01" and "02", with only "02" flagged, give "02";
            ' with neither flagged they give "01". The empty check above keeps the Select from
            ' returning no rows.
            If DtRtn.Select("TRN_DFL_FLG='1'").Length > 0 Then
                TRNIDKBN = ST2StringUtil.ConvNullValueToString(DtRtn.Select("TRN_DFL_FLG='1'")(0).Item("TRN_ID_KBN"))
            Else
                TRNIDKBN = ST2StringUtil.ConvNullValueToString(DtRtn.Select("", "TRN_ID_KBN")(0).Item("TRN_ID_KBN"))
            End If

            GetDefTRNCLSKB = TRNIDKBN
            DtRtn = Nothing

            Return GetDefTRNCLSKB
        End Function

        ' ******************************************************************************
        '      処 理 名 Get Transaction StcCtl
        '      機能説明 Get Transaction StcCtl
        ' -----------------------------------------------------------------------------
        '      パラメタ I     String prgId
        '      戻 り値  DataTable
        ' -----------------------------------------------------------------------------
        '      機能説明 Get Transaction StcCtl
        '               
        ' -----------------------------------------------------------------------------
        '      備 考　  
        '               
        ' -----------------------------------------------------------------------------
        '      履 歴    2013.01.31
        ' ******************************************************************************
        Public Function GetTRNIDKB_StcCtl(ByVal prgId As String, ByVal TrnIdKbn As String) As String
            Dim DtRtn As DataTable = GetTb(ST2TableInfo.GetTableName(TBLIdx.ID_MTRKB))
            If DtRtn Is Nothing Then Return ""

            ' Unlike the two methods above, there is no second empty check here. With no rows, or
            ' no row matching TrnIdKbn, the method returns "".
            If DtRtn.Rows.Count() = 0 Then SetMTRKBData(prgId)

            Dim TRNIDNM As String = ""
            Dim Row As DataRow
            Dim tRow() As DataRow = DtRtn.Select("TRN_ID_KBN='" + TrnIdKbn + "' ")

            ' Only the first matching row's STC_CTL_FLG is used, and ConvNullValueToString turns
            ' it into a string.
            For Each Row In tRow
                TRNIDNM = ST2StringUtil.ConvNullValueToString(Row.Item("STC_CTL_FLG"))
                Exit For
            Next
            DtRtn = Nothing

            Return TRNIDNM
        End Function

        ' ******************************************************************************
        '      処 理 名 Get Transaction COMLogic Instance
        '      機能説明 
        ' -----------------------------------------------------------------------------
        '      パラメタ 
        '      戻 り値  COMLogic
        ' -----------------------------------------------------------------------------
        '      機能説明 
        '               
        ' -----------------------------------------------------------------------------
        '      備 考　  
        '               
        ' -----------------------------------------------------------------------------
        '      履 歴    2013.01.31
        '                              
        ' ******************************************************************************
        Public Function GetCOMLogi() As COMLogic
            ' Every call returns the same COMLogic instance, created on first use.
            CreateCOMLogiInstance()

            GetCOMLogi = mComLogic
        End Function

        ' ******************************************************************************
        '      機能説明 
        '               
        ' -----------------------------------------------------------------------------
        '      機能説明 
        '               
        ' -----------------------------------------------------------------------------
        '      備 考　  
        '               
        ' -----------------------------------------------------------------------------
        '      履 歴    2013.01.31
        '                              
        ' ******************************************************************************
        Private Sub CreateCOMLogiInstance()
            '共通処理クラス
            If IsNothing(mComLogic) = True Then
                ' The public folder process logic instance 
                mComLogic = New DORTAZO.Frame.Logics.Common.COMLogic
            End If
            ' COMLogic is created once per instance and is given this object's DB access only when
            ' it has none yet, so both share one DB access object.
            If mComLogic.IsExistInstanceDBAccess() = False Then
                ' The public folder process logic instance 
                mComLogic.SetDBAccess(DB)
            End If
        End Sub

        Private mRetCodeExecuteThread As Object
        Private mComLogic As DORTAZO.Frame.Logics.Common.COMLogic

        ''20031227 add start
        ' ******************************************************************************
        '      機能説明 Sync. Logic of thread
        ' -----------------------------------------------------------------------------
        '      パラメタ the execution method of Delegate Delegate Method:
        ' ******************************************************************************
        Public Sub CallSync(ByVal method As System.Delegate)
            Dim th As Thread

            Try

                ' method must be a parameterless Sub delegate compatible with ThreadStart. Any
                ' other delegate type makes CType throw InvalidCastException.
                th = New Thread(CType(method, System.Threading.ThreadStart))
                th.Name = "Execute"
                th.Start()    'The thread starting
                th.IsBackground = True ' Run as a background thread
                ' Join blocks the caller until method returns, so the work runs on another thread
                ' but the call behaves synchronously.
                th.Join() ' Wait for the thread to complete

            Catch ex As System.Exception

                Throw (ex)

            Finally

                th = Nothing

            End Try

        End Sub
        ''20031227 add end


    End Class

End Namespace
