' Wraps an ADO.NET command for one of four providers behind a single class. The provider object is
' kept in the inherited m_objDBObject, and which provider it is goes in m_DbType. Execution calls
' go through the IDbCommand interface, so they work the same for every provider. The GetObjectAs
' methods hand back the typed object when provider-specific features are needed.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Data.OracleClient

Namespace Database
    ''' <summary>
    ''' コマンドオブジェクトクラス
    ''' </summary>
    Public Class ST2Command
        Inherits ST2DBObject

        Public Sub New(ByVal strCmdText As String, ByVal cnConnection As ST2Connection, ByVal trsTransaction As ST2Transaction)
            ' The connection creates the command itself, so the command is already bound to that
            ' connection and is of that connection's provider class.
            Dim cmd As System.Data.IDbCommand = CType(cnConnection.GetObject(), System.Data.IDbConnection).CreateCommand
            cmd.CommandText = strCmdText

            Me.m_objDBObject = cmd

            If Not IsNothing(trsTransaction) Then
                cmd.Transaction = trsTransaction.GetObject()
            End If

            ' TypeName gives the class name without its namespace, and the provider is recognised
            ' by that name. Any other command class leaves m_DbType unchanged.
            Select Case TypeName(Me.m_objDBObject)
                Case "OleDbCommand"
                    Me.m_DbType = DBType.OLEDB
                Case "OracleCommand"
                    Me.m_DbType = DBType.ORACLE
                Case "SqlCommand"
                    Me.m_DbType = DBType.SQLSERVER
                Case "OdbcCommand"
                    Me.m_DbType = DBType.ODBC
            End Select
        End Sub

        Public Sub New(ByVal cmd As System.Data.IDbCommand)
            ' Only the four recognised command classes are stored. A command of any other class
            ' leaves both inherited fields as they were.
            Select Case TypeName(cmd)
                Case "OleDbCommand"
                    Me.m_objDBObject = cmd
                    Me.m_DbType = DBType.OLEDB
                Case "OracleCommand"
                    Me.m_objDBObject = cmd
                    Me.m_DbType = DBType.ORACLE
                Case "SqlCommand"
                    Me.m_objDBObject = cmd
                    Me.m_DbType = DBType.SQLSERVER
                Case "OdbcCommand"
                    Me.m_objDBObject = cmd
                    Me.m_DbType = DBType.ODBC
            End Select
        End Sub

        Public Sub Dispose()
            CType(Me.m_objDBObject, System.Data.IDbCommand).Dispose()
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Return CType(Me.m_objDBObject, System.Data.IDbCommand).ExecuteNonQuery
        End Function

        Public Function ExecuteScalar() As Object
            Return CType(Me.m_objDBObject, System.Data.IDbCommand).ExecuteScalar
        End Function

        Public Function ExecuteReader(Optional ByVal cmdbhv As System.Data.CommandBehavior = CommandBehavior.Default) As System.Data.IDataReader
            Return CType(Me.m_objDBObject, System.Data.IDbCommand).ExecuteReader(cmdbhv)
        End Function

        ''' <summary>
        ''' Each typed accessor is a plain cast, so calling the one that does not match the wrapped
        ''' provider throws InvalidCastException.
        ''' </summary>
        Public Function GetObjectAsOleDB() As System.Data.OleDb.OleDbCommand
            Return CType(Me.m_objDBObject, System.Data.OleDb.OleDbCommand)
        End Function

        Public Function GetObjectAsOracle() As System.Data.OracleClient.OracleCommand
            Return CType(Me.m_objDBObject, System.Data.OracleClient.OracleCommand)
        End Function

        Public Function GetObjectAsSql() As System.Data.SqlClient.SqlCommand
            Return CType(Me.m_objDBObject, System.Data.SqlClient.SqlCommand)
        End Function

        Public Function GetObjectAsOdbc() As System.Data.Odbc.OdbcCommand
            Return CType(Me.m_objDBObject, System.Data.Odbc.OdbcCommand)
        End Function

    End Class
End Namespace
