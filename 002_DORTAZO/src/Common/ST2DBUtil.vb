Option Strict On
Option Explicit On

Imports DORTAZO.Exception
Imports DORTAZO.Common
Imports DORTAZO.Common.Util
Imports DORTAZO.Common.App
Imports DORTAZO.Database

Namespace Common

	''' -----------------------------------------------------------------------
	''' DBUtilクラス
	''' 	[Name]	ST2DBUtil
	''' 	[Detail]	DB共通操作関連クラス
	''' -----------------------------------------------------------------------
	''' 	[Notes]	特になし
	''' -----------------------------------------------------------------------
	Public Class ST2DBUtil

#Region "RecodeService"
		''' -----------------------------------------------------------------------
		''' SetUpdateInfoメソッド
		''' 	[Name]	SetUpdateInfo
		''' 	[Meaning]	更新情報設定
		''' 	[Detail]		
		''' -----------------------------------------------------------------------
		''' 	[In]		table : System.Data.DataTable, 	
		'''                programId : string							programId
		''' 	[Out]	なし
		''' 	[Notes]	特になし
		''' -----------------------------------------------------------------------
		''' 	[History]
		''' 		[CoverStory]	2005/08/08(Mon)
		''' -----------------------------------------------------------------------
		Public Shared Sub SetUpdateInfo(ByRef table As System.Data.DataTable, _
											ByVal programId As String)
			' A Nothing table is ignored without error.
			If IsNothing(table) = True Then
				Exit Sub
			End If

			Try
				'ログインIDを取得
				Dim logId As String = ST2App.GetSystemInfo().GetLoginId()
				'現在の日付を取得
				Dim Now As String = ST2App.GetSystemInfo().GetNowDate()
				'現在の時刻を取得
				Dim Time As String = ST2App.GetSystemInfo().GetNowTime()

				'新規採番
				For Each row As System.Data.DataRow In table.Rows
					' Added rows get both creation and update stamps. Assigning to an Added row
					' keeps it Added, so the Modified branch below does not also run. Unchanged
					' and Deleted rows are left alone. The table must have all seven REC_ columns.
					If row.RowState = DataRowState.Added Then
						'登録時の更新情報
						row("REC_CRE_USR") = logId
						row("REC_CRE_YMD") = Now
						row("REC_CRE_HMS") = Time
						row("REC_UPD_USR") = logId
						row("REC_UPD_YMD") = Now
						row("REC_UPD_HMS") = Time
						row("REC_UPD_PRG") = programId

					End If

					' Modified rows keep their creation stamps and receive only update stamps.
					If row.RowState = DataRowState.Modified Then
						'修正時の更新情報
						row("REC_UPD_USR") = logId
						row("REC_UPD_YMD") = Now
						row("REC_UPD_HMS") = Time
						row("REC_UPD_PRG") = programId

					End If
				Next

			Catch ex As System.Exception
				' Any failure, such as a missing REC_ column, becomes an AppException without the
				' original exception. Rows stamped before the failure keep their new values.
				Throw New AppException()
			End Try
		End Sub

#End Region

#Region "PrimaryKey "
		''' -----------------------------------------------------------------------
		''' SetPrimaryKeysメソッド
		''' 	[Name]	SetPrimaryKeys
		''' 	[Meaning]	主キーの設定
		''' 	[Detail]		
		''' -----------------------------------------------------------------------
		''' 	[In]	table     : System.Data.DataTable 
		''' 			tableIndex : TBLIdx Enum's Number
		''' 	[Out]	なし
		''' 	[Notes]	特になし
		''' -----------------------------------------------------------------------
		''' 	[History]
		''' 		[CoverStory]	2005/07/22(Fri) 
		''' -----------------------------------------------------------------------
		Public Shared Sub SetPrimaryKeys(ByRef table As System.Data.DataTable, ByVal tableindex As TBLIdx)
			' Records whether this method turned constraint checking off, so it re-enables only
			' what it disabled itself.
			Dim eConst As Boolean

			If Not (table.DataSet Is Nothing) Then
				If (table.DataSet.EnforceConstraints) Then
					'主キーを設定するときは一旦制約チェックをはずす
					table.DataSet.EnforceConstraints = False
					eConst = True
				End If
			End If

			' The key's column order follows ST2TableInfo.GetPrimaryKey. Rows.Find expects its
			' values in that same order.
			Dim PrimaryKeys As String() = ST2TableInfo.GetPrimaryKey(tableindex)
			Dim primarycount As Integer = CInt(PrimaryKeys.Length)
			Dim pagekey(primarycount - 1) As DataColumn
			Dim i As Integer = 0

			If PrimaryKeys.Length <= 0 Then
				If eConst Then table.DataSet.EnforceConstraints = True
				Return
			End If

			Debug.Write("Set PrimaryKey:")
			For Each column As String In PrimaryKeys
				Debug.Write("[" & column & "]")
				pagekey(i) = table.Columns(column)
				i += 1
			Next column
			Debug.WriteLine(" ")

			' Setting PrimaryKey adds a unique constraint and makes the key columns non-nullable.
			table.PrimaryKey = pagekey

			If Not (table.DataSet Is Nothing) Then
				' Re-enabling constraints checks every row, so duplicate or null key values raise
				' ConstraintException here.
				If eConst = True Then
					'制約チェックを制限した場合は主キーを設定してから元に戻す
					table.DataSet.EnforceConstraints = True
				End If
			End If
		End Sub

		''' -----------------------------------------------------------------------
		''' ResetPrimaryKeysメソッド
		''' 	[Name]	ResetPrimaryKeys
		''' 	[Meaning]	主キーのリセット
		''' 	[Detail]		
		''' -----------------------------------------------------------------------
		''' 	[In]	table     : System.Data.DataTable 
		''' 			column : System.Data.DataTable
		''' 	[Out]	なし
		''' 	[Notes]	特になし
		''' -----------------------------------------------------------------------
		''' 	[History]
		''' 		[CoverStory]	2005/08/17(Wed) 
		''' -----------------------------------------------------------------------
		Public Shared Sub ResetPrimaryKeys(ByRef table As System.Data.DataTable)

			If Not (IsNothing(table)) Then
				' Setting PrimaryKey set AllowDBNull to False on these columns, and clearing the
				' key does not undo that. Every key column ends nullable, even one that was
				' non-nullable before.
				For Each row As DataColumn In table.PrimaryKey
					'Be Sure At first use RejectChanges() method , After that using this Method
					'主キーのリセットの前には必ずRejectChanges を呼び出す事！！
					row.AllowDBNull = True
				Next

				' Removes the key's unique constraint, after which Rows.Find no longer works on
				' this table.
				table.PrimaryKey = Nothing
			End If

		End Sub
#End Region
    
#Region "Table"
		''' -----------------------------------------------------------------------
		''' IsTableメソッド
		''' 	[Name]	IsTable
		''' 	[Meaning]	表の有無チェック
		''' 	[Detail]		
		''' -----------------------------------------------------------------------
		''' 	[In]		DTbl System.Data.DataTable
		''' 	[Out]		Function: System.Boolean
		'''                Return True whith There is Any DataRow
		'''                Return false when nothing any DataRow or Nothing
		''' 	[Notes]	特になし
		''' -----------------------------------------------------------------------
		''' 	[History]
		''' 		[CoverStory]	2005/09/13(Wed) 
		''' -----------------------------------------------------------------------
		Public Shared Function IsTable(ByVal DTbl As System.Data.DataTable) As System.Boolean

			' Returns False for Nothing or for a table with no rows. Rows marked Deleted still
			' count toward Rows.Count.
			If (IsNothing(DTbl)) Then
				Return False
			End If

			If DTbl.Rows.Count = 0 Then
				Return False
			End If

			Return True

		End Function
    
		''' -----------------------------------------------------------------------
		''' CopyDataTableメソッド
		''' 	[Name]	CopyDataTable
		''' 	[Meaning]	DataTableの複製
		''' 	[Detail]　 テーブル名を変更して複製する
		''' -----------------------------------------------------------------------
		''' 	[In]	targetDataSet : System.Data.DataSet Copy元のDataSet
		'''    		TableName: string					Copy元のDataTable名
		'''    		newTableName: string					Copy先のDataTable名
		''' 	[Out]	Function: System.Data.DataTable	作成されたDataTB
		''' 	[Notes]	特になし
		''' -----------------------------------------------------------------------
		''' 	[History]
		''' 		[CoverStory]	2005/07/21(Thu)
		''' -----------------------------------------------------------------------
		Public Shared Function CopyDataTable(ByVal targetDataSet As System.Data.DataSet, _
												ByVal TableName As String, _
												ByVal newTableName As String) As System.Data.DataTable

			Try
				If IsNothing(targetDataSet) Then
					Return Nothing
				End If

				' The name indexer returns Nothing when no table has that name.
				Dim motoDataTB As System.Data.DataTable = targetDataSet.Tables(TableName)

				If IsNothing(motoDataTB) Then
					Return Nothing
				End If

				' Copy brings over the schema, the rows and their row states.
				Dim newTable As System.Data.DataTable = motoDataTB.Copy()
				' Adding fails if newTableName already exists in the DataSet. That failure, like
				' any other here, returns Nothing without logging.
				newTable.TableName = newTableName
				'コピーテーブルをデータセットに追加する
				targetDataSet.Tables.Add(newTable)

				Return newTable

			Catch ex As System.Exception
				Return Nothing
			End Try
		End Function

		''' -----------------------------------------------------------------------
		''' CopyDataTableメソッド
		''' 	[Name]	CopyDataTable
		''' 	[Meaning]	DataTableの複製
		''' 	[Detail]　 テーブル名を変更して複製する
		''' -----------------------------------------------------------------------
		''' 	[In]	motoDataTable : System.Data.DataTable Copy元のDataTB
		'''    		newTblName: string					Copy先のDataTable名
		''' 	[Out]	Function: System.Data.DataTable	作成されたDataTB
		''' 	[Notes]	特になし
		''' -----------------------------------------------------------------------
		''' 	[History]
		''' 		[CoverStory]	2005/08/16(Tue)
		''' -----------------------------------------------------------------------
		Public Shared Function CopyDataTable(ByVal motoDataTable As System.Data.DataTable, _
												ByVal newTblName As String) As System.Data.DataTable

			Dim newTable As System.Data.DataTable
			Try
				If IsNothing(motoDataTable) Then
					Return Nothing
				End If

				' A table that belongs to no DataSet fails on Add and returns Nothing.
				Dim targetDataSet As System.Data.DataSet = motoDataTable.DataSet
				newTable = motoDataTable.Copy()
				newTable.TableName = newTblName
				'コピーテーブルをデータセットに追加する
				targetDataSet.Tables.Add(newTable)

				Return newTable

			Catch ex As System.Exception
				Return Nothing
			End Try

		End Function

		''' -----------------------------------------------------------------------
		''' ChangeDataTableメソッド
		''' 	[Name]	ChangeDataTable
		''' 	[Meaning]	DataTable名の変更
		''' 	[Detail]	　 テーブル名の変更
		''' -----------------------------------------------------------------------
		''' 	[In]	targetDataSet : System.Data.DataSet Copy元のDataSet
		'''    		TableName: string					Copy元のDataTable名
		'''    		newTableName: string					Copy先のDataTable名
		''' 	[Out]	なし
		''' 	[Notes]	特になし
		''' -----------------------------------------------------------------------
		''' 	[History]
		''' 		[CoverStory]	2005/08/16(Tue)
		''' -----------------------------------------------------------------------
		Public Shared Sub ChangeDataTable(ByVal targetDataSet As System.Data.DataSet, _
												ByVal TableName As String, _
												ByVal newTableName As String)

			' Any other table with the new name is removed first, so the rename cannot collide.
			' CanRemove keeps this silent when no such table exists.
			Try
				'変更テーブルをデータセットに存在するならば（変更元そのものは除かない）
				If targetDataSet.Tables(newTableName) IsNot targetDataSet.Tables(TableName) Then RemoveDataTable(targetDataSet, newTableName)

				' A missing source name leaves targetTable as Nothing and throws on the rename.
				Dim targetTable As System.Data.DataTable = targetDataSet.Tables(TableName)
				targetTable.TableName = newTableName

			Catch ex As System.Exception
				Throw (ex)
			End Try

		End Sub

		''' -----------------------------------------------------------------------
		''' ChangeDataTableメソッド
		''' 	[Name]	ChangeDataTable
		''' 	[Meaning]	DataTable名の変更
		''' 	[Detail]　 テーブル名の返す
		''' -----------------------------------------------------------------------
		''' 	[In]	motoDataTable : System.Data.DataTable Copy元のDataTB
		'''    		newTableName: string					Copy先のDataTable名
		''' 	[Out]	なし
		''' 	[Notes]	特になし
		''' -----------------------------------------------------------------------
		''' 	[History]
		''' 		[CoverStory]	2005/08/16(Tue)
		''' -----------------------------------------------------------------------
		Public Shared Sub ChangeDataTable(ByVal motoDataTable As System.Data.DataTable, _
												 ByVal newTableName As String)

			Try
				' A table without a DataSet makes RemoveDataTable throw.
				Dim targetDataSet As System.Data.DataSet = motoDataTable.DataSet
				'変更テーブルをデータセットに存在するならば（変更元そのものは除かない）
				If targetDataSet.Tables(newTableName) IsNot motoDataTable Then RemoveDataTable(targetDataSet, newTableName)

				motoDataTable.TableName = newTableName

			Catch ex As System.Exception
				Throw (ex)
			End Try

		End Sub

		''' -----------------------------------------------------------------------
		''' RemoveDataTableメソッド
		''' 	[Name]	RemoveDataTable
		''' 	[Meaning]	DataTable削除
		''' 	[Detail]　 DataTableの削除
		''' -----------------------------------------------------------------------
		''' 	[In]	targetDataSet : System.Data.DataSet Copy元のDataSet
		'''    		TableName: string					Copy元のDataTable名
		''' 	[Out]	なし
		''' 	[Notes]	特になし
		''' -----------------------------------------------------------------------
		''' 	[History]
		''' 		[CoverStory]	2005/08/16(Tue)
		''' -----------------------------------------------------------------------
		Public Shared Sub RemoveDataTable(ByVal targetDataSet As System.Data.DataSet, ByVal TableName As String)

			' CanRemove is False for an absent table and for one still used by a relation or
			' foreign key. Both cases are skipped without error.
			Try
				'指定された名前のテーブルが存在するか・消っしても問題ないか？
				If targetDataSet.Tables.CanRemove(targetDataSet.Tables(TableName)) Then
					targetDataSet.Tables.Remove(TableName)
				End If

			Catch ex As System.Exception
				Throw (ex)
			End Try

		End Sub

		''' -----------------------------------------------------------------------
		''' RemoveDataTableメソッド
		''' 	[Name]	RemoveDataTable
		''' 	[Meaning]	DataTable削除
		''' 	[Detail]　 DataTableの削除
		''' -----------------------------------------------------------------------
		''' 	[In]	motoDataTable : System.Data.DataTable Copy元のDataTB
		''' 	[Out]	なし
		''' 	[Notes]	特になし
		''' -----------------------------------------------------------------------
		''' 	[History]
		''' 		[CoverStory]	2005/08/16(Tue)
		''' -----------------------------------------------------------------------
		Public Shared Sub RemoveDataTable(ByVal motoDataTable As System.Data.DataTable)

			Try
				' A table that belongs to no DataSet throws here.
				Dim targetDataSet As System.Data.DataSet = motoDataTable.DataSet

				'指定された名前のテーブルが存在するか・消っしても問題ないか？
				If targetDataSet.Tables.CanRemove(motoDataTable) Then
					targetDataSet.Tables.Remove(motoDataTable)
				End If

			Catch ex As System.Exception
				Throw (ex)
			End Try

		End Sub

		''' -----------------------------------------------------------------------
		''' CopyDataRowメソッド
		''' 	[Name]	CopyDataRow
		''' 	[Meaning]	DataRowの複製
		''' 	[Detail]　 DataRowの複製
		''' -----------------------------------------------------------------------
		''' 	[In]	drSource : System.Data.DataRow 	Copy元のDataRow
		''' 	[Out]	Function: System.Data.DataRow	作成されたDataRow
		''' 	[Notes]	特になし
		''' -----------------------------------------------------------------------
		''' 	[History]
		''' 		[CoverStory]	2005/08/16(Tue)
		''' -----------------------------------------------------------------------
		Public Shared Function CopyDataRow(ByVal drSource As System.Data.DataRow) As System.Data.DataRow

			' Stays Nothing for a Nothing row or for a row with no table.
			Dim newDataRow As System.Data.DataRow = Nothing

			Try
				If IsNothing(drSource) Then
					Exit Function
				End If

				'コピー元のデータテーブルがないと複製のデータテーブルが作れない
				If IsNothing(drSource.Table) Then
					Exit Function
				End If
				'新規行
				newDataRow = drSource.Table.NewRow()

				Dim cindx As Integer
				' NewRow gives a detached row with the source schema, and the caller must add it
				' to Rows. Current values are copied by position, which overwrites any
				' auto-increment value. A Deleted source row throws here.
				For cindx = 0 To drSource.ItemArray.Length - 1
					newDataRow.Item(cindx) = drSource.Item(cindx)
				Next

			Catch ex As System.Exception
				Throw ex
			End Try
			CopyDataRow = newDataRow
		End Function


		''' -----------------------------------------------------------------------
		''' CreateDataTableメソッド
		''' 	[Name]	CreateDataTable
		''' 	[Meaning]	DataTable作成(追加)
		''' 	[Detail]		
		''' -----------------------------------------------------------------------
		''' 	[In]	  	db			: DBAccess
		'''            	dSet		: DataSet
		'''            	tableName	: DataTableName
		'''    		sqlString 	: String                   		SQL文
		''' 	[Out]	なし
		''' 	[Notes]	特になし
		''' -----------------------------------------------------------------------
		''' 	[History]
		''' 		[CoverStory]	2005/08/02(Tue)
		''' -----------------------------------------------------------------------
		Public Shared Sub CreateDataTable(ByVal db As ST2DBAccess, _
											ByVal dSet As DataSet, _
											ByVal tableName As String, _
											ByVal sqlString As String)
			Dim da As ST2DataAdapter
			' The connection is opened inside the Try and closed in Finally on every exit,
			' including failure.
			Try
				'オープン
				db.CnOpen()
				da = db.CreateDataAdapter(sqlString)
				db.Fill(dSet, tableName, da, -1, -1)

				da = Nothing
			Catch ex As System.Exception
				Throw ex
			Finally
				'クローズ
				db.CnClose()
				'解放
				da = Nothing
			End Try
		End Sub

		''' -----------------------------------------------------------------------
		''' ClearDataTableメソッド
		''' 	[Name]	ClearDataTable
		''' 	[Meaning]	DataTable初期化
		''' 	[Detail]	テーブルデータの未設定化
		''' -----------------------------------------------------------------------
		''' 	[In]		dSet	 : System.Data.DataSet	DataSet
		'''    		 	tname  : string						クリアするテーブル名
		''' 	[Out]		なし
		'''   	[Notes]	クリア対象のテーブルが存在しない場合、エラーとならず処理を抜ける
		''' -----------------------------------------------------------------------
		''' 	[History]
		''' 		[CoverStory]	2005/08/01(Mon)
		''' -----------------------------------------------------------------------
		Public Shared Sub ClearDataTable(ByVal dSet As System.Data.DataSet, ByVal tname As String)

			Try
				' A Nothing DataSet throws, while a missing table is skipped.
				If (dSet.Tables(tname) Is Nothing) Then
					Exit Sub
				End If
				' Clear removes rows outright instead of marking them Deleted, so a later adapter
				' update will not delete them in the database.
				dSet.Tables(tname).Clear()
			Catch ex As System.Exception
				Throw ex
			End Try

		End Sub
		
#End Region
		


	End Class


End Namespace
