' Wraps an ADO.NET transaction together with a tag saying which data provider created it. Callers
' can commit or roll back through the common IDbTransaction interface and later get back the
' provider-specific transaction type. ST2DBObject holds the shared pair of fields, the provider
' tag and the wrapped object, which default to UNKNOWN and Nothing. ST2Transaction fills them in
' its constructor by matching the runtime type name of the transaction it receives. The
' GetObjectAs functions cast the stored object back, so a caller should check GetDBType first to
' pick the matching one.
Namespace Database

    '************************************************************
    '　機能：データベース　コネクションクラス
    '　引数：
    '　戻値：
    '　備考：
    '************************************************************
    Public Class ST2Transaction
        Inherits ST2DBObject

        ''' <summary>
        ''' The implicit base constructor runs first, so a Nothing argument, or a transaction whose
        ''' type name matches none of the four cases, leaves the tag UNKNOWN and the stored object
        ''' Nothing.
        ''' </summary>
        Public Sub New(ByVal tran As System.Data.IDbTransaction)
            ' TypeName yields the simple class name without its namespace, e.g. "SqlTransaction"
            ' for a System.Data.SqlClient.SqlTransaction, and each Case compares against that
            ' text.
            Select Case TypeName(tran)
                Case "OleDbTransaction"
                    Me.m_objDBObject = tran
                    Me.m_DbType = DBType.OLEDB

                Case "OracleTransaction"
                    Me.m_objDBObject = tran
                    Me.m_DbType = DBType.ORACLE

                Case "SqlTransaction"
                    Me.m_objDBObject = tran
                    Me.m_DbType = DBType.SQLSERVER

                Case "OdbcTransaction"
                    Me.m_objDBObject = tran
                    Me.m_DbType = DBType.ODBC

            End Select

        End Sub

        '*****************************************************************************
        '　機能：コミット
        '　引数：
        '　戻値：
        '　備考：
        '*****************************************************************************
        Public Sub Commit()
            ' Goes through the interface, so the same call works for all four providers. If the
            ' constructor matched no provider, the cast yields Nothing and the Commit call throws
            ' NullReferenceException.
            Dim m_tran As System.Data.IDbTransaction = CType(Me.m_objDBObject, System.Data.IDbTransaction)
            m_tran.Commit()
        End Sub

        '*****************************************************************************
        '　機能：ロールバック
        '　引数：
        '　戻値：
        '　備考：
        '*****************************************************************************
        Public Sub RollBack()
            ' Uses the same cast-and-call pattern as Commit, and fails the same way when no
            ' provider was matched.
            Dim m_tran As System.Data.IDbTransaction = CType(Me.m_objDBObject, System.Data.IDbTransaction)
            m_tran.Rollback()
        End Sub

        '*****************************************************************************
        '　機能：
        '　引数：
        '　戻値：
        '　備考：
        '*****************************************************************************
        Public Function GetObjectAsOleDB() As System.Data.OleDb.OleDbTransaction
            ' Valid only when GetDBType returns OLEDB. A transaction from another provider makes
            ' CType throw InvalidCastException, while a Nothing stored object comes back as
            ' Nothing.
            Return CType(Me.m_objDBObject, System.Data.OleDb.OleDbTransaction)
        End Function

        '*****************************************************************************
        '　機能：
        '　引数：
        '　戻値：
        '　備考：
        '*****************************************************************************
        Public Function GetObjectAsOracle() As System.Data.OracleClient.OracleTransaction
            ' Counterpart for instances tagged ORACLE; the same cast rules apply.
            Return CType(Me.m_objDBObject, System.Data.OracleClient.OracleTransaction)
        End Function

        '*****************************************************************************
        '　機能：
        '　引数：
        '　戻値：
        '　備考：
        '*****************************************************************************
        Public Function GetObjectAsSql() As System.Data.SqlClient.SqlTransaction
            ' Counterpart for instances tagged SQLSERVER; a mismatched provider throws
            ' InvalidCastException.
            Return CType(Me.m_objDBObject, System.Data.SqlClient.SqlTransaction)
        End Function

        '*****************************************************************************
        '　機能：
        '　引数：
        '　戻値：
        '　備考：
        '*****************************************************************************
        Public Function GetObjectAsOdbc() As System.Data.Odbc.OdbcTransaction
            ' Counterpart for instances tagged ODBC, with the same cast behaviour.
            Return CType(Me.m_objDBObject, System.Data.Odbc.OdbcTransaction)
        End Function

    End Class

    '************************************************************************
    '　機能：データベースオブジェクト
    '　引数：
    '　戻値：
    '　備考：
    '************************************************************************
    Public Class ST2DBObject

        Protected m_DbType As DBType  'データベース種別
        Protected m_objDBObject As Object  'データベースオブジェクト

        '************************************************************
        '　機能：
        '　引数：
        '　戻値：
        '　備考：
        '************************************************************
        Public Sub New()
            ' ST2Transaction relies on these defaults when its Select Case finds no match, and
            ' GetDBType then reports UNKNOWN.
            Me.m_DbType = DBType.UNKNOWN
            Me.m_objDBObject = Nothing
        End Sub

        '*****************************************************************************
        '　機能：
        '　引数：
        '　戻値：
        '　備考：
        '*****************************************************************************
        Public Function GetDBType() As DBType
            Return Me.m_DbType
        End Function

        '*****************************************************************************
        '　機能：
        '　引数：
        '　戻値：
        '　備考：
        '*****************************************************************************
        Public Function GetObject() As Object
            ' Returns the wrapped object untyped; callers cast it themselves or use the
            ' GetObjectAs functions of a derived class.
            Return Me.m_objDBObject
        End Function

    End Class

End Namespace
