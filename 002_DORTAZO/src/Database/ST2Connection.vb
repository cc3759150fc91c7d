' Wraps a database connection for one of four providers and records the provider in the inherited
' m_DbType. The wrapper is created either from a provider choice plus a connection string or from
' an existing connection. Open, Close, State and Database pass through to the IDbConnection
' interface, and they do nothing or return a default when no connection is wrapped.
' BeginTransaction and CreateCommand produce the ST2Transaction and ST2Command wrappers that are
' tied to this connection.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Data.OracleClient

Namespace Database
    ''' <summary>
    ''' コネクションオブジェクトクラス
    ''' </summary>
    Public Class ST2Connection
        Inherits ST2DBObject

        Public Sub New(ByVal type As DBType, ByVal strConnection As String)

            ' A DBType outside the four cases creates no connection here.
            Select Case type
                Case DBType.OLEDB
                    Me.m_objDBObject = New System.Data.OleDb.OleDbConnection(strConnection)
                    Me.m_DbType = type
                Case DBType.ORACLE
                    Me.m_objDBObject = New System.Data.OracleClient.OracleConnection(strConnection)
                    Me.m_DbType = type
                Case DBType.SQLSERVER
                    Me.m_objDBObject = New System.Data.SqlClient.SqlConnection(strConnection)
                    Me.m_DbType = type
                Case DBType.ODBC
                    Me.m_objDBObject = New System.Data.Odbc.OdbcConnection(strConnection)
                    Me.m_DbType = type
            End Select

        End Sub

        Public Sub New(ByVal connection As System.Data.IDbConnection)
            ' The class name of the passed connection decides the provider. The connection object
            ' is stored by reference, so the caller and this wrapper share its state.
            Select Case TypeName(connection)
                Case "OleDbConnection"
                    Me.m_objDBObject = connection
                    Me.m_DbType = DBType.OLEDB
                Case "OracleConnection"
                    Me.m_objDBObject = connection
                    Me.m_DbType = DBType.ORACLE
                Case "SqlConnection"
                    Me.m_objDBObject = connection
                    Me.m_DbType = DBType.SQLSERVER
                Case "OdbcConnection"
                    Me.m_objDBObject = connection
                    Me.m_DbType = DBType.ODBC
            End Select

        End Sub

        Public Sub Open()
            If IsNothing(Me.m_objDBObject) Then
                Exit Sub
            Else
                CType(Me.m_objDBObject, System.Data.IDbConnection).Open()
            End If
        End Sub

        Public Sub Close()
            If IsNothing(Me.m_objDBObject) Then
                Exit Sub
            Else
                CType(Me.m_objDBObject, System.Data.IDbConnection).Close()
            End If
        End Sub

        Public Function BeginTransaction() As ST2Transaction
            Dim prmTrs As ST2Transaction = Nothing

            If IsNothing(Me.m_objDBObject) Then
                Return prmTrs
            Else
                ' The connection must already be open, or the provider's BeginTransaction throws.
                ' The transaction it returns is wrapped in a new ST2Transaction.
                prmTrs = New ST2Transaction(CType(Me.m_objDBObject, System.Data.IDbConnection).BeginTransaction)
            End If

            Return prmTrs
        End Function

        Public Function State() As System.Data.ConnectionState
            Dim prmConnectionState As System.Data.ConnectionState

            If IsNothing(Me.m_objDBObject) Then
                ' With no wrapped connection, the local that was never assigned is returned, which
                ' is ConnectionState.Closed, the enumeration's zero value.
                Return prmConnectionState
            Else
                prmConnectionState = CType(Me.m_objDBObject, System.Data.IDbConnection).State
            End If

            Return prmConnectionState
        End Function
        Public Function Database() As String
            Dim strName As String
            If IsNothing(Me.m_objDBObject) Then
                ' The local string is never assigned on this path, so Nothing is returned.
                Return strName
            Else
                strName = CType(Me.m_objDBObject, System.Data.IDbConnection).Database
            End If

            Return strName
        End Function

        Public Function CreateCommand(ByVal strSQL As String) As ST2Command
            Dim prmCmd As ST2Command = Nothing
            ' Unlike the ST2Command constructor that takes a connection, this leaves the command
            ' without a transaction, and it assumes a connection is wrapped. The command's
            ' provider is worked out again from its class name.
            prmCmd = New ST2Command(CType(Me.m_objDBObject, System.Data.IDbConnection).CreateCommand)
            CType(prmCmd.GetObject(), System.Data.IDbCommand).CommandText = strSQL
            Return prmCmd
        End Function


        ''' <summary>
        ''' Each typed accessor is a direct cast and throws InvalidCastException for a connection of
        ''' another provider.
        ''' </summary>
        Public Function GetObjectAsOleDB() As System.Data.OleDb.OleDbConnection
            Return CType(Me.m_objDBObject, System.Data.OleDb.OleDbConnection)
        End Function

        Public Function GetObjectAsOracle() As System.Data.OracleClient.OracleConnection
            Return CType(Me.m_objDBObject, System.Data.OracleClient.OracleConnection)
        End Function

        Public Function GetObjectAsSql() As System.Data.SqlClient.SqlConnection
            Return CType(Me.m_objDBObject, System.Data.SqlClient.SqlConnection)
        End Function

        Public Function GetObjectAsOdbc() As System.Data.Odbc.OdbcConnection
            Return CType(Me.m_objDBObject, System.Data.Odbc.OdbcConnection)
        End Function

    End Class
End Namespace
