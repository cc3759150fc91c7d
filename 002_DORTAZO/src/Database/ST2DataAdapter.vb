Option Explicit On 

Imports System.Data
Imports System.Data.OleDb
Imports System.Data.OracleClient
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Data.Common


Namespace Database
	''' <summary>
	''' Represents a set of data commands and a database connection that are used to fill the 
	''' DataSet and update the data source.
	''' </summary>
	''' <remarks>
	''' This class is a wrapper for the DbDataAdapters such as:
	''' OleDbDataAdapter(), OracleDataAdapter(), SqlDataAdapter(), OdbcDataAdapter().
	''' It uses delegation to call the specific DbDataAdapters method. 
	''' </remarks>
	Public Class ST2DataAdapter
		Inherits ST2DBObject

#Region " Constructors "

		''' <summary>
		''' Sets up the base OleDB, ODBC, SQLServer, or Oracle objects
		''' </summary>
        ''' <param name="type">What type of DBObject to build</param>
        ''' <param name="strSelectCommand">An OleDB SELECT statement or stored procedure to be used by the Select method to fill the DataSet.</param>
        ''' <param name="cnConnection">An ST2Connection to be used with the SelectCommand.</param>
        ''' <param name="trsTransaction">A ST2Transaction object to be used with the SelectCommand.</param>
		Public Sub New(ByVal type As DBType, ByVal strSelectCommand As String, _
						ByVal cnConnection As ST2Connection, ByVal trsTransaction As ST2Transaction)
			Select Case type
				Case DBType.OLEDB
					' The ST2Connection must wrap a connection of the matching provider, or this
					' cast throws InvalidCastException.
					Me.m_objDBObject = New OleDbDataAdapter(strSelectCommand, CType(cnConnection.GetObject, OleDbConnection))
                    ' Only the SelectCommand is enlisted here. Insert, update and delete commands
                    ' added later need SetTrans before they share this transaction.
                    If Not (trsTransaction Is Nothing) Then
                        CType(Me.m_objDBObject, OleDbDataAdapter).SelectCommand.Transaction = CType(trsTransaction.GetObject(), OleDb.OleDbTransaction)
                    End If
					Me.m_DbType = type
				Case DBType.ORACLE
					Me.m_objDBObject = New OracleDataAdapter(strSelectCommand, CType(cnConnection.GetObject, OracleConnection))
                    If Not (trsTransaction Is Nothing) Then
                        CType(Me.m_objDBObject, OracleDataAdapter).SelectCommand.Transaction = CType(trsTransaction.GetObject(), OracleClient.OracleTransaction)
                    End If
					Me.m_DbType = type
				Case DBType.SQLSERVER
					Me.m_objDBObject = New SqlDataAdapter(strSelectCommand, CType(cnConnection.GetObject, SqlConnection))
                    If Not (trsTransaction Is Nothing) Then
                        CType(Me.m_objDBObject, SqlDataAdapter).SelectCommand.Transaction = CType(trsTransaction.GetObject(), SqlClient.SqlTransaction)
                    End If
					Me.m_DbType = type
				Case DBType.ODBC
					Me.m_objDBObject = New OdbcDataAdapter(strSelectCommand, CType(cnConnection.GetObject, OdbcConnection))
                    If Not (trsTransaction Is Nothing) Then
                        CType(Me.m_objDBObject, OdbcDataAdapter).SelectCommand.Transaction = CType(trsTransaction.GetObject(), Odbc.OdbcTransaction)
                    End If
					Me.m_DbType = type
				' An unrecognised type leaves the adapter field empty. The getters then return
				' Nothing, setters do nothing, and Update and Fill return 0.
				Case Else

			End Select
		End Sub

		''' <summary>
		''' Sets up the base OleDB, ODBC, SQLServer, or Oracle objects
		''' </summary>
		''' <param name="type">What type of DBObject to build</param>
        ''' <param name="cnSelectCommand">An ST2Command to be used by the Select method to fill the DataSet.</param>
		Public Sub New(ByVal type As DBType, ByVal cnSelectCommand As ST2Command)
			Select Case type
				Case DBType.OLEDB
					' The ST2Command must wrap a command of the matching provider, or the cast
					' throws InvalidCastException. The adapter uses that command's connection and
					' transaction as they stand, so nothing is enlisted here.
					Me.m_objDBObject = New OleDbDataAdapter(CType(cnSelectCommand.GetObject, OleDbCommand))
					Me.m_DbType = type
				Case DBType.ORACLE
					Me.m_objDBObject = New OracleDataAdapter(CType(cnSelectCommand.GetObject, OracleCommand))
					Me.m_DbType = type
				Case DBType.SQLSERVER
					Me.m_objDBObject = New SqlDataAdapter(CType(cnSelectCommand.GetObject, SqlCommand))
					Me.m_DbType = type
				Case DBType.ODBC
					Me.m_objDBObject = New OdbcDataAdapter(CType(cnSelectCommand.GetObject, OdbcCommand))
					Me.m_DbType = type
				Case Else

			End Select
		End Sub

		''' <summary>
		''' Creates a new instance of the ST2DataAdapter class given an IDbDataAdapter.
		''' </summary>
		''' <param name="da">The DataAdapter being sent to be wrapped as ST2DataAdapter.</param>
		Public Sub New(ByVal da As IDataAdapter)
			' TypeName gives the runtime class name without its namespace, so only these four
			' exact classes are recognised. A subclass of any of them, or Nothing, falls to Case
			' Else and leaves the wrapper with no adapter and no DBType set.
			Select Case TypeName(da)
				Case "OleDbDataAdapter"
					' The caller's adapter is kept by reference. Changes made through this wrapper
					' act on the caller's instance, and Dispose disposes it.
					Me.m_objDBObject = da
					Me.m_DbType = DBType.OLEDB
				Case "OracleDataAdapter"
					Me.m_objDBObject = da
					Me.m_DbType = DBType.ORACLE
				Case "SqlDataAdapter"
					Me.m_objDBObject = da
					Me.m_DbType = DBType.SQLSERVER
				Case "OdbcDataAdapter"
					Me.m_objDBObject = da
					Me.m_DbType = DBType.ODBC
				Case Else

			End Select
		End Sub

#End Region

#Region " Delegated Propertys "

		''' <summary>
		''' Gets or sets an SQL statement or stored procedure used to select records in the data source.
		''' </summary>
		Public Property SelectCommand() As ST2Command
			Get
				Dim stStatement As ST2Command
				' With no wrapped adapter the getter returns Nothing, because stStatement is never
				' assigned.
				If IsNothing(Me.m_objDBObject) Then
				Else
					Select Case TypeName(Me.m_objDBObject)
						Case "OleDbDataAdapter"
							' The provider's command is wrapped as it stands. When the adapter has
							' no select command, Nothing is passed to ST2Command.
							stStatement = New ST2Command(CType(Me.m_objDBObject, OleDbDataAdapter).SelectCommand)
						Case "OracleDataAdapter"
							stStatement = New ST2Command(CType(Me.m_objDBObject, OracleDataAdapter).SelectCommand)
						Case "SqlDataAdapter"
							stStatement = New ST2Command(CType(Me.m_objDBObject, SqlDataAdapter).SelectCommand)
						Case "OdbcDataAdapter"
							stStatement = New ST2Command(CType(Me.m_objDBObject, OdbcDataAdapter).SelectCommand)
						Case Else

					End Select
				End If
				Return stStatement
			End Get
			Set(ByVal Value As ST2Command)
				' With no wrapped adapter the assignment is dropped without an error.
				If IsNothing(Me.m_objDBObject) Then
				Else
					Select Case TypeName(Me.m_objDBObject)
						Case "OleDbDataAdapter"
							' Value must not be Nothing, because GetObject is called on it before
							' the cast. Its command must belong to the adapter's provider, or the
							' cast throws InvalidCastException.
							CType(Me.m_objDBObject, OleDbDataAdapter).SelectCommand = CType(Value.GetObject(), OleDbCommand)
						Case "OracleDataAdapter"
							CType(Me.m_objDBObject, OracleDataAdapter).SelectCommand = CType(Value.GetObject(), OracleCommand)
						Case "SqlDataAdapter"
							CType(Me.m_objDBObject, SqlDataAdapter).SelectCommand = CType(Value.GetObject(), SqlCommand)
						Case "OdbcDataAdapter"
							CType(Me.m_objDBObject, OdbcDataAdapter).SelectCommand = CType(Value.GetObject(), OdbcCommand)
						Case Else

					End Select
				End If
			End Set
		End Property

		''' <summary>
		''' Gets or sets an SQL statement used to update records in the data source.
		''' </summary>
		Public Property UpdateCommand() As ST2Command
			Get
				Dim stStatement As ST2Command
				If IsNothing(Me.m_objDBObject) Then
				Else
					Select Case TypeName(Me.m_objDBObject)
						Case "OleDbDataAdapter"
							stStatement = New ST2Command(CType(Me.m_objDBObject, OleDbDataAdapter).UpdateCommand)
						Case "OracleDataAdapter"
							stStatement = New ST2Command(CType(Me.m_objDBObject, OracleDataAdapter).UpdateCommand)
						Case "SqlDataAdapter"
							stStatement = New ST2Command(CType(Me.m_objDBObject, SqlDataAdapter).UpdateCommand)
						Case "OdbcDataAdapter"
							stStatement = New ST2Command(CType(Me.m_objDBObject, OdbcDataAdapter).UpdateCommand)
						Case Else

					End Select
				End If
				Return stStatement
			End Get
			Set(ByVal Value As ST2Command)
				If IsNothing(Me.m_objDBObject) Then
				Else
					Select Case TypeName(Me.m_objDBObject)
						Case "OleDbDataAdapter"
							CType(Me.m_objDBObject, OleDbDataAdapter).UpdateCommand = CType(Value.GetObject(), OleDbCommand)
						Case "OracleDataAdapter"
							CType(Me.m_objDBObject, OracleDataAdapter).UpdateCommand = CType(Value.GetObject(), OracleCommand)
						Case "SqlDataAdapter"
							CType(Me.m_objDBObject, SqlDataAdapter).UpdateCommand = CType(Value.GetObject(), SqlCommand)
						Case "OdbcDataAdapter"
							CType(Me.m_objDBObject, OdbcDataAdapter).UpdateCommand = CType(Value.GetObject(), OdbcCommand)
						Case Else

					End Select
				End If
			End Set
		End Property

		''' <summary>
		''' Gets or sets an SQL statement used to insert new records into the data source.
		''' </summary>
		Public Property InsertCommand() As ST2Command
			Get
				Dim stStatement As ST2Command
				If IsNothing(Me.m_objDBObject) Then
				Else
					Select Case TypeName(Me.m_objDBObject)
						Case "OleDbDataAdapter"
							stStatement = New ST2Command(CType(Me.m_objDBObject, OleDbDataAdapter).InsertCommand)
						Case "OracleDataAdapter"
							stStatement = New ST2Command(CType(Me.m_objDBObject, OracleDataAdapter).InsertCommand)
						Case "SqlDataAdapter"
							stStatement = New ST2Command(CType(Me.m_objDBObject, SqlDataAdapter).InsertCommand)
						Case "OdbcDataAdapter"
							stStatement = New ST2Command(CType(Me.m_objDBObject, OdbcDataAdapter).InsertCommand)
						Case Else

					End Select
				End If
				Return stStatement
			End Get
			Set(ByVal Value As ST2Command)
				If IsNothing(Me.m_objDBObject) Then
				Else
					Select Case TypeName(Me.m_objDBObject)
						Case "OleDbDataAdapter"
							CType(Me.m_objDBObject, OleDbDataAdapter).InsertCommand = CType(Value.GetObject(), OleDbCommand)
						Case "OracleDataAdapter"
							CType(Me.m_objDBObject, OracleDataAdapter).InsertCommand = CType(Value.GetObject(), OracleCommand)
						Case "SqlDataAdapter"
							CType(Me.m_objDBObject, SqlDataAdapter).InsertCommand = CType(Value.GetObject(), SqlCommand)
						Case "OdbcDataAdapter"
							CType(Me.m_objDBObject, OdbcDataAdapter).InsertCommand = CType(Value.GetObject(), OdbcCommand)
						Case Else

					End Select
				End If
			End Set
		End Property

		''' <summary>
		''' Gets or sets an SQL statement used to delete records from the data source.
		''' </summary>
		Public Property DeleteCommand() As ST2Command
			Get
				Dim stStatement As ST2Command
				If IsNothing(Me.m_objDBObject) Then
				Else
					Select Case TypeName(Me.m_objDBObject)
						Case "OleDbDataAdapter"
							stStatement = New ST2Command(CType(Me.m_objDBObject, OleDbDataAdapter).DeleteCommand)
						Case "OracleDataAdapter"
							stStatement = New ST2Command(CType(Me.m_objDBObject, OracleDataAdapter).DeleteCommand)
						Case "SqlDataAdapter"
							stStatement = New ST2Command(CType(Me.m_objDBObject, SqlDataAdapter).DeleteCommand)
						Case "OdbcDataAdapter"
							stStatement = New ST2Command(CType(Me.m_objDBObject, OdbcDataAdapter).DeleteCommand)
						Case Else

					End Select
				End If
				Return stStatement
			End Get
			Set(ByVal Value As ST2Command)
				If IsNothing(Me.m_objDBObject) Then
				Else
					Select Case TypeName(Me.m_objDBObject)
						Case "OleDbDataAdapter"
							CType(Me.m_objDBObject, OleDbDataAdapter).DeleteCommand = CType(Value.GetObject(), OleDbCommand)
						Case "OracleDataAdapter"
							CType(Me.m_objDBObject, OracleDataAdapter).DeleteCommand = CType(Value.GetObject(), OracleCommand)
						Case "SqlDataAdapter"
							CType(Me.m_objDBObject, SqlDataAdapter).DeleteCommand = CType(Value.GetObject(), SqlCommand)
						Case "OdbcDataAdapter"
							CType(Me.m_objDBObject, OdbcDataAdapter).DeleteCommand = CType(Value.GetObject(), OdbcCommand)
						Case Else

					End Select
				End If
			End Set
		End Property

#End Region

#Region " Delegated Methods "

		''' <summary>
		''' Releases the resources used by the DataAdapter.
		''' </summary>
		Public Sub Dispose()
			' DbDataAdapter is the common base of all four adapters, so one cast covers every
			' provider. With no wrapped adapter the cast yields Nothing and the call throws
			' NullReferenceException.
			CType(Me.m_objDBObject, DbDataAdapter).Dispose()
		End Sub


		''' <summary>
		''' Calls the respective INSERT, UPDATE, or DELETE statements for each inserted, updated, 
		''' or deleted row in the specified DataSet.
		''' </summary>
		''' <param name="dsDataSet">The DataSet used to update the data source.</param>
		''' <returns>An integer value</returns>
		Public Function Update(ByVal dsDataSet As DataSet) As Integer
			' This stays 0 when no recognised adapter is wrapped, so a 0 result does not tell
			' "nothing to update" apart from "no adapter".
			Dim iReturnValue As Integer = 0
			Select Case TypeName(Me.m_objDBObject)
				Case "OleDbDataAdapter"
					' Returns the number of rows successfully updated. Without a table name the
					' adapter works on the table mapped from the default source name "Table". A
					' row whose command affects no records raises DBConcurrencyException. A
					' changed row with no matching insert, update or delete command raises
					' InvalidOperationException.
					iReturnValue = CType(Me.m_objDBObject, OleDbDataAdapter).Update(dsDataSet)
				Case "OracleDataAdapter"
					iReturnValue = CType(Me.m_objDBObject, OracleDataAdapter).Update(dsDataSet)
				Case "SqlDataAdapter"
					iReturnValue = CType(Me.m_objDBObject, SqlDataAdapter).Update(dsDataSet)
				Case "OdbcDataAdapter"
					iReturnValue = CType(Me.m_objDBObject, OdbcDataAdapter).Update(dsDataSet)
				Case Else

			End Select
			Return iReturnValue
		End Function

		''' <summary>
		''' Calls the respective INSERT, UPDATE, or DELETE statements for each inserted, updated, 
		''' or deleted row in the specified DataSet from the DataTable with the given name.
		''' </summary>
		''' <param name="dsDataSet">The DataSet used to update the data source.</param>
		''' <param name="strTableName">The name of the source table to use for table mapping.</param>
		''' <returns>An integer value</returns>
		Public Function Update(ByVal dsDataSet As DataSet, ByVal strTableName As String) As Integer
			Dim iReturnValue As Integer = 0
			Select Case TypeName(Me.m_objDBObject)
				Case "OleDbDataAdapter"
					' strTableName is the source table name looked up through the adapter's table
					' mappings, which may differ from the DataTable's own name.
					iReturnValue = CType(Me.m_objDBObject, OleDbDataAdapter).Update(dsDataSet, strTableName)
				Case "OracleDataAdapter"
					iReturnValue = CType(Me.m_objDBObject, OracleDataAdapter).Update(dsDataSet, strTableName)
				Case "SqlDataAdapter"
					iReturnValue = CType(Me.m_objDBObject, SqlDataAdapter).Update(dsDataSet, strTableName)
				Case "OdbcDataAdapter"
					iReturnValue = CType(Me.m_objDBObject, OdbcDataAdapter).Update(dsDataSet, strTableName)
				Case Else

			End Select
			Return iReturnValue
		End Function

		''' <summary>
		''' Updates the data source with the inserted, updated, or deleted rows from the specified DataTable.
		''' </summary>
		''' <param name="tblDataSet">The DataTable used to update the data source.</param>
		''' <returns>An integer value</returns>
		Public Function Update(ByVal tblDataSet As DataTable) As Integer
			Dim iReturnValue As Integer = 0
			Select Case TypeName(Me.m_objDBObject)
				Case "OleDbDataAdapter"
					iReturnValue = CType(Me.m_objDBObject, OleDbDataAdapter).Update(tblDataSet)
				Case "OracleDataAdapter"
					iReturnValue = CType(Me.m_objDBObject, OracleDataAdapter).Update(tblDataSet)
				Case "SqlDataAdapter"
                    iReturnValue = CType(Me.m_objDBObject, SqlDataAdapter).Update(tblDataSet)
				Case "OdbcDataAdapter"
                    iReturnValue = CType(Me.m_objDBObject, OdbcDataAdapter).Update(tblDataSet)
				Case Else

			End Select
			Return iReturnValue
		End Function

		''' <summary>
		''' Updates the data source with the inserted, updated, or deleted rows from the specified DataRows.
		''' </summary>
		''' <param name="dwDataRows">An array of DataRow objects used to update the data source.</param>
		''' <returns>An integer value</returns>
		Public Function Update(ByVal dwDataRows() As DataRow) As Integer
			Dim iReturnValue As Integer = 0
			Select Case TypeName(Me.m_objDBObject)
				Case "OleDbDataAdapter"
                    ' Only the given rows are sent. An empty array returns 0 without touching the
                    ' data source.
                    iReturnValue = CType(Me.m_objDBObject, OleDbDataAdapter).Update(dwDataRows)
				Case "OracleDataAdapter"
                    iReturnValue = CType(Me.m_objDBObject, OracleDataAdapter).Update(dwDataRows)
				Case "SqlDataAdapter"
                    iReturnValue = CType(Me.m_objDBObject, SqlDataAdapter).Update(dwDataRows)
				Case "OdbcDataAdapter"
                    iReturnValue = CType(Me.m_objDBObject, OdbcDataAdapter).Update(dwDataRows)
				Case Else

			End Select
			Return iReturnValue
		End Function

		''' <summary>
		''' Updates a DataSet to match the data in the DataSource.
		''' </summary>
		''' <param name="dsDataSet">The DataSet to fill with records and, if necessary, schema.</param>
		''' <returns>An integer value</returns>
		Public Function Fill(ByVal dsDataSet As DataSet) As Integer
			Dim iReturnValue As Integer = 0
			Select Case TypeName(Me.m_objDBObject)
				Case "OleDbDataAdapter"
					' Returns the number of rows added or refreshed. Without a table name the
					' results go to the table mapped from the default source name "Table".
					iReturnValue = CType(Me.m_objDBObject, OleDbDataAdapter).Fill(dsDataSet)
				Case "OracleDataAdapter"
					iReturnValue = CType(Me.m_objDBObject, OracleDataAdapter).Fill(dsDataSet)
				Case "SqlDataAdapter"
					iReturnValue = CType(Me.m_objDBObject, SqlDataAdapter).Fill(dsDataSet)
				Case "OdbcDataAdapter"
					iReturnValue = CType(Me.m_objDBObject, OdbcDataAdapter).Fill(dsDataSet)
				Case Else

			End Select
			Return iReturnValue
		End Function

		''' <summary>
		''' Updates a DataSet to match the data in the DataSource from a Table name.
		''' </summary>
		''' <param name="dsDataSet">The DataSet to fill with records and, if necessary, schema.</param>
		''' <param name="strTableName">The name of the source table to use for table mapping in the DataSet.</param>
		''' <returns>An integer value</returns>
		Public Function Fill(ByVal dsDataSet As DataSet, ByVal strTableName As String) As Integer
			Dim iReturnValue As Integer = 0
			Select Case TypeName(Me.m_objDBObject)
				Case "OleDbDataAdapter"
					iReturnValue = CType(Me.m_objDBObject, OleDbDataAdapter).Fill(dsDataSet, strTableName)
				Case "OracleDataAdapter"
					iReturnValue = CType(Me.m_objDBObject, OracleDataAdapter).Fill(dsDataSet, strTableName)
				Case "SqlDataAdapter"
					iReturnValue = CType(Me.m_objDBObject, SqlDataAdapter).Fill(dsDataSet, strTableName)
				Case "OdbcDataAdapter"
					iReturnValue = CType(Me.m_objDBObject, OdbcDataAdapter).Fill(dsDataSet, strTableName)
				Case Else

			End Select
			Return iReturnValue
		End Function

		''' <summary>
		''' Updates a DataTable to match the data in the DataSource.
		''' </summary>
		''' <param name="tblDataSet">The DataTable to fill with records and, if necessary, schema.</param>
		''' <returns>An integer value</returns>
		Public Function Fill(ByVal tblDataSet As DataTable) As Integer
			Dim iReturnValue As Integer = 0
			Select Case TypeName(Me.m_objDBObject)
				Case "OleDbDataAdapter"
					iReturnValue = CType(Me.m_objDBObject, OleDbDataAdapter).Fill(tblDataSet)
				Case "OracleDataAdapter"
					iReturnValue = CType(Me.m_objDBObject, OracleDataAdapter).Fill(tblDataSet)
				Case "SqlDataAdapter"
					iReturnValue = CType(Me.m_objDBObject, SqlDataAdapter).Fill(tblDataSet)
				Case "OdbcDataAdapter"
					iReturnValue = CType(Me.m_objDBObject, OdbcDataAdapter).Fill(tblDataSet)
				Case Else

			End Select
			Return iReturnValue
		End Function

		''' <summary>
		''' Updates a DataSet to match the data in the DataSource.
		''' </summary>
		''' <param name="dsDataSet">The DataSet to fill with records and, if necessary, schema.</param>
		''' <param name="strTableName">The name of the source table to use for table mapping in the DataSet.</param>
		''' <param name="iStart">The record number to start with.</param>
		''' <param name="iMax">The maximum number of records to retrieve.</param>
		''' <returns>An integer value</returns>
		Public Function Fill(ByVal dsDataSet As DataSet, ByVal iStart As Integer, _
								ByVal iMax As Integer, ByVal strTableName As String) As Integer
			Dim iReturnValue As Integer = 0
			Select Case TypeName(Me.m_objDBObject)
				Case "OleDbDataAdapter"
					' The table name comes last here to match the provider overload. iStart is
					' zero-based, and an iMax of 0 keeps all rows from iStart on. Example: iStart
					' 20 and iMax 10 keep result rows 20 through 29. The first 20 rows are still
					' read from the data source and discarded, so this does not page on the
					' server.
					iReturnValue = CType(Me.m_objDBObject, OleDbDataAdapter).Fill(dsDataSet, iStart, iMax, strTableName)
				Case "OracleDataAdapter"
					iReturnValue = CType(Me.m_objDBObject, OracleDataAdapter).Fill(dsDataSet, iStart, iMax, strTableName)
				Case "SqlDataAdapter"
					iReturnValue = CType(Me.m_objDBObject, SqlDataAdapter).Fill(dsDataSet, iStart, iMax, strTableName)
				Case "OdbcDataAdapter"
					iReturnValue = CType(Me.m_objDBObject, OdbcDataAdapter).Fill(dsDataSet, iStart, iMax, strTableName)
				Case Else

			End Select
			Return iReturnValue
		End Function

#End Region

#Region " Methods "

		''' <summary>
		''' Allowing insert, update, delete, or select commands to include a transaction
		''' </summary>
		''' <param name="trsTransaction">A transaction</param>
		Public Sub SetTrans(ByVal trsTransaction As ST2Transaction)

			' This dispatches on the stored DBType, while the delegated members dispatch on the
			' adapter's class name. It relies on every constructor setting the adapter and the
			' DBType together.
			Select Case Me.GetDBType()
				Case DBType.OLEDB
					' Only commands already present are enlisted. A command assigned through a
					' property setter after this call runs outside the transaction, so call
					' SetTrans after all four commands are set.
					If Not CType(Me.m_objDBObject, OleDbDataAdapter).SelectCommand Is Nothing Then
                        ' The ST2Transaction must wrap a transaction of the same provider as the
                        ' adapter, or the cast throws InvalidCastException. The transaction is
                        ' read only when at least one command exists, so passing Nothing fails
                        ' only in that case.
                        CType(Me.m_objDBObject, OleDbDataAdapter).SelectCommand.Transaction = CType(trsTransaction.GetObject(), OleDb.OleDbTransaction)
					End If
					If Not CType(Me.m_objDBObject, OleDbDataAdapter).UpdateCommand Is Nothing Then
                        CType(Me.m_objDBObject, OleDbDataAdapter).UpdateCommand.Transaction = CType(trsTransaction.GetObject(), OleDb.OleDbTransaction)
					End If
					If Not CType(Me.m_objDBObject, OleDbDataAdapter).InsertCommand Is Nothing Then
                        CType(Me.m_objDBObject, OleDbDataAdapter).InsertCommand.Transaction = CType(trsTransaction.GetObject(), OleDb.OleDbTransaction)
					End If
					If Not CType(Me.m_objDBObject, OleDbDataAdapter).DeleteCommand Is Nothing Then
                        CType(Me.m_objDBObject, OleDbDataAdapter).DeleteCommand.Transaction = CType(trsTransaction.GetObject(), oleDb.OleDbTransaction)
					End If
				Case DBType.ORACLE
					If Not CType(Me.m_objDBObject, OracleDataAdapter).SelectCommand Is Nothing Then
                        CType(Me.m_objDBObject, OracleDataAdapter).SelectCommand.Transaction = CType(trsTransaction.GetObject(), OracleClient.OracleTransaction)
					End If
					If Not CType(Me.m_objDBObject, OracleDataAdapter).UpdateCommand Is Nothing Then
                        CType(Me.m_objDBObject, OracleDataAdapter).UpdateCommand.Transaction = CType(trsTransaction.GetObject(), OracleClient.OracleTransaction)
					End If
					If Not CType(Me.m_objDBObject, OracleDataAdapter).InsertCommand Is Nothing Then
                        CType(Me.m_objDBObject, OracleDataAdapter).InsertCommand.Transaction = CType(trsTransaction.GetObject(), OracleClient.OracleTransaction)
					End If
					If Not CType(Me.m_objDBObject, OracleDataAdapter).DeleteCommand Is Nothing Then
                        CType(Me.m_objDBObject, OracleDataAdapter).DeleteCommand.Transaction = CType(trsTransaction.GetObject(), OracleClient.OracleTransaction)
					End If
				Case DBType.SQLSERVER
					If Not CType(Me.m_objDBObject, SqlDataAdapter).SelectCommand Is Nothing Then
                        CType(Me.m_objDBObject, SqlDataAdapter).SelectCommand.Transaction = CType(trsTransaction.GetObject(), SqlClient.SqlTransaction)
					End If
					If Not CType(Me.m_objDBObject, SqlDataAdapter).UpdateCommand Is Nothing Then
                        CType(Me.m_objDBObject, SqlDataAdapter).UpdateCommand.Transaction = CType(trsTransaction.GetObject(), SqlClient.SqlTransaction)
					End If
					If Not CType(Me.m_objDBObject, SqlDataAdapter).InsertCommand Is Nothing Then
                        CType(Me.m_objDBObject, SqlDataAdapter).InsertCommand.Transaction = CType(trsTransaction.GetObject(), SqlClient.SqlTransaction)
					End If
					If Not CType(Me.m_objDBObject, SqlDataAdapter).DeleteCommand Is Nothing Then
                        CType(Me.m_objDBObject, SqlDataAdapter).DeleteCommand.Transaction = CType(trsTransaction.GetObject(), SqlClient.SqlTransaction)
					End If
				Case DBType.ODBC
					If Not CType(Me.m_objDBObject, OdbcDataAdapter).SelectCommand Is Nothing Then
                        CType(Me.m_objDBObject, OdbcDataAdapter).SelectCommand.Transaction = CType(trsTransaction.GetObject(), odbc.OdbcTransaction)
					End If
					If Not CType(Me.m_objDBObject, OdbcDataAdapter).UpdateCommand Is Nothing Then
                        CType(Me.m_objDBObject, OdbcDataAdapter).UpdateCommand.Transaction = CType(trsTransaction.GetObject(), Odbc.OdbcTransaction)
					End If
                    If Not CType(Me.m_objDBObject, OdbcDataAdapter).InsertCommand Is Nothing Then
                        CType(Me.m_objDBObject, OdbcDataAdapter).InsertCommand.Transaction = CType(trsTransaction.GetObject(), Odbc.OdbcTransaction)
                    End If
					If Not CType(Me.m_objDBObject, OdbcDataAdapter).DeleteCommand Is Nothing Then
                        CType(Me.m_objDBObject, OdbcDataAdapter).DeleteCommand.Transaction = CType(trsTransaction.GetObject(), Odbc.OdbcTransaction)
					End If
				Case Else

			End Select
		End Sub
#End Region

#Region " Specific Methods "

		''' <summary>
		''' Returns Nothing when no adapter is wrapped. It throws InvalidCastException when the
		''' wrapped adapter belongs to another provider, so check GetDBType before calling any of
		''' these four.
		''' </summary>
		Public Function GetObjectAsOleDB() As System.Data.OleDb.OleDbDataAdapter
			Return CType(Me.m_objDBObject, OleDbDataAdapter)
		End Function
		Public Function GetObjectAsOracle() As System.Data.OracleClient.OracleDataAdapter
			Return CType(Me.m_objDBObject, OracleDataAdapter)
		End Function
		Public Function GetObjectAsSql() As System.Data.SqlClient.SqlDataAdapter
			Return CType(Me.m_objDBObject, SqlDataAdapter)
		End Function
		Public Function GetObjectAsOdbc() As System.Data.Odbc.OdbcDataAdapter
			Return CType(Me.m_objDBObject, OdbcDataAdapter)
		End Function
#End Region

	End Class
End Namespace
