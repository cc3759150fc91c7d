Imports DORTAZO.Database
Imports DORTAZO.Common

Namespace Frame.Logics.Common
    ''' <summary> 
    ''' クラス名: ロジッククラス（ST2Logicクラス)
    ''' </summary> 
    ''' <remarks> 
    ''' 全てのロジッククラスの親クラス
    ''' </remarks> 
    ''' <history> 
    ''' </history>
    Public Class ST2Logic
        ''' <summary>
        ''' Not created here. SetDBAccess must supply it before CreateDataTable is called, and
        ''' IsExistInstanceDBAccess reports whether that has happened.
        ''' </summary>
        Protected ST2Db As ST2DBAccess
        Protected ST2Ds As DataSet

        ''' <summary> 
        ''' Sub 名: New
        ''' </summary> 
        ''' <remarks> 
        ''' データセットオブジェクト作成
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Sub New()
            Me.ST2Ds = New DataSet
        End Sub

        ''' <summary> 
        ''' Sub 名: SetDBAccess
        ''' </summary> 
        ''' <param name="db">データベースアクセス用オブジェクト</param>
        ''' <remarks> 
        ''' データベースアクセス用オブジェクトの設定
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Sub SetDBAccess(ByVal db As ST2DBAccess)
            Me.ST2Db = db
        End Sub

        ''' <summary> 
        ''' Fun 名: IsExistInstanceDBAccess
        ''' </summary> 
        ''' <remarks> 
        ''' データベースアクセスクラスの生存確認
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Public Function IsExistInstanceDBAccess() As Boolean
            If IsNothing(Me.ST2Db) = True Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary> 
        ''' Sub 名: ClearDataTable
        ''' </summary> 
        ''' <param name="tableName">該当テーブル名</param>
        ''' <remarks> 
        ''' データテーブル内初期化
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Protected Sub ClearDataTable(ByVal tableName As String)
            Try
                ' Tables.Item returns Nothing for an unknown name, so a table that was never
                ' created is skipped. Clear removes only the rows and keeps the columns.
                If Not IsNothing(ST2Ds.Tables.Item(tableName)) Then
                    ST2Ds.Tables.Item(tableName).Clear()
                End If
            Catch ex As System.Exception
                'EventLog書き込みログエラー出力
                ST2ErrorManager.WriteLog(ex)
                ST2Message2.Show("SYS012", "", ST2ErrorManager.GetErrorInfo(ex))
            End Try
        End Sub

        ''' <summary> 
        ''' Sub 名: CreateDataTable
        ''' </summary> 
        ''' <param name="sql">SQLⅠ</param>
        ''' <param name="tableName">作成テーブル名</param>
        ''' <remarks> 
        ''' データテーブル作成
        ''' </remarks> 
        ''' <history> 
        ''' </history>
        Protected Sub CreateDataTable(ByVal sql As String, ByVal tableName As String)

            ' The argument order is SQL first, then table name, the reverse of
            ' DLGLogic.CreateDataTable. Errors are logged and shown but not rethrown, so the
            ' caller continues with whatever the table holds.
            Dim adp As ST2DataAdapter
            Try
                ST2Db.CnOpen()
                adp = ST2Db.CreateDataAdapter(sql)
                ST2Db.Fill(ST2Ds, tableName, adp)
                adp = Nothing
            Catch ex As System.Exception
                'EventLog書き込みログエラー出力
                ST2ErrorManager.WriteLog(ex)
                ST2Message2.Show("SYS012", "", ST2ErrorManager.GetErrorInfo(ex))
            Finally
                ST2Db.CnClose()
                adp = Nothing
            End Try
        End Sub

    End Class

    ''' <summary> 
    ''' クラス名: ロジッククラス（GENLogicクラス)
    ''' </summary> 
    ''' <remarks> 
    ''' ST2Logic クラス
    ''' </remarks> 
    ''' <history> 
    ''' </history>
    Public Class GENLogic
        Inherits ST2Logic
    End Class

End Namespace
