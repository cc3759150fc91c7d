' Wraps one database connection and an optional transaction behind provider-neutral ST2 types,
' builds commands and adapters that take on the current connection and transaction, and runs
' queries, fills and DataSet updates through them. A caller opens with CnOpen, may call
' BeginTrans, runs its work, ends with CommitTrans or RollBackTrans, and finally calls CnClose.
' BeginTrans first inserts a row into the SLCK table through a separate instance held in
' DBForLock, on its own connection, and each commit or rollback deletes that row again through
' UnlockDB. DataSet updates hook the provider adapter's RowUpdating event, so before each added or
' modified row is written a count query checks for a duplicate key or a changed update stamp.
Option Explicit On 

Imports System
Imports System.Data
Imports DORTAZO.Common.App
Imports System.Diagnostics

Namespace Database

    ''' <summary>
    ''' すべてのDB処理に共通の処理を行うクラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ST2DBAccess
        ''' <summary>
        ''' Provider kind read in the constructor; it is handed to every connection and adapter this
        ''' instance creates.
        ''' </summary>
        Private m_DBType As DBType               'DBの種類
        ''' <summary>
        ''' Read only by CreateConnection, so it matters only when CnOpen finds Conn still Nothing.
        ''' </summary>
        Private m_strConnection As String        'Connectionオブジェクトの引数に渡す接続文字列

        ''' <summary>Connectionオブジェクト</summary>
        Public Conn As ST2Connection = Nothing

        ''' <summary>トランザクション用Transactionオブジェクト</summary>
        Private Trans As ST2Transaction = Nothing

        ''' <summary>DB更新時ロックの作成日付</summary>
        Private strLCK_CRE_YMD As String = ""

        ''' <summary>DB更新時ロックの作成時間</summary>
        Private strLCK_CRE_HMS As String = ""

        ''' <summary>排他制御用のST2DBAccessオブジェクト</summary>
        Private DBForLock As ST2DBAccess


#Region "DB接続処理　接続設定"

        ''' <summary>
        ''' SetDBEnv is private and is called only here, so type and connection string are fixed for
        ''' the life of the instance, and later changes to system info are not picked up by it.
        ''' </summary>
        Public Sub New()
            ' The type and the connection string come from system info.
            ' DBForLock instances are built the same way.
            SetDBEnv(ST2App.GetSystemInfo().GetConnectDBType(), CStr(ST2App.GetSystemInfo().GetConnectString()))
        End Sub

        ''' <summary>
        ''' DB接続環境設定
        ''' </summary>
        ''' <param name="type">DB接続方式</param>
        ''' <param name="strConnection">接続文字列</param>
        ''' <remarks></remarks>
        Private Sub SetDBEnv(ByVal type As DBType, ByVal strConnection As String)
            m_DBType = type
            m_strConnection = strConnection
        End Sub

#End Region

        ''' <summary>
        ''' Connectionオブジェクトの生成
        ''' </summary>
        ''' <returns>Connectionオブジェクト</returns>
        ''' <remarks></remarks>
        Public Function CreateConnection() As ST2Connection
            ' Each call returns a new connection and does not touch Conn; within this class only
            ' CnOpen stores the result in Conn.
            Return New ST2Connection(Me.GetDBType(), m_strConnection)

        End Function

        ''' <summary>
        ''' Commandオブジェクトの生成
        ''' </summary>
        ''' <returns>Commandオブジェクト</returns>
        ''' <remarks></remarks>
        Public Function CreateCommand(ByVal SQL As String) As ST2Command
            ' Binds the command to whatever Conn and Trans hold at this moment. On DBForLock,
            ' Trans is always Nothing, because nothing in this class calls BeginTrans on that
            ' instance.
            Return New ST2Command(SQL, Me.Conn, Me.Trans)

        End Function

        ''' <summary>
        ''' Dataadapterオブジェクトの生成
        ''' </summary>
        ''' <returns>Commandオブジェクト</returns>
        ''' <remarks></remarks>
        Public Function CreateDataAdapter(ByVal SQL As String) As ST2DataAdapter
            ' OnRowUpdating_Common uses this overload for its check query, so that query runs on
            ' Conn inside the current transaction, if there is one.
            Return New ST2DataAdapter(Me.GetDBType(), SQL, Me.Conn, Me.Trans)

        End Function

        ''' <summary>
        ''' Only the provider type and the command are passed, so Conn and Trans reach the adapter
        ''' only through what the command already holds.
        ''' </summary>
        Public Function CreateDataAdapter(ByVal cmd As ST2Command) As ST2DataAdapter
            Return New ST2DataAdapter(Me.GetDBType(), cmd)

        End Function

#Region "接続パラメータ取得処理"

        Public Function GetDBType() As DBType
            Return m_DBType
        End Function

        ''' <summary>
        ''' Stays Nothing until CnOpen runs, unless a caller assigns the public Conn field directly.
        ''' </summary>
        Public Function GetConnection() As ST2Connection
            Return Conn
        End Function

#End Region


#Region "DBコネクション処理"
        ''' <summary>
        ''' DBコネクション（プールから）の取得
        ''' </summary>
        ''' <returns>True:取得成功 False:取得失敗</returns>
        ''' <remarks>
        ''' ・Connectionオブジェクトの生成
        ''' </remarks>
        Public Function CnOpen() As Boolean
            ' The function can only return True, because every failure leaves through the Catch as
            ' a DbException with code DB-0001 and the provider's message.
            Dim bRtn As Boolean = False

            Try
                'Transactionを初期化
                If Me.IsBeginTransaction Then
                    ' Only the reference is dropped and no commit or rollback is sent, so after a
                    ' reopen IsBeginTransaction reads False.
                    Trans = Nothing
                End If

                'Connectionオブジェクトがまだ生成されていない？
                If Me.Conn Is Nothing Then
                    ' Conn is created once and kept, and later CnOpen calls only reopen it when it
                    ' is not open.
                    Me.Conn = Me.CreateConnection()
                End If

                If Me.Conn.State <> ConnectionState.Open Then
                    Me.Conn.Open()
                End If

                bRtn = True

            Catch ex As System.Exception
                Throw New DORTAZO.Exception.DbException("DB-0001", ex.Message)
            End Try

            Return bRtn

        End Function

        ''' <summary>
        ''' コネクションの解放
        ''' </summary>
        ''' <remarks>
        ''' ・ConnectionオブジェクトのClose
        ''' </remarks>
        Public Sub CnClose()

            'Transactionを初期化
            If Me.IsBeginTransaction Then
                ' As in CnOpen, the transaction reference is discarded without commit or rollback.
                ' The SLCK row is not touched here, because UnlockDB runs only from the commit and
                ' rollback methods and from a failed BeginTrans.
                Trans = Nothing
            End If

            ' Calling CnClose before any CnOpen is allowed and does nothing beyond the step above.
            If Me.Conn Is Nothing Then
                Exit Sub
            End If

            If Me.Conn.State <> ConnectionState.Closed Then
                Me.Conn.Close()
            End If

        End Sub

        ''' <summary>
        ''' トランザクション中チェック
        ''' </summary>
        ''' <returns>True:トランザクション中 False:トランザクション中じゃない</returns>
        ''' <remarks></remarks>
        Public Function IsBeginTransaction() As Boolean
            Dim bRtn As Boolean = False

            ' The answer rests only on whether Trans holds a reference; the connection state is
            ' not checked.
            If Trans Is Nothing Then
                Exit Function
            Else
                bRtn = True
            End If

            Return bRtn
        End Function

        ''' <summary>
        ''' 現在のTransaction取得
        ''' </summary>
        ''' <returns>Transactionオブジェクト</returns>
        ''' <remarks></remarks>
        Public Function GetTran() As ST2Transaction
            ' Returns Nothing outside a transaction, and also after CnOpen or CnClose has dropped
            ' the reference.
            Return Trans
        End Function

#End Region

#Region "トランザクション処理"
        ''' <summary>
        ''' トランザクションの開始
        ''' </summary>
        ''' <remarks>
        ''' ・Connectionオブジェクトの取得
        ''' ・Transactionオブジェクトの生成
        ''' ・Transactionオブジェクトの開始
        ''' </remarks>
        Public Sub BeginTrans()

            ' The lock row is written before the transaction starts. If LockDB throws
            ' DbLockException, the method leaves here and Trans is unchanged.
            LockDB()
            ' A transaction already held is dropped without commit or rollback before the new one
            ' begins.
            If Not IsNothing(Trans) Then
                Trans = Nothing
            End If

            ' Only commands and adapters created after this line receive the new transaction.
            ' If it cannot begin, the lock record just written is removed again.
            Try
                ' Conn must already be open through CnOpen. If Conn is Nothing, the error raised
                ' here also goes through UnlockDB before it is rethrown.
                Trans = Conn.BeginTransaction()
            Catch
                UnlockDB()
                Throw
            End Try

        End Sub

        ''' <summary>
        ''' トランザクションのコミット
        ''' </summary>
        ''' <remarks>
        ''' ・Transactionオブジェクトのコミット
        ''' </remarks>
        Public Sub CommitTrans()
            ' The Finally removes the SLCK row even when Commit throws. In that case the
            ' assignment to Nothing is skipped, so IsBeginTransaction still reads True afterwards.
            Try
                If Not IsNothing(Trans) Then
                    Trans.Commit()
                End If
                Trans = Nothing
            Finally
                UnlockDB()
            End Try
        End Sub

        ''' <summary>
        ''' トランザクション処理を分割する時のコミット(コミットしてもトランザクション処理は継続)
        ''' </summary>
        ''' <param name="bTransContinue">True:トランザクションを継続する</param>
        ''' <remarks></remarks>
        Public Sub CommitTrans(ByVal bTransContinue As Boolean)

            ' With False this behaves like CommitTrans(). With True and no transaction held,
            ' nothing is committed, but a new transaction is still begun on Conn.
            Try
                If Not IsNothing(Trans) Then
                    Trans.Commit()
                End If
                ' With bTransContinue True a new transaction is begun for the commands that follow,
                ' and IsBeginTransaction stays True, but the SLCK record is still released below.
                If bTransContinue = False Then
                    Trans = Nothing
                Else
                    Trans = Conn.BeginTransaction()
                End If
            Finally
                UnlockDB()
            End Try
        End Sub

        ''' <summary>
        ''' トランザクションのロールバック
        ''' </summary>
        ''' <remarks>
        ''' ・Transactionオブジェクトのロールバック
        ''' </remarks>
        Public Sub RollBackTrans()
            ' Calling this with no transaction is allowed: nothing is rolled back, but UnlockDB
            ' still runs, and with no DBForLock yet it returns False without raising.
            Try
                If Not IsNothing(Trans) Then
                    Trans.RollBack()
                End If
                Trans = Nothing
            Finally
                UnlockDB()
            End Try
        End Sub

        ''' <summary>
        ''' トランザクション処理を分割する時のロールバック(ロールバックしてもトランザクション処理は継続)
        ''' </summary>
        ''' <param name="bTransContinue">True:トランザクションを継続する</param>
        ''' <remarks></remarks>
        Public Sub RollBackTrans(ByVal bTransContinue As Boolean)

            ' Mirrors the committing overload. With True a fresh transaction replaces the
            ' rolled-back one while the SLCK row is still deleted, so the continued work runs with
            ' no lock row.
            Try
                If Not IsNothing(Trans) Then
                    Trans.RollBack()
                End If
                If bTransContinue = False Then
                    Trans = Nothing
                Else
                    Trans = Conn.BeginTransaction()
                End If
            Finally
                UnlockDB()
            End Try
        End Sub


#End Region

#Region "コマンド実行・Fillデータ取得処理"
        ''' <summary>
        ''' SQL を実行する(Update,Insert,Delete用)
        ''' </summary>
        ''' <param name="SQL">実行するSQL文</param>
        ''' <returns>実行により作用を受けたレコード数</returns>
        ''' <remarks>
        ''' ・Connectionがnull or Closeならオープン
        ''' ・Commandオブジェクトの生成
        ''' ・SQL文の実行
        ''' </remarks>
        Public Function ExecuteNonQuery(ByVal SQL As String) As Integer
            ' Conn must have been set by CnOpen. If it is Nothing, the State call fails and
            ' surfaces as DbException DB-0001, the same as any provider error.
            Dim CmdOb As ST2Command
            Dim i As Integer = -1

            Try
                'DBオープン
                If Conn.State() = ConnectionState.Open Then
                    'Openされている場合は処理なし
                Else
                    'Openされていない場合はオープン
                    Conn.Open()
                End If

                ' The command is built after the open check and picks up the current Trans, so a
                ' statement here joins a transaction begun by BeginTrans.
                CmdOb = Me.CreateCommand(SQL)
                ' The initial -1 is never returned for a failure, because failures are rethrown; a
                ' -1 can still come from the provider itself.
                i = CmdOb.ExecuteNonQuery()
            Catch ex As System.Exception
                Throw New DORTAZO.Exception.DbException("DB-0001", ex.Message)
            End Try

            Return i

        End Function

        ''' <summary>
        ''' SQL を実行する(Update,Insert,Delete用)
        ''' </summary>
        ''' <param name="cmd">実行するSQL文を保持したCommandオブジェクト</param>
        ''' <returns>実行により作用を受けたレコード数</returns>
        ''' <remarks>
        ''' ・Connectionがnull or Closeならオープン
        ''' ・SQL文の実行
        ''' </remarks>
        Public Function ExecuteNonQuery(ByVal cmd As ST2Command) As Integer
            ' Unlike the string overload, this runs under the connection and transaction the
            ' command already carries, and only Me.Conn is opened. The open step therefore helps
            ' only when cmd was made by CreateCommand on this instance.
            Dim i As Integer = -1

            Try
                'ステートの取得(param)はOracleClientでは使えない
                If Conn.State() = ConnectionState.Open Then
                    'Openされている場合は処理なし
                Else
                    'Openされていない場合はオープン
                    Conn.Open()
                End If

                i = cmd.ExecuteNonQuery()
            Catch ex As System.Exception
                Throw New DORTAZO.Exception.DbException("DB-0001", ex.Message)
            End Try

            Return i

        End Function

        ''' <summary>
        ''' 指定されたCommandウオブジェクトを実行する(Selectのみ)
        ''' </summary>
        ''' <param name="cmd">実行するSQL文を保持したCmmandオブジェクト</param>
        ''' <returns>実行後第１行めの第１カラムの値と判断されるデータ</returns>
        ''' <remarks>
        ''' ・Connectionがnull or Closeならオープン
        ''' ・結果セットの生成
        ''' </remarks>
        Public Function ExecuteScalar(ByVal cmd As ST2Command) As Object
            ' The value is returned unconverted and the caller casts it, as UnlockDB does with
            ' CInt on a Count(*) result.
            Dim result As Object = Nothing

            Try
                'ステートの取得(param)はOracleClientでは使えない
                If Conn.State() = ConnectionState.Open Then
                    'Openされている場合は処理なし
                Else
                    'Openされていない場合はオープン
                    Conn.Open()
                End If
                result = cmd.ExecuteScalar
            Catch ex As System.Exception
                Throw New DORTAZO.Exception.DbException("DB-0001", ex.Message)
            End Try

            Return result

        End Function

        ''' <summary>
        ''' 指定されたCommandウオブジェクトを実行する(Selectのみ)
        ''' </summary>
        ''' <param name="cmd">実行するSQL文を保持したCmmandオブジェクト</param>
        ''' <param name="cmdbhv">実行結果のオプション指定</param>
        ''' <returns>結果セット</returns>
        ''' <remarks>
        ''' ・Connectionがnull or Closeならオープン
        ''' ・結果セットの生成
        ''' </remarks>
        Public Function ExecuteReader(ByVal cmd As ST2Command, Optional ByVal cmdbhv As Data.CommandBehavior = CommandBehavior.Default) As IDataReader
            Dim r As IDataReader = Nothing

            Try
                'ステートの取得(param)はOracleClientでは使えない
                If Conn.State() = ConnectionState.Open Then
                    'Openされている場合は処理なし
                Else
                    'Openされていない場合はオープン
                    Conn.Open()
                End If

                ' The reader is returned open and the caller must close it. With
                ' CommandBehavior.CloseConnection, closing the reader also closes Conn.
                r = cmd.ExecuteReader(cmdbhv)
            Catch ex As System.Exception
                Throw New DORTAZO.Exception.DbException("DB-0001", ex.Message)
            End Try

            Return r

        End Function


#End Region

#Region "更新処理"

        ''' <summary>
        ''' 指定されたDataAdapterからCommandBuilderオブジェクトインスタンスを生成する
        ''' </summary>
        ''' <param name="da">CommandBuilderオブジェクトで構築するDataAdapterオブジェクト</param>
        ''' <returns>CommandBuilderオブジェクト</returns>
        ''' <remarks>
        ''' ・Transaction処理中の場合はCommandBuilderにTransactionオブジェクトを引き継ぐ
        ''' </remarks>
        Public Function InitCommandBuilder(ByVal da As ST2DataAdapter) As ST2CommandBuilder

            ' GetUpdateCommand is called once here for its effect on the builder, and its return
            ' value is discarded. No transaction is attached at this point; that happens in
            ' SetTransCommandBuilder during each update.
            Dim cdbCmdBuilder As New ST2CommandBuilder(da)

            'CommandBuilderオブジェクトの構築
            cdbCmdBuilder.GetUpdateCommand()

            Return cdbCmdBuilder

        End Function

        ''' <summary>
        ''' Transaction処理中の場合にST2CommandBuilderオブジェクトをTransactionに設定する
        ''' </summary>
        ''' <param name="cdbCommandBuilder">設定するST2CommandBuilderオブジェクト</param>
        ''' <remarks></remarks>
        Public Sub SetTransCommandBuilder(ByVal cdbCommandBuilder As ST2CommandBuilder)
            ' Outside a transaction the builder is left as it is, so a transaction set on it by an
            ' earlier update is not cleared.
            If Me.Trans Is Nothing Then
            Else
                cdbCommandBuilder.SetTrans(Me.Trans)
            End If
        End Sub

        ''' <summary>
        ''' DBへの更新処理
        ''' </summary>
        ''' <param name="dsDataSet">更新対象のDataSetオブジェクト</param>
        ''' <param name="cdbCommandBuilder">更新対象と同じテーブルを対象としたCommandBuilderオブジェクト</param>
        ''' <returns>更新処理結果(影響を受けた行数)</returns>
        ''' <remarks>
        Public Function UpdateByCommandBuilder(ByVal dsDataSet As DataSet, ByVal cdbCommandBuilder As ST2CommandBuilder) As Integer

            '引数で渡されたDataAdapterが存在する場合はトランザクション用のTransactionオブジェクトを設定する
            SetTransCommandBuilder(cdbCommandBuilder)


            '楽観排他制御用

            SetRowUpdatingEvent(cdbCommandBuilder.DataAdapter)
            ' Handlers are attached on each call and removed in the Finally, so repeated updates
            ' through the same adapter never leave two subscriptions that would run the row check
            ' twice for each row.
            SetRowUpdatedEvent(cdbCommandBuilder.DataAdapter)

            '戻り値の定義
            Dim reValue As Integer
            Try
                'DataAdapterのUpdate処理実行
                reValue = cdbCommandBuilder.DataAdapter.Update(dsDataSet)
                ' A Return inside Try still runs the Finally, so the handlers are removed before
                ' the caller receives the affected-row count.
                Return reValue
            Catch ex As DORTAZO.Exception.DbUpdateException
                '重複している場合
                Throw ex
            Catch ex As System.Exception
                Throw ex
            Finally
                '更新後処理 必ず実行
                KillRowUpdatingEvent(cdbCommandBuilder.DataAdapter)
                KillRowUpdatedEvent(cdbCommandBuilder.DataAdapter)

            End Try

        End Function

        ''' <summary>
        ''' DBへの更新処理
        ''' </summary>
        ''' <param name="dsDataSet">更新対象のDataSetオブジェクト</param>
        ''' <param name="strTableName">更新対象のテーブル名</param>
        ''' <param name="cdbCommandBuilder">更新対象と同じテーブルを対象としたCommandBuilderオブジェクト</param>
        ''' <returns>更新処理結果(影響を受けた行数)</returns>
        ''' <remarks>
        Public Function UpdateByCommandBuilder(ByVal dsDataSet As DataSet, ByVal strTableName As String, ByVal cdbCommandBuilder As ST2CommandBuilder) As Integer

            ' Same sequence as the DataSet overload, except that strTableName is passed to the
            ' adapter's Update together with the DataSet.
            SetTransCommandBuilder(cdbCommandBuilder)

            '楽観排他制御用

            SetRowUpdatingEvent(cdbCommandBuilder.DataAdapter)
            SetRowUpdatedEvent(cdbCommandBuilder.DataAdapter)

            '戻り値の定義
            Dim reValue As Integer
            Try
                'DataAdapterのUpdate処理実行
                reValue = cdbCommandBuilder.DataAdapter.Update(dsDataSet, strTableName)
                Return reValue
            Catch ex As DORTAZO.Exception.DbUpdateException
                '重複している場合
                Throw ex
            Catch ex As System.Exception
                Throw ex
            Finally
                '更新後処理
                KillRowUpdatingEvent(cdbCommandBuilder.DataAdapter)
                KillRowUpdatedEvent(cdbCommandBuilder.DataAdapter)
            End Try

        End Function

        ''' <summary>
        ''' DBへの更新処理
        ''' </summary>
        ''' <param name="tblDataSet">更新対象のDataSetオブジェクト</param>
        ''' <param name="cdbCommandBuilder">更新対象と同じテーブルを対象としたCommandBuilderオブジェクト</param>
        ''' <returns>更新処理結果(影響を受けた行数)</returns>
        ''' <remarks>
        Public Function UpdateByCommandBuilder(ByVal tblDataSet As DataTable, ByVal cdbCommandBuilder As ST2CommandBuilder) As Integer

            ' Same sequence for a single DataTable. SetTransCommandBuilder runs first so the
            ' builder's commands carry Trans before any row is sent.
            SetTransCommandBuilder(cdbCommandBuilder)

            '楽観排他制御用

            SetRowUpdatingEvent(cdbCommandBuilder.DataAdapter)
            SetRowUpdatedEvent(cdbCommandBuilder.DataAdapter)

            Dim reValue As Integer
            Try
                'DataAdapterのUpdate処理実行
                reValue = cdbCommandBuilder.DataAdapter.Update(tblDataSet)
                Return reValue
            Catch ex As DORTAZO.Exception.DbUpdateException
                '重複している場合
                Throw ex
            Catch ex As System.Exception
                Throw ex
            Finally
                '更新後処理
                KillRowUpdatingEvent(cdbCommandBuilder.DataAdapter)
                KillRowUpdatedEvent(cdbCommandBuilder.DataAdapter)
            End Try

        End Function

        ''' <summary>
        ''' DBへの更新処理
        ''' </summary>
        ''' <param name="dwDataRows">更新対象の行オブジェクト配列</param>
        ''' <param name="cdbCommandBuilder">更新対象と同じテーブルを対象としたCommandBuilderオブジェクト</param>
        ''' <returns>更新処理結果(影響を受けた行数)</returns>
        ''' <remarks>
        Public Function UpdateByCommandBuilder(ByVal dwDataRows() As DataRow, ByVal cdbCommandBuilder As ST2CommandBuilder) As Integer

            ' Same sequence for an explicit row array; each row must belong to a table, because
            ' the row check reads drRow.Table.
            SetTransCommandBuilder(cdbCommandBuilder)

            '楽観排他制御用

            SetRowUpdatingEvent(cdbCommandBuilder.DataAdapter)
            SetRowUpdatedEvent(cdbCommandBuilder.DataAdapter)

            Dim reValue As Integer
            Try
                'DataAdapterのUpdate処理実行
                reValue = cdbCommandBuilder.DataAdapter.Update(dwDataRows)
                Return reValue
            Catch ex As DORTAZO.Exception.DbUpdateException
                '重複している場合
                Throw ex
            Catch ex As System.Exception
                Throw ex
            Finally
                '更新後処理
                KillRowUpdatingEvent(cdbCommandBuilder.DataAdapter)
                KillRowUpdatedEvent(cdbCommandBuilder.DataAdapter)
            End Try

        End Function

        ''' <summary>
        ''' 指定されたDataAdapterオブジェクトを使用しDataSetに表への挿入を行う
        ''' </summary>
        ''' <param name="dsDataSet">Fill処理により挿入されるDataSetオブジェクト</param>
        ''' <param name="strTableName">Fill処理により挿入されるDataTableの名前</param>
        ''' <param name="da">Fill処理を実行するDataAdapterオブジェクト</param>
        ''' <param name="iStart">FillするDataTableの開始レコード位置</param>
        ''' <param name="iMax">Fillするレコード数</param>
        ''' <returns>指定されたDataAdapterオブジェクトでfillできたレコードの数</returns>
        ''' <remarks>
        ''' ・Connectionオブジェクトがない場合はオープン
        ''' ・Fill処理の実行
        ''' </remarks>
        Public Function Fill(ByVal dsDataSet As DataSet, ByVal strTableName As String, ByVal da As ST2DataAdapter, Optional ByVal iStart As Integer = -1, _
            Optional ByVal iMax As Integer = -1) As Integer
            Dim i As Integer = -1

            Try
                'ステートの取得(param)はOracleClientでは使えない
                If Conn.State() = ConnectionState.Open Then
                    'Openされている場合は処理なし
                Else
                    'Openされていない場合はオープン
                    Conn.Open()
                End If

                ' Paging needs both arguments to differ from -1. For example, iStart 20 with iMax
                ' 10 passes both to the adapter, while iStart 20 with iMax -1 falls to the
                ' whole-result fill and iStart is ignored.
                If (iStart <> -1) And (iMax <> -1) Then
                    i = da.Fill(dsDataSet, iStart, iMax, strTableName)
                Else
                    i = da.Fill(dsDataSet, strTableName)
                End If
            Catch ex As System.Exception
                ' Unlike the Execute methods, which carry DB-0001 and the provider message, a
                ' failure here becomes a DbException built with no arguments.
                Throw New DORTAZO.Exception.DbException()
            End Try

            Return i

        End Function

        ''' <summary>
        ''' 指定されたDataAdapterオブジェクトを使用しDataTableに表への挿入を行う
        ''' </summary>
        ''' <param name="tblDataTable">Fill処理により挿入されるDataTableオブジェクト</param>
        ''' <param name="da">Fill処理を実行するDataAdapterオブジェクト</param>
        ''' <returns>指定されたDataAdapterオブジェクトでfillできたレコードの数</returns>
        ''' <remarks>
        ''' ・Connectionオブジェクトがない場合はオープン
        ''' ・Fill処理の実行
        ''' </remarks>
        Public Function Fill(ByVal tblDataTable As DataTable, ByVal da As ST2DataAdapter) As Integer
            ' Same open-then-fill pattern into one DataTable; the count is whatever the adapter's
            ' Fill reports.
            Dim i As Integer = -1

            Try
                'ステートの取得(param)はOracleClientでは使えない
                If Conn.State() = ConnectionState.Open Then
                    'Openされている場合は処理なし
                Else
                    'Openされていない場合はオープン
                    Conn.Open()
                End If

                i = da.Fill(tblDataTable)
            Catch ex As System.Exception
                Throw New DORTAZO.Exception.DbException()
            End Try

            Return i

        End Function

        ''' <summary>
        ''' 指定されたDataAdapterオブジェクトを使用しDataSetに表への挿入を行う
        ''' </summary>
        ''' <param name="dsDataSet">Fill処理により挿入されるDataSetオブジェクト</param>
        ''' <param name="da">Fill処理を実行するDataAdapterオブジェクト</param>
        ''' <returns>指定されたDataAdapterオブジェクトでfillできたレコードの数</returns>
        ''' <remarks>
        ''' ・Connectionオブジェクトがない場合はオープン
        ''' ・Fill処理の実行
        ''' </remarks>
        Public Function Fill(ByVal dsDataSet As DataSet, ByVal da As ST2DataAdapter) As Integer
            ' Fills the DataSet without a table name, leaving table naming to the adapter.
            Dim i As Integer = -1

            Try
                'ステートの取得(param)はOracleClientでは使えない
                If Conn.State() = ConnectionState.Open Then
                    'Openされている場合は処理なし
                Else
                    'Openされていない場合はオープン
                    Conn.Open()
                End If

                i = da.Fill(dsDataSet)
            Catch ex As System.Exception
                Throw New DORTAZO.Exception.DbException()
            End Try

            Return i

        End Function
#End Region

        ''' <summary>
        ''' 共通RowUpdatingイベントハンドラメソッド
        ''' </summary>
        ''' <param name="strSelectString">楽観排他制御用更新時に実行したいSELECT文の文字列(更新を行うDataAdapterから渡される)</param>
        ''' <param name="drRow">楽観排他制御用実行時行</param>
        ''' <remarks>
        '''処理概要
        '''![RowStateがAdded,Modifiedの時]
        '''・対象行のPrimaryKeyを持つレコードが存在しない場合...TRUE
        '''・対象行のPrimaryKeyを持つレコードが存在する場合...FALSE {Exception:"既に存在していました"}
        '''![RowStateがModifiedの時]
        '''・PrimaryKey＋更新日時が一致する場合...TRUE
        '''・PrimaryKey＋更新日時が一致しない場合...FALSE {Exception:"他のユーザーが既に変更しています}
        ''' </remarks>
        Public Sub OnRowUpdating_Common(ByVal strSelectString As String, ByVal drRow As DataRow)

            ' Only Added and Modified rows are checked; Deleted and unchanged rows pass through
            ' with no query.
            Debug.WriteLine("OnRowUpdating")
            'ModifiedもしくはAddedの行である？
            If (drRow.RowState = DataRowState.Added) Or (drRow.RowState = DataRowState.Modified) Then

                'TableのあるRowである？
                If IsNothing(drRow.Table) Then
                    ' A row with no table has no PrimaryKey to read, so it is rejected before any
                    ' SQL is built.
                    Throw New DORTAZO.Exception.DbException("DB-0001", "Update対象の行はDataTableに所属していません。")
                End If

                '該当PrimaryKeyと更新日時が一致するレコードの件数を受け取る
                '件数が1以上だった場合、一致するレコードが存在する
                '件数が0だった場合、一致するレコードが存在しない
                Dim iRecCnt As Integer

                'SELECT文の文字列
                Dim strBufSelectString As System.Text.StringBuilder = New System.Text.StringBuilder(strSelectString)

                'PrimaryKeyValueString
                Dim strPrimaryKeyString As String = ""

                'RowのPrimaryKey名取得
                'PrimaryKeyつくる
                'PrimaryKeyValueListをつくる    カラム名=値のリスト　全部ANDで
                'KeyNameListをつくる
                Dim colData As DataColumn
                ' Key values are read from the Current version with single quotes doubled, and
                ' every value is compared as a quoted literal. For keys CD holding A'1 and NO
                ' holding 5, the result is CD = 'A''1' AND NO = '5'.
                For Each colData In drRow.Table.PrimaryKey
                    Debug.WriteLine("PrimaryKey:[" & colData.ColumnName & "]")

                    '文字列生成
                    If strPrimaryKeyString.Length > 0 Then
                        '2個目以降
                        strPrimaryKeyString &= " AND "
                    End If
                    strPrimaryKeyString &= colData.ColumnName & " = '" & Replace(CStr(drRow.Item(colData.ColumnName, DataRowVersion.Current) & ""), "'", "''") & "'"
                Next

                'SELECT文を完成させる
                '楽観排他制御用検索SQL文ができあがる
                If drRow.RowState = DataRowState.Modified Then
                    ' Modified rows also match on the Original update stamp, so a row changed
                    ' elsewhere since it was read finds no match. The table must have REC_UPD_YMD
                    ' and REC_UPD_HMS columns, or the Item lookup throws; with no primary key, the
                    ' clause starts with REC_UPD_YMD.
                    If strPrimaryKeyString.Length > 0 Then
                        strPrimaryKeyString &= " AND "
                    End If
                    strPrimaryKeyString &= "REC_UPD_YMD = '" & Replace(CStr(drRow.Item("REC_UPD_YMD", DataRowVersion.Original) & ""), "'", "''") & "'"

                    '文字列生成

                    strPrimaryKeyString &= " AND "
                    strPrimaryKeyString &= "REC_UPD_HMS = '" & Replace(CStr(drRow.Item("REC_UPD_HMS", DataRowVersion.Original) & ""), "'", "''") & "'"

                End If

                'WHERE条件があれば　キーワードWHEREつけてくっつける
                If strPrimaryKeyString.Length > 0 Then
                    'なんかある
                    strBufSelectString.Append(" WHERE ")
                    ' The WHERE is appended straight onto the adapter's select text, so that text
                    ' must be a plain SELECT able to take one. With no key and an Added row,
                    ' nothing is appended and every row the select returns counts.
                    strBufSelectString.Append(strPrimaryKeyString)
                End If


                '検索実行
                Debug.WriteLine(strBufSelectString.ToString)

                ' Going through Me.Fill and CreateDataAdapter, the query uses Conn and Trans and
                ' so sees rows written earlier in the same transaction. The DataSet and its table
                ' name are discarded, and only the row count is kept.
                iRecCnt = Me.Fill(New DataSet, "test", Me.CreateDataAdapter(strBufSelectString.ToString), -1, -1)

                ' For a Modified row, a count of 0 means key plus stamp no longer match. For an
                ' Added row, a count of 1 or more means the key already exists. Both cases raise
                ' DbUpdateException with code DB-0001.
                If (drRow.RowState = DataRowState.Modified) And (iRecCnt <= 0) Then
                    'Modifiedで
                    '該当するキーなし
                    Throw New DORTAZO.Exception.DbUpdateException("DB-0001", "指定の行は既に変更されています。")

                ElseIf (drRow.RowState = DataRowState.Added) And (iRecCnt > 0) Then
                    'Addedで
                    '該当するキーあり
                    Throw New DORTAZO.Exception.DbUpdateException("DB-0001", "指定の行は既に存在しています。")

                End If
            End If

        End Sub

        ''' <summary>
        ''' OLEDB用RowUpdatingイベントハンドラメソッド
        ''' </summary>
        ''' <param name="sender">イベントを発生させたオブジェクトへの参照</param>
        ''' <param name="e">イベントにより渡されたOleDbRowUpdatingEventArgsオブジェクト</param>
        ''' <remarks>
        '''処理概要
        ''' ・更新を行っているDataAdapterからSELECT文を取り出す
        ''' </remarks>
        Private Sub OnRowUpdating_OLEDB(ByVal sender As Object, ByVal e As System.Data.OleDb.OleDbRowUpdatingEventArgs)
            ' The provider wrappers differ only in the adapter and event-argument types. Each
            ' passes the adapter's SelectCommand text, so that command must be set on the adapter
            ' being updated.
            OnRowUpdating_Common(DirectCast(sender, OleDb.OleDbDataAdapter).SelectCommand.CommandText, e.Row)
        End Sub

        Private Sub OnRowUpdating_ORACLE(ByVal sender As Object, ByVal e As System.Data.OracleClient.OracleRowUpdatingEventArgs)
            OnRowUpdating_Common(DirectCast(sender, OracleClient.OracleDataAdapter).SelectCommand.CommandText, e.Row)
        End Sub

        Private Sub OnRowUpdating_SQLSERVER(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlRowUpdatingEventArgs)
            OnRowUpdating_Common(DirectCast(sender, SqlClient.SqlDataAdapter).SelectCommand.CommandText, e.Row)
        End Sub

        Private Sub OnRowUpdating_ODBC(ByVal sender As Object, ByVal e As System.Data.Odbc.OdbcRowUpdatingEventArgs)
            OnRowUpdating_Common(DirectCast(sender, Odbc.OdbcDataAdapter).SelectCommand.CommandText, e.Row)
        End Sub


        ''' <summary>
        ''' DataAdapterにRowUpdatingイベント発生時のメソッドを設定する(TypeName判断)
        ''' </summary>
        ''' <param name="da">編集対象のDataAdapter</param>
        ''' <remarks>
        ''' DataAdapterのイベント追加(TypeNameによって判断)
        ''' </remarks>
        Public Sub SetRowUpdatingEvent(ByVal da As ST2DataAdapter)

            ' The provider is chosen by the runtime class name of the wrapped adapter. Any other
            ' class gets no handler, so its rows skip the key and stamp check.
            Dim strTypeName As String = TypeName(da.GetObject())

            If strTypeName = "OleDbDataAdapter" Then
                AddHandler DirectCast(da.GetObject(), OleDb.OleDbDataAdapter).RowUpdating, AddressOf OnRowUpdating_OLEDB
            Else
                If strTypeName = "OracleDataAdapter" Then
                    AddHandler DirectCast(da.GetObject(), OracleClient.OracleDataAdapter).RowUpdating, AddressOf OnRowUpdating_ORACLE
                Else
                    If strTypeName = "SqlDataAdapter" Then
                        AddHandler DirectCast(da.GetObject(), SqlClient.SqlDataAdapter).RowUpdating, AddressOf OnRowUpdating_SQLSERVER
                    Else
                        If strTypeName = "OdbcDataAdapter" Then
                            AddHandler DirectCast(da.GetObject(), Odbc.OdbcDataAdapter).RowUpdating, AddressOf OnRowUpdating_ODBC
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' DataAdapterのRowUpdatingイベントを解除する(TypeName判断)
        ''' </summary>
        ''' <param name="da">編集対象のDataAdapter</param>
        ''' <remarks>
        ''' </remarks>
        Public Sub KillRowUpdatingEvent(ByVal da As ST2DataAdapter)

            ' Uses the same name strings and methods as SetRowUpdatingEvent, because RemoveHandler
            ' detaches only a delegate for the same method on this same instance.
            Dim strTypeName As String = TypeName(da.GetObject())

            If strTypeName = "OleDbDataAdapter" Then
                RemoveHandler DirectCast(da.GetObject(), OleDb.OleDbDataAdapter).RowUpdating, AddressOf OnRowUpdating_OLEDB
            Else
                If strTypeName = "OracleDataAdapter" Then
                    RemoveHandler DirectCast(da.GetObject(), OracleClient.OracleDataAdapter).RowUpdating, AddressOf OnRowUpdating_ORACLE
                Else
                    If strTypeName = "SqlDataAdapter" Then
                        RemoveHandler DirectCast(da.GetObject(), SqlClient.SqlDataAdapter).RowUpdating, AddressOf OnRowUpdating_SQLSERVER
                    Else
                        If strTypeName = "OdbcDataAdapter" Then
                            RemoveHandler DirectCast(da.GetObject(), Odbc.OdbcDataAdapter).RowUpdating, AddressOf OnRowUpdating_ODBC
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Row更新後イベント実行メソッド(TypeName判断)(仮)
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks>後処理実行メソッド</remarks>
        Public Sub OnRowUpdated_OLEDB(ByVal sender As Object, ByVal e As System.Data.OleDb.OleDbRowUpdatedEventArgs)

        End Sub

        Public Sub OnRowUpdated_ORACLE(ByVal sender As Object, ByVal e As System.Data.OracleClient.OracleRowUpdatedEventArgs)

        End Sub

        Public Sub OnRowUpdated_SQLSERVER(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlRowUpdatedEventArgs)

        End Sub

        Public Sub OnRowUpdated_ODBC(ByVal sender As Object, ByVal e As System.Data.Odbc.OdbcRowUpdatedEventArgs)

        End Sub

        ''' <summary>
        ''' DataAdapterにRowUpdatedイベント発生時のメソッドを設定する
        ''' </summary>
        ''' <param name="da">編集対象のDataAdapter</param>
        ''' <remarks>
        ''' </remarks>
        Public Sub SetRowUpdatedEvent(ByVal da As ST2DataAdapter)

            ' Checks the wrapped adapter's class name against each string below and attaches this
            ' instance's RowUpdated handler for the first that matches; no match attaches nothing.
            Dim strTypeName As String = TypeName(da.GetObject())

            If strTypeName = "OleDbDataAdapter" Then
                AddHandler DirectCast(da.GetObject(), OleDb.OleDbDataAdapter).RowUpdated, AddressOf OnRowUpdated_OLEDB
            Else
                If strTypeName = "OracleDataAdapter" Then
                    AddHandler DirectCast(da.GetObject(), OracleClient.OracleDataAdapter).RowUpdated, AddressOf OnRowUpdated_ORACLE
                Else
                    If strTypeName = "SqlServerDataAdapter" Then
                        AddHandler DirectCast(da.GetObject(), SqlClient.SqlDataAdapter).RowUpdated, AddressOf OnRowUpdated_SQLSERVER
                    Else
                        If strTypeName = "OdbcDataAdapter" Then
                            AddHandler DirectCast(da.GetObject(), Odbc.OdbcDataAdapter).RowUpdated, AddressOf OnRowUpdated_ODBC
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' DataAdapterのRowUpdatedイベントを解除する
        ''' </summary>
        ''' <param name="da">編集対象のDataAdapter</param>
        ''' <remarks>
        ''' </remarks>
        Public Sub KillRowUpdatedEvent(ByVal da As ST2DataAdapter)

            ' Uses the same name strings as SetRowUpdatedEvent, so each attach made there has a
            ' matching detach here.
            Dim strTypeName As String = TypeName(da.GetObject())

            If strTypeName = "OleDbDataAdapter" Then
                RemoveHandler DirectCast(da.GetObject(), OleDb.OleDbDataAdapter).RowUpdated, AddressOf OnRowUpdated_OLEDB
            Else
                If strTypeName = "OracleDataAdapter" Then
                    RemoveHandler DirectCast(da.GetObject(), OracleClient.OracleDataAdapter).RowUpdated, AddressOf OnRowUpdated_ORACLE
                Else
                    If strTypeName = "SqlServerDataAdapter" Then
                        RemoveHandler DirectCast(da.GetObject(), SqlClient.SqlDataAdapter).RowUpdated, AddressOf OnRowUpdated_SQLSERVER
                    Else
                        If strTypeName = "OdbcDataAdapter" Then
                            RemoveHandler DirectCast(da.GetObject(), Odbc.OdbcDataAdapter).RowUpdated, AddressOf OnRowUpdated_ODBC
                        End If
                    End If
                End If
            End If
        End Sub

#Region "排他制御処理"

        ''' <summary>
        ''' 自PGMがDB更新中であることを他のPGMに示す
        ''' </summary>
        ''' <remarks></remarks>
        Private Function LockDB() As Boolean
            'システム情報クラスの準備...DBがLockされているかどうかを調べる

            '改定メモ　同時アクセス制御に通じる
            'DB更新開始時にSLCKテーブルにレコードを追加する
            'テーブルの項目は
            'LCK_ID_CD	    VARCHAR(1)	1ロック型
            'LCK_CRE_USR	VARCHAR(8)	作成者　ＩＤ
            'LCK_CRE_YMD	VARCHAR(8)	作成日付
            'LCK_CRE_HMS	VARCHAR(6)	作成時刻


            'コネクションの準備...ロック専用なので
            DBForLock = New ST2DBAccess

            'コマンドオブジェクトの準備...インサート用SQLを実行するため
            Dim CommandOb As ST2Command

            '戻り値　必ずを設定しないとね
            Dim bRtnFlag As Boolean = False

            'try-catch...DBアクセスエラーは稀にあるので
            Try
                'コネクション張る...接続のため
                DBForLock.CnOpen()

                'システム日付時刻取得処理呼び出し...作成日時はシステム情報クラスが持つ
                Dim strNowYMD As String
                Dim strNowHMS As String

                ' DBForLock is rebuilt on each call with its own connection and no transaction, so
                ' the SLCK insert is committed by itself and stays visible to others while the
                ' main transaction is still open. The date and time read here are the only handle
                ' UnlockDB has for finding the row again.
                strNowYMD = ST2App.GetSystemInfo().GetNowDate()
                strNowHMS = ST2App.GetSystemInfo().GetNowTime()

                'SQL文の作成...仕方ないので直で書きます
                Dim bufString As System.Text.StringBuilder
                ' The row holds lock type '1', the login id with quotes doubled, and the date and
                ' time just read.
                bufString = New System.Text.StringBuilder
                bufString.Append("Insert Into SLCK ")
                bufString.Append(" (LCK_ID_CD, LCK_CRE_USR, LCK_CRE_YMD, LCK_CRE_HMS) ")
                bufString.Append(" VALUES (")

                bufString.Append("'1',")
                bufString.Append("'" & Replace(ST2App.GetSystemInfo().GetLoginId(), "'", "''") & "',")
                bufString.Append("'" & strNowYMD & "',")
                bufString.Append("'" & strNowHMS & "'")
                bufString.Append(" )")

                'コマンドオブジェクトの生成...SQL文をコマンドに渡す
                CommandOb = DBForLock.CreateCommand(bufString.ToString())

                'DB実行用デバッグ
                Debug.WriteLine(bufString.ToString)

                ' ExecuteNonQuery wraps any provider error as DbException, and the Catch below
                ' turns that, or a failed open, into DbLockException, so callers see one lock
                ' message for every failure.
                DBForLock.ExecuteNonQuery(CommandOb)

                ' The stamp is stored on DBForLock, not on this instance, because UnlockDB reads
                ' it from there; it is set only after the insert succeeds.
                DBForLock.strLCK_CRE_YMD = strNowYMD
                DBForLock.strLCK_CRE_HMS = strNowHMS

                bRtnFlag = True

            Catch ex As System.Exception
                '事前準備
                DBForLock.strLCK_CRE_YMD = ""
                DBForLock.strLCK_CRE_HMS = ""


                'エラー例外
                'DB更新中です
                Throw New DORTAZO.Exception.DbLockException("DB-0001", "現在、DB更新が行われています。しばらくしてから処理を行ってください。")
            Finally
                'コネクション切る...DBはコネクション数少ないので死なないうちに
                DBForLock.CnClose()
            End Try

            ' Only True can be returned, because every failure throws; BeginTrans does not read
            ' the value.
            Return bRtnFlag

        End Function

        ''' <summary>
        ''' 自PGMがDB更新中であることを他のPGMに示したMarkを開放する
        ''' </summary>
        ''' <remarks></remarks>
        Private Function UnlockDB() As Boolean
            'コマンドオブジェクトの準備...検索用とロック解除用SQL実行するため
            Dim CmdObGet As ST2Command
            Dim CmdObDel As ST2Command

            '戻り値
            Dim bRtnFlag As Boolean = False

            ' Exceptions inside the Try are caught and leave the result False. This includes the
            ' NullReferenceException raised when no BeginTrans has created DBForLock yet, so a
            ' commit or rollback is never interrupted by that case.
            Dim bufString As System.Text.StringBuilder
            'try-catch...日付取得、コネクション開放必須
            Try

                'コネクション張る...キーの検索のため
                DBForLock.CnOpen()

                'SQL文の作成...仕方ないので直で書きます
                bufString = New System.Text.StringBuilder
                ' Counts rows matching lock type '1', this login and the stamp saved by LockDB, so
                ' only the row inserted for this instance's latest BeginTrans is targeted.
                bufString.Append(" Select ")
                bufString.Append("    Count(*) ")
                bufString.Append(" FROM ")
                bufString.Append("    SLCK ")
                bufString.Append(" WHERE ")
                bufString.Append("    LCK_ID_CD = '1'")
                bufString.Append(" AND LCK_CRE_USR = '" & Replace(ST2App.GetSystemInfo().GetLoginId(), "'", "''") & "'")
                bufString.Append(" AND LCK_CRE_YMD = '" & DBForLock.strLCK_CRE_YMD & "'")
                bufString.Append(" AND LCK_CRE_HMS = '" & DBForLock.strLCK_CRE_HMS & "'")

                'デバッグ用SQL出力
                Debug.WriteLine(bufString.ToString)

                'コマンドオブジェクトの生成...SQL文をコマンドに渡す
                CmdObGet = DBForLock.CreateCommand(bufString.ToString)

                'SQL実行
                Dim iCount As Integer
                ' Count(*) always returns one value, so CInt receives a number even when nothing
                ' matches.
                iCount = CInt(DBForLock.ExecuteScalar(CmdObGet))

                ' A second call for the same stamp finds 0 and deletes nothing, as after
                ' CommitTrans(True) followed by CommitTrans().
                If iCount >= 1 Then
                    bufString = New System.Text.StringBuilder
                    '削除開始
                    bufString.Append(" DELETE ")
                    ' The DELETE repeats the conditions of the count, so it removes exactly the
                    ' rows just counted.
                    bufString.Append("    SLCK ")
                    bufString.Append(" WHERE ")
                    bufString.Append("    LCK_ID_CD = '1'")
                    bufString.Append(" AND LCK_CRE_USR = '" & Replace(ST2App.GetSystemInfo().GetLoginId(), "'", "''") & "'")
                    bufString.Append(" AND LCK_CRE_YMD = '" & DBForLock.strLCK_CRE_YMD & "'")
                    bufString.Append(" AND LCK_CRE_HMS = '" & DBForLock.strLCK_CRE_HMS & "'")

                    'コマンドオブジェクトの生成...SQL文をコマンドに渡す
                    CmdObDel = DBForLock.CreateCommand(bufString.ToString)

                    'SQL文デバッグ出力
                    Debug.WriteLine(bufString.ToString)

                    'SQL実行
                    DBForLock.ExecuteNonQuery(CmdObDel)

                End If

                '最終的なエラー文判定
                bRtnFlag = True

            Catch ex As System.Exception
                'NOP
            Finally
                'コネクション切る...DBはコネクション数少ないので死なないうちに（BeginTrans 前は無い）
                If Not IsNothing(DBForLock) Then DBForLock.CnClose()

            End Try

            '終了処理
            Return bRtnFlag

        End Function

#End Region

    End Class

End Namespace
