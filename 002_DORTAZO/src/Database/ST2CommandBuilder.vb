' Wraps a provider-specific command builder that generates insert, update and delete statements
' for a data adapter, and records the provider in the inherited fields. Each member first finds
' the provider from the runtime class name of the wrapped builder or from the recorded DBType,
' then casts to the matching provider class. Generated commands and the attached adapter come back
' in new ST2Command and ST2DataAdapter wrappers on each call. SetTrans attaches a transaction to
' those generated commands so that they run inside it.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Namespace Database
    ''' <summary>
    ''' コマンドビルダークラス
    ''' </summary>
    Public Class ST2CommandBuilder
        Inherits ST2DBObject


        ''' <summary>
        ''' The class of the adapter's underlying object decides which builder class is used.
        ''' Because the builder is constructed on that adapter, it generates its statements from the
        ''' adapter's select command. An adapter of any other class leaves m_objDBObject unassigned
        ''' here.
        ''' </summary>
        Public Sub New(ByVal da As ST2DataAdapter)
            Select Case TypeName(da.GetObject)
                Case "OleDbDataAdapter"
                    Me.m_objDBObject = New System.Data.OleDb.OleDbCommandBuilder(CType(da.GetObject(), System.Data.OleDb.OleDbDataAdapter))
                    Me.m_DbType = DBType.OLEDB
                Case "OracleDataAdapter"
                    Me.m_objDBObject = New System.Data.OracleClient.OracleCommandBuilder(CType(da.GetObject(), System.Data.OracleClient.OracleDataAdapter))
                    Me.m_DbType = DBType.ORACLE
                Case "SqlDataAdapter"
                    Me.m_objDBObject = New System.Data.SqlClient.SqlCommandBuilder(CType(da.GetObject(), System.Data.SqlClient.SqlDataAdapter))
                    Me.m_DbType = DBType.SQLSERVER
                Case "OdbcDataAdapter"
                    Me.m_objDBObject = New System.Data.Odbc.OdbcCommandBuilder(CType(da.GetObject(), System.Data.Odbc.OdbcDataAdapter))
                    Me.m_DbType = DBType.ODBC
            End Select
        End Sub

        Public Function GetInsertCommand() As ST2Command
            ' Stays Nothing when no builder is wrapped or when the builder's class name matches
            ' none of the four cases, so callers must check the result.
            Dim prmCmd As ST2Command = Nothing

            If IsNothing(Me.m_objDBObject) Then
                Return prmCmd
            End If

            Select Case TypeName(Me.m_objDBObject)
                Case "OleDbCommandBuilder"
                    ' The generated command goes through the ST2Command constructor that takes an
                    ' IDbCommand, which works out the provider again from the command's class
                    ' name.
                    prmCmd = New ST2Command(CType(Me.m_objDBObject, OleDbCommandBuilder).GetInsertCommand)
                Case "OracleCommandBuilder"
                    prmCmd = New ST2Command(CType(Me.m_objDBObject, System.Data.OracleClient.OracleCommandBuilder).GetInsertCommand)
                Case "SqlCommandBuilder"
                    prmCmd = New ST2Command(CType(Me.m_objDBObject, System.Data.SqlClient.SqlCommandBuilder).GetInsertCommand)
                Case "OdbcCommandBuilder"
                    prmCmd = New ST2Command(CType(Me.m_objDBObject, System.Data.Odbc.OdbcCommandBuilder).GetInsertCommand)
            End Select

            Return prmCmd
        End Function
        ''' <summary>
        ''' Follows the same steps as GetInsertCommand but returns the builder's update command,
        ''' again in a new wrapper on each call.
        ''' </summary>
        Public Function GetUpdateCommand() As ST2Command
            Dim prmCmd As ST2Command = Nothing

            If IsNothing(Me.m_objDBObject) Then
                Return prmCmd
            End If

            Select Case TypeName(Me.m_objDBObject)
                Case "OleDbCommandBuilder"
                    prmCmd = New ST2Command(CType(Me.m_objDBObject, OleDbCommandBuilder).GetUpdateCommand)
                Case "OracleCommandBuilder"
                    prmCmd = New ST2Command(CType(Me.m_objDBObject, System.Data.OracleClient.OracleCommandBuilder).GetUpdateCommand)
                Case "SqlCommandBuilder"
                    prmCmd = New ST2Command(CType(Me.m_objDBObject, System.Data.SqlClient.SqlCommandBuilder).GetUpdateCommand)
                Case "OdbcCommandBuilder"
                    prmCmd = New ST2Command(CType(Me.m_objDBObject, System.Data.Odbc.OdbcCommandBuilder).GetUpdateCommand)
            End Select

            Return prmCmd
        End Function
        ''' <summary>
        ''' Same pattern as GetInsertCommand, returning the generated delete command wrapped in a
        ''' new ST2Command.
        ''' </summary>
        Public Function GetDeleteCommand() As ST2Command
            Dim prmCmd As ST2Command = Nothing

            If IsNothing(Me.m_objDBObject) Then
                Return prmCmd
            End If

            Select Case TypeName(Me.m_objDBObject)
                Case "OleDbCommandBuilder"
                    prmCmd = New ST2Command(CType(Me.m_objDBObject, OleDbCommandBuilder).GetDeleteCommand)
                Case "OracleCommandBuilder"
                    prmCmd = New ST2Command(CType(Me.m_objDBObject, System.Data.OracleClient.OracleCommandBuilder).GetDeleteCommand)
                Case "SqlCommandBuilder"
                    prmCmd = New ST2Command(CType(Me.m_objDBObject, System.Data.SqlClient.SqlCommandBuilder).GetDeleteCommand)
                Case "OdbcCommandBuilder"
                    prmCmd = New ST2Command(CType(Me.m_objDBObject, System.Data.Odbc.OdbcCommandBuilder).GetDeleteCommand)
            End Select

            Return prmCmd
        End Function
        ''' <summary>
        ''' Exposes the adapter the builder is attached to. The getter builds a fresh ST2DataAdapter
        ''' around the builder's current adapter each time, so two reads give two different wrapper
        ''' objects.
        ''' </summary>
        Public Property DataAdapter() As ST2DataAdapter
            Get
                Dim da As ST2DataAdapter = Nothing

                If IsNothing(Me.m_objDBObject) Then
                    ' Returns Nothing when no builder is wrapped, matching the Get methods.
                    Return da
                End If

                Select Case TypeName(Me.m_objDBObject)
                    Case "OleDbCommandBuilder"
                        da = New ST2DataAdapter(CType(Me.m_objDBObject, OleDbCommandBuilder).DataAdapter)
                    Case "OracleCommandBuilder"
                        da = New ST2DataAdapter(CType(Me.m_objDBObject, System.Data.OracleClient.OracleCommandBuilder).DataAdapter)
                    Case "SqlCommandBuilder"
                        da = New ST2DataAdapter(CType(Me.m_objDBObject, System.Data.SqlClient.SqlCommandBuilder).DataAdapter)
                    Case "OdbcCommandBuilder"
                        da = New ST2DataAdapter(CType(Me.m_objDBObject, System.Data.Odbc.OdbcCommandBuilder).DataAdapter)
                End Select

                Return da
            End Get

            Set(ByVal Value As ST2DataAdapter)

                ' With no wrapped builder the assignment is ignored. Otherwise Value must not be
                ' Nothing, because its GetObject is called in every branch.
                If IsNothing(Me.m_objDBObject) Then
                    Exit Property
                End If

                Select Case TypeName(Me.m_objDBObject)
                    Case "OleDbCommandBuilder"
                        ' Option Strict Off lets the result of GetObject be converted implicitly,
                        ' at run time, to the provider's adapter class. That conversion throws if
                        ' Value wraps an adapter from another provider.
                        CType(Me.m_objDBObject, OleDbCommandBuilder).DataAdapter = Value.GetObject
                    Case "OracleCommandBuilder"
                        CType(Me.m_objDBObject, System.Data.OracleClient.OracleCommandBuilder).DataAdapter = Value.GetObject
                    Case "SqlCommandBuilder"
                        CType(Me.m_objDBObject, System.Data.SqlClient.SqlCommandBuilder).DataAdapter = Value.GetObject
                    Case "OdbcCommandBuilder"
                        CType(Me.m_objDBObject, System.Data.Odbc.OdbcCommandBuilder).DataAdapter = Value.GetObject
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Attaches one transaction to the builder's update, insert and delete commands, each only
        ''' when the returned command is not Nothing, so that those generated commands run inside
        ''' that transaction. The builder hands back the same generated command object on repeated
        ''' calls, which is why setting Transaction on the returned object lasts. The branch is
        ''' chosen from the recorded DBType rather than the class name. A type matching none of the
        ''' four cases leaves every command unchanged.
        ''' </summary>
        Public Sub SetTrans(ByVal trsTransaction As ST2Transaction)
            Select Case Me.GetDBType
                Case DBType.OLEDB
                    If Not CType(Me.m_objDBObject, OleDbCommandBuilder).GetUpdateCommand Is Nothing Then
                        ' trsTransaction must not be Nothing here, since its GetObject is called
                        ' for every command that exists.
                        CType(Me.m_objDBObject, OleDbCommandBuilder).GetUpdateCommand.Transaction = trsTransaction.GetObject
                    End If
                    If Not CType(Me.m_objDBObject, OleDbCommandBuilder).GetInsertCommand Is Nothing Then
                        CType(Me.m_objDBObject, OleDbCommandBuilder).GetInsertCommand.Transaction = trsTransaction.GetObject
                    End If
                    If Not CType(Me.m_objDBObject, OleDbCommandBuilder).GetDeleteCommand Is Nothing Then
                        CType(Me.m_objDBObject, OleDbCommandBuilder).GetDeleteCommand.Transaction = trsTransaction.GetObject
                    End If
                ' The Oracle, SQL Server and ODBC branches repeat the OLE DB steps with their own
                ' builder class, because each provider's builder has its own Get methods.
                Case DBType.ORACLE
                    If Not CType(Me.m_objDBObject, System.Data.OracleClient.OracleCommandBuilder).GetUpdateCommand Is Nothing Then
                        CType(Me.m_objDBObject, System.Data.OracleClient.OracleCommandBuilder).GetUpdateCommand.Transaction = trsTransaction.GetObject
                    End If
                    If Not CType(Me.m_objDBObject, System.Data.OracleClient.OracleCommandBuilder).GetInsertCommand Is Nothing Then
                        CType(Me.m_objDBObject, System.Data.OracleClient.OracleCommandBuilder).GetInsertCommand.Transaction = trsTransaction.GetObject
                    End If
                    If Not CType(Me.m_objDBObject, System.Data.OracleClient.OracleCommandBuilder).GetDeleteCommand Is Nothing Then
                        CType(Me.m_objDBObject, System.Data.OracleClient.OracleCommandBuilder).GetDeleteCommand.Transaction = trsTransaction.GetObject
                    End If
                Case DBType.SQLSERVER
                    If Not CType(Me.m_objDBObject, System.Data.SqlClient.SqlCommandBuilder).GetUpdateCommand Is Nothing Then
                        CType(Me.m_objDBObject, System.Data.SqlClient.SqlCommandBuilder).GetUpdateCommand.Transaction = trsTransaction.GetObject
                    End If
                    If Not CType(Me.m_objDBObject, System.Data.SqlClient.SqlCommandBuilder).GetInsertCommand Is Nothing Then
                        CType(Me.m_objDBObject, System.Data.SqlClient.SqlCommandBuilder).GetInsertCommand.Transaction = trsTransaction.GetObject
                    End If
                    If Not CType(Me.m_objDBObject, System.Data.SqlClient.SqlCommandBuilder).GetDeleteCommand Is Nothing Then
                        CType(Me.m_objDBObject, System.Data.SqlClient.SqlCommandBuilder).GetDeleteCommand.Transaction = trsTransaction.GetObject
                    End If
                Case DBType.ODBC
                    If Not CType(Me.m_objDBObject, System.Data.Odbc.OdbcCommandBuilder).GetUpdateCommand Is Nothing Then
                        CType(Me.m_objDBObject, System.Data.Odbc.OdbcCommandBuilder).GetUpdateCommand.Transaction = trsTransaction.GetObject
                    End If
                    If Not CType(Me.m_objDBObject, System.Data.Odbc.OdbcCommandBuilder).GetInsertCommand Is Nothing Then
                        CType(Me.m_objDBObject, System.Data.Odbc.OdbcCommandBuilder).GetInsertCommand.Transaction = trsTransaction.GetObject
                    End If
                    If Not CType(Me.m_objDBObject, System.Data.Odbc.OdbcCommandBuilder).GetDeleteCommand Is Nothing Then
                        CType(Me.m_objDBObject, System.Data.Odbc.OdbcCommandBuilder).GetDeleteCommand.Transaction = trsTransaction.GetObject
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Each typed accessor casts directly, so the caller must pick the one that matches the
        ''' provider chosen in the constructor, or an InvalidCastException follows.
        ''' </summary>
        Public Function GetObjectAsOleDB() As System.Data.OleDb.OleDbCommandBuilder
            Return CType(Me.m_objDBObject, System.Data.OleDb.OleDbCommandBuilder)
        End Function

        Public Function GetObjectAsOracle() As System.Data.OracleClient.OracleCommandBuilder
            Return CType(Me.m_objDBObject, System.Data.OracleClient.OracleCommandBuilder)
        End Function

        Public Function GetObjectAsSql() As System.Data.SqlClient.SqlCommandBuilder
            Return CType(Me.m_objDBObject, System.Data.SqlClient.SqlCommandBuilder)
        End Function

        Public Function GetObjectAsOdbc() As System.Data.Odbc.OdbcCommandBuilder
            Return CType(Me.m_objDBObject, System.Data.Odbc.OdbcCommandBuilder)
        End Function

    End Class
End Namespace
