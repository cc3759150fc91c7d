' Decides what a user may do on a form by looking up the user's role in the MUSR user master and
' then the SMNU menu-control row for that role and program ID. GetFormAuthorityRow fetches that
' row once, and the Is* checks then read its UPD_CTL_FLG and REF_CTL_FLG flags, so callers fetch
' first and pass the row in. Each query opens its own connection and closes it in Finally. Errors
' are logged and swallowed, so callers get an empty string or Nothing instead of an exception.
Option Strict Off
Option Explicit On 

Imports System.Text
Imports System.Diagnostics

Imports DORTAZO.Common.Util
Imports DORTAZO.Database
Namespace Common

	Public Class ST2AuthorityManager

		''' <summary>
		''' Every member is Shared, so the constructor keeps nothing, including its argument.
		''' </summary>
		Public Sub New(ByVal AutoNoKbn As String)

		End Sub

#Region " 定数 "

		''' <summary>
		''' ユーザマスタ
		''' </summary>
		Public Const TBL_USR_KANRI As String = "MUSR"

		''' <summary>
		''' ユーザー権限ファイル
		''' </summary>
		Public Const TBL_USR_KENGEN As String = "SROL"

		''' <summary>
		''' メニュー制御マスタ
		''' </summary>
		Public Const TBL_MENU_CONTROL As String = "SMNU"

#End Region

		''' <summary>
		''' ユーザー権限IDを取得します
		''' </summary>
		''' <param name="strUSR_ID_CD">対象のユーザーコード</param>
		''' <returns>取得したユーザー権限ID(ROL_ID_KBN)</returns>
		Public Shared Function GetUserAuthorityID(ByVal strUSR_ID_CD As Object) As String

			Dim DB As New ST2DBAccess()

			' Returned as is when the query throws, because the exception is only logged.
			Dim strClassField As String = ""

			Try
				DB.CnOpen()
				Dim strSQL As String = " SELECT "
				strSQL &= "     ROL_ID_KBN"
				strSQL &= " FROM "
				strSQL &= "     " & TBL_USR_KANRI
				strSQL &= " WHERE "
				' Single quotes are doubled so the ID stays inside the SQL literal, e.g. a'b
				' becomes 'a''b'; appending an empty string turns Nothing into an empty ID.
				strSQL &= "     USR_ID_CD = '" & Replace(strUSR_ID_CD & "", "'", "''") & "'"

				Dim cmd As ST2Command = DB.CreateCommand(strSQL)
				strClassField = DB.ExecuteScalar(cmd)
			Catch ex As System.Exception
				ST2ErrorManager.WriteLog(ex)
			Finally
				DB.CnClose()
			End Try

			Return strClassField

		End Function


		''' <summary>
		''' 指定されたフォームの権限情報を含んだＤａｔａＲｏｗを返します。
		''' </summary>
		''' <param name="strUSR_ID_CD">対象のユーザーID</param>
		''' <param name="strFormTypeID">対象のフォームID</param>
		''' <returns>対象のフォームの権限情報を含んだデータロー</returns>
		Public Shared Function GetFormAuthorityRow(ByVal strUSR_ID_CD As String, ByVal strFormTypeID As String) As DataRow

			Dim DB As New ST2DBAccess()

			Dim da As ST2DataAdapter
			Dim dt As New DataTable()
			' Stays Nothing when no row matches or the query fails.
			Dim drReturn As DataRow = Nothing

			Try
				DB.CnOpen()

				Dim sbAuthoritySQL As New StringBuilder

				sbAuthoritySQL.Append(" SELECT " & vbCr)
				sbAuthoritySQL.Append("     * " & vbCr)
				sbAuthoritySQL.Append(" FROM " & vbCr)
				sbAuthoritySQL.Append(" SMNU A" & vbCr)
				sbAuthoritySQL.Append("     INNER JOIN" & vbCr)
				sbAuthoritySQL.Append("         (SELECT " & vbCr)
				sbAuthoritySQL.Append("              ROL_ID_KBN " & vbCr)
				sbAuthoritySQL.Append("          FROM " & vbCr)
				sbAuthoritySQL.Append("              MUSR" & vbCr)
				sbAuthoritySQL.Append("          WHERE ")
				sbAuthoritySQL.Append("              USR_ID_CD = '" & Replace(strUSR_ID_CD, "'", "''") & "'" & vbCr)
				sbAuthoritySQL.Append("         ) B" & vbCr)
				' The subquery yields the user's role, so the join keeps only menu-control rows
				' for that role, and the outer WHERE narrows them to the requested program.
				sbAuthoritySQL.Append("     ON A.ROL_ID_KBN = B.ROL_ID_KBN" & vbCr)
				sbAuthoritySQL.Append(" WHERE " & vbCr)
				sbAuthoritySQL.Append("     PRG_ID_CD = '" & Replace(strFormTypeID, "'", "''") & "'" & vbCr)
				Debug.WriteLine(sbAuthoritySQL.ToString())

				da = DB.CreateDataAdapter(sbAuthoritySQL.ToString())
				Dim intCount As Integer = DB.Fill(dt, da)

				' Only the first matching row is returned, copied out of the table.
				If intCount > 0 Then
					drReturn = ST2DBUtil.CopyDataRow(dt.Rows(0))
				End If

			Catch ex As System.Exception
				ST2ErrorManager.WriteLog(ex)
			Finally
				DB.CnClose()
			End Try

			Return drReturn
		End Function


		''' <summary>
		''' 指定されたデータローが変更可能かを返します。
		''' </summary>
		''' <param name="drFormAuthorityRow">権限情報格納データロー</param>
		''' <returns>adIsModifyAbleの値(ブール値)</returns>
		''' <remarks>GetFormAuthorityRowで取得した</remarks>
		Public Shared Function IsModifyAbleForm(ByVal drFormAuthorityRow As DataRow) As Boolean

			Dim blnReturnValue As Boolean = False

			'引数のデータローがNothingの場合
			'False(更新不可)を返す
			If IsNothing(drFormAuthorityRow) = True Then Return False

			' A Nothing or DBNull flag becomes an empty string and so counts as not allowed; e.g.
			' " 1" trims to "1" and gives True, while "0" gives False.
			If ST2StringUtil.ConvNullValueToString(drFormAuthorityRow.Item("UPD_CTL_FLG")).Trim = "1" Then
				blnReturnValue = True
			End If

			Return blnReturnValue

		End Function


		''' <summary>
		''' 指定されたデータローが参照可能かを返します。
		''' </summary>
		''' <param name="drFormAuthorityRow">権限情報格納データロー</param>
		''' <returns>adIsRefAbleの値(ブール値)</returns>
		''' <remarks>GetFormAuthorityRowで取得した</remarks>
		Public Shared Function IsRefAbleForm(ByVal drFormAuthorityRow As DataRow) As Boolean

			Dim blnReturnValue As Boolean = False

			'引数のデータローがNothingの場合
			' False(更新不可)を返す
			If IsNothing(drFormAuthorityRow) = True Then Return False

			If ST2StringUtil.ConvNullValueToString(drFormAuthorityRow.Item("REF_CTL_FLG")).Trim = "1" Then
				blnReturnValue = True
			End If

			Return blnReturnValue

		End Function

		''' <summary>
		''' 指定されたデータローが使用可能かを返します。
		''' </summary>
		''' <param name="drFormAuthorityRow">権限情報格納データロー</param>
		''' <returns>True or False</returns>
		''' <remarks>GetFormAuthorityRowで取得した</remarks>
		Public Shared Function IsUseableForm(ByVal drFormAuthorityRow As DataRow) As Boolean

			Dim blnReturnValue As Boolean = False

			'引数のデータローがNothingの場合
			'False(更新不可)を返す
			If IsNothing(drFormAuthorityRow) = True Then Return False

			'更新可能の場合
			If IsModifyAbleForm(drFormAuthorityRow) = True Then
				blnReturnValue = True
			End If

			If IsRefAbleForm(drFormAuthorityRow) = True Then
				blnReturnValue = True
			End If

			Return blnReturnValue

		End Function


	End Class

End Namespace
