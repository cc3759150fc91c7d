' Issues formatted sequence numbers from the MATN control table row whose ATN_ID_CD equals the key
' passed to the constructor. Each number is the ATN_PRE_VAL prefix followed by the counter,
' zero-padded to ATN_DGT_QTY digits. The GetTemporaryNo pair only reads the stored ATN_ACQ_NO and
' returns the next value or next several values, so repeated calls keep returning the same
' numbers. The GetPermanentNo pair computes the same values and then writes the last one issued
' back to ATN_ACQ_NO, so later calls move past it. All four share GetSelectSQL, GetFormatNo and
' one error path: a DbException passes through unchanged, while any other exception is logged,
' shown as message SYS012 and replaced by a new DbException.
Option Explicit On

Imports System.Text
Imports DORTAZO.Database
Imports DORTAZO.Exception
Imports DORTAZO.Common.Util

Namespace Common
	''' -----------------------------------------------------------------------
	''' AutoNoManagerクラス
	''' 	[Name]	ST2AutoNoManager
	''' 	[Detail]	自動採番
	''' -----------------------------------------------------------------------
	''' 	[Notes]	特になし
	''' -----------------------------------------------------------------------
	''' 	[History]
	''' 		[CoverStory]	2005/06/23(Thu)
	''' -----------------------------------------------------------------------
	Public Class ST2AutoNoManager
		''' <summary>
		''' Key matched against ATN_ID_CD in both generated SQL statements; it is set by the
		''' constructor.
		''' </summary>
		Protected NoKbn As String
		Protected RC As Short

		''' -----------------------------------------------------------------------
		''' Constructor
		''' -----------------------------------------------------------------------
		Sub New(ByVal AutoNoKbn As String)
			NoKbn = AutoNoKbn
		End Sub

#Region "仮番号採番"
		''' -----------------------------------------------------------------------
		'''  GetTemporaryNoメソッド
		'''  	[Name]			GetTemporaryNo
		'''  	[Meaning]		内部処理仮採番
		'''  	[Detail]		コントロールマスタから内部処理用の仮番号を採番する
		''' -----------------------------------------------------------------------
		'''  	[In] 				ICCommand :DB クラス 
		'''  	[Out]		Function:　string (仮番号値)
		'''  	[Notes]			
		''' -----------------------------------------------------------------------
		''' 	[History]
		''' 		[CoverStory]	2005/06/23(Thu)
		''' -----------------------------------------------------------------------
		Public Function GetTemporaryNo(ByVal dbAccess As ST2DBAccess) As String
			' Stays empty when no control row matches, so the caller gets an empty string rather
			' than an exception in that case.
			Dim TempNo As String = ""

			Try
				Dim cm As ST2Command = dbAccess.CreateCommand(GetSelectSQL)
				Dim dr As IDataReader = dbAccess.ExecuteReader(cm, CommandBehavior.Default)
				' Only the first row is used, and the counter is read but never written here, so
				' the number returned is not reserved.
				If (dr.Read()) Then
					' Example: prefix "A", ATN_DGT_QTY 5 and ATN_ACQ_NO 41 give "A00042".
					TempNo = GetFormatNo(ST2StringUtil.ConvNullValueToString(dr("ATN_PRE_VAL")), CInt(dr("ATN_DGT_QTY")), CDec(dr("ATN_ACQ_NO") + 1))
				End If
				dr.Close()
			Catch dbe As DbException
				' Database errors are passed up as they are; only other failures are logged and
				' shown to the user first.
				Throw (dbe)
			Catch ex As System.Exception
				ST2ErrorManager.WriteLog(ex)
				' The second optional parameter carries the exception's type and message, so that
				' text is placed between MSG3 and MSG4 of the SYS012 definition.
				ST2Message2.Show("SYS012", "", ST2ErrorManager.GetErrorInfo(ex))
				' The temporary-number overloads raise DB-00505, and the GetPermanentNo overloads
				' raise DB-00503.
				Throw New DbException("DB-00505")
			End Try

			GetTemporaryNo = TempNo

		End Function

		''' -----------------------------------------------------------------------
		'''  GetTemporaryNoメソッド
		'''  	[Name]			GetTemporaryNo
		'''  	[Meaning]		内部処理仮採番
		'''  	[Detail]		コントロールマスタから内部処理用の仮番号を採番する(複数対応)
		''' -----------------------------------------------------------------------
		'''  	[In] 				ICCommand :DB クラス 
		'''  					   リストサイズ
		'''  	[Out]		Function:　string (仮番号値)
		'''  	[Notes]			
		''' -----------------------------------------------------------------------
		''' 	[History]
		''' 		[CoverStory]	2005/08/2(Tue)
		''' -----------------------------------------------------------------------
		Public Function GetTemporaryNo(ByVal dbAccess As ST2DBAccess, ByVal NoIdx As Integer) As String()
			Dim retTempNoArray() As String

			' A count of zero returns Nothing, not an empty array, and no query is run.
			If (NoIdx = 0) Then
				Return retTempNoArray
			End If
			' An upper bound of NoIdx - 1 gives exactly NoIdx slots; if no control row is found,
			' every slot stays Nothing.
			ReDim retTempNoArray(NoIdx - 1)

			Try
				Dim cm As ST2Command = dbAccess.CreateCommand(GetSelectSQL)
				Dim dr As IDataReader = dbAccess.ExecuteReader(cm, CommandBehavior.Default)

				Dim ACQ_NO As Decimal
				Dim NewNo As Decimal
				Dim i As Integer
				If (dr.Read()) Then
					'採番番号
					ACQ_NO = CType(dr("ATN_ACQ_NO"), Decimal)
					'リストサイズ
					For i = 0 To (NoIdx - 1)
						'加算分
						NewNo = ACQ_NO + i + 1D
						' Example: ATN_ACQ_NO 41 with NoIdx 3 fills the slots with 42, 43 and 44,
						' each formatted with the same prefix and width.
						retTempNoArray(i) = GetFormatNo(ST2StringUtil.ConvNullValueToString(dr("ATN_PRE_VAL")), CInt(dr("ATN_DGT_QTY")), NewNo)
					Next i
				End If
				dr.Close()
			Catch dbe As DbException
				Throw (dbe)
			Catch ex As System.Exception
				ST2ErrorManager.WriteLog(ex)
				ST2Message2.Show("SYS012", "", ST2ErrorManager.GetErrorInfo(ex))
				Throw New DbException("DB-00505")
			End Try

			Return retTempNoArray

		End Function

#End Region

#Region "本番採番"
		''' -----------------------------------------------------------------------
		'''  GetPermanentNoメソッド
		'''  	[Name]			GetPermanentNo
		'''  	[Meaning]		DB登録可能番号採番
		'''  	[Detail]		コントロールマスタからDB登録可能な本番番号を採番する	
		''' -----------------------------------------------------------------------
		'''  	[In] 				ICCommand :DB クラス 
		'''  	[Out]		Function:　string (本番番号値)
		'''  	[Notes]			
		''' -----------------------------------------------------------------------
		''' 	[History]
		''' 		[CoverStory]	2005/06/23(Thu)
		''' -----------------------------------------------------------------------
		Public Function GetPermanentNo(ByVal dbAccess As ST2DBAccess) As String
			' Stays empty when no control row matches.
			Dim PermanentNo As String = ""
			Dim ACQ_NO As Decimal

			Dim UpdCm As ST2Command
			Try
				'SELECT文の発行
				Dim SelCm As ST2Command = dbAccess.CreateCommand(GetSelectSQL)
				Dim dr As IDataReader = dbAccess.ExecuteReader(SelCm, CommandBehavior.Default)
				'採番取得
				If (dr.Read()) Then
					' The next value is one past the stored counter; it is both returned and
					' written back below.
					ACQ_NO = CDec(dr("ATN_ACQ_NO") + 1)
					PermanentNo = GetFormatNo(ST2StringUtil.ConvNullValueToString(dr("ATN_PRE_VAL")), CInt(dr("ATN_DGT_QTY")), ACQ_NO)
				End If
				dr.Close()
				'UPDATE文の発行
				UpdCm = dbAccess.CreateCommand(GetUpdateSQL(CType(ACQ_NO, Integer)))
				' Storing the issued value as the new ATN_ACQ_NO is what reserves it, so the next
				' call starts from that value plus one; the value is converted to Integer for the
				' SQL text.
				UpdCm.ExecuteNonQuery()
			Catch dbe As DbException
				Throw (dbe)
			Catch ex As System.Exception
				ST2ErrorManager.WriteLog(ex)
				ST2Message2.Show("SYS012", "", ST2ErrorManager.GetErrorInfo(ex))
				Throw New DbException("DB-00503")
			End Try

			Return PermanentNo

		End Function


		''' -----------------------------------------------------------------------
		'''  GetPermanentNoメソッド
		'''  	[Name]			GetPermanentNo
		'''  	[Meaning]		DB登録可能番号採番
		'''  	[Detail]		コントロールマスタからDB登録可能な本番番号を採番する	(複数対応)
		''' -----------------------------------------------------------------------
		'''  	[In] 				ICCommand :DB クラス 
		'''  					   リストサイズ
		'''  	[Out]		Function:　string (本番番号値)
		'''  	[Notes]			
		''' -----------------------------------------------------------------------
		''' 	[History]
		''' 		[CoverStory]	2005/08/2(Tue)
		''' -----------------------------------------------------------------------
		Public Function GetPermanentNo(ByVal dbAccess As ST2DBAccess, ByVal NoIdx As Integer) As String()
			' Returned as Nothing when NoIdx is 0.
			Dim PermanentNoArray() As String			'返り値
			Dim ACQ_NO As Decimal						'DB上採番済み数値
			' After the loop this holds the last value generated, and that value becomes the
			' stored counter.
			Dim NewACQ_NO As Decimal					'採番する数値
			Dim UpdCm As ST2Command						'DB発行制御クラス

			If (NoIdx = 0) Then
				Return PermanentNoArray
			End If
			ReDim PermanentNoArray(NoIdx - 1)

			Try
				'SELECT文の発行
				Dim SelCm As ST2Command = dbAccess.CreateCommand(GetSelectSQL)
				Dim dr As IDataReader = dbAccess.ExecuteReader(SelCm, CommandBehavior.Default)

				Dim i As Integer
				If (dr.Read()) Then
					'採番番号
					ACQ_NO = CType(dr("ATN_ACQ_NO"), Decimal)
					'リストサイズ
					For i = 0 To (NoIdx - 1)
						'加算分
						NewACQ_NO = ACQ_NO + i + 1D
						' Same sequence as the temporary overload: stored 41 with NoIdx 3 yields
						' 42, 43 and 44.
						PermanentNoArray(i) = GetFormatNo(ST2StringUtil.ConvNullValueToString(dr("ATN_PRE_VAL")), CInt(dr("ATN_DGT_QTY")), NewACQ_NO)
					Next i
				End If
				dr.Close()

				'UPDATE文の発行
				UpdCm = dbAccess.CreateCommand(GetUpdateSQL(CType(NewACQ_NO, Integer)))
				' Stores the highest number just issued, so in the example 44 is written and the
				' whole block from 42 to 44 is reserved by one update.
				dbAccess.ExecuteNonQuery(UpdCm)

			Catch dbe As DbException
				Throw (dbe)
			Catch ex As System.Exception
				ST2ErrorManager.WriteLog(ex)
				ST2Message2.Show("SYS012", "", ST2ErrorManager.GetErrorInfo(ex))
				Throw New DbException("DB-00503")
			End Try

			Return PermanentNoArray

		End Function

#End Region

#Region "SQL文・番号　作成"
		''' -----------------------------------------------------------------------
		'''  GetSelectSQLメソッド
		'''  	[Name]		GetSelectSQL
		'''  	[Meaning]	コントロールマスタ取得SQL文作成
		'''  	[Detail]		
		''' -----------------------------------------------------------------------
		'''  	[In]		Function:　string (採番値)
		'''  	[Notes]		SQL文にて取得
		''' -----------------------------------------------------------------------
		''' 	[History]
		''' 		[CoverStory]	2005/06/23(Thu)
		''' -----------------------------------------------------------------------
		Protected Function GetSelectSQL()
			Dim sql As New StringBuilder

			sql.Append("SELECT ATN_PRE_VAL,")
			sql.Append("ATN_DGT_QTY,ATN_ACQ_NO ")
			sql.Append("FROM MATN ")
			' Single quotes in the key are doubled so that the key stays inside the SQL string
			' literal.
			sql.Append("WHERE ATN_ID_CD = '" & Replace(NoKbn, "'", "''") & "'")

			Return sql.ToString

		End Function

		''' -----------------------------------------------------------------------
		'''  GetUpdateSQLメソッド
		'''  	[Name]		GetUpdateSQL
		'''  	[Meaning]	UPDATE文作成
		'''  	[Detail]	指定された採番区分行を更新するSQL文を組み立てる
		''' -----------------------------------------------------------------------
		'''  	[In]		Function:　string (採番値)
		'''  	[Notes]		SQL文にて更新
		''' -----------------------------------------------------------------------
		''' 	[History]
		''' 		[CoverStory]	2005/06/23(Thu)
		''' -----------------------------------------------------------------------
		Protected Function GetUpdateSQL(ByVal inACQ_NO As Integer)
			Dim sql As New StringBuilder

			sql.Append("UPDATE MATN ")
			' The counter is embedded as an integer literal, not as a quoted string.
			sql.Append("SET ATN_ACQ_NO = " & inACQ_NO & " ")
			sql.Append("WHERE ATN_ID_CD = '" & Replace(NoKbn, "'", "''") & "'")

			Return sql.ToString

		End Function

		''' -----------------------------------------------------------------------
		'''  GetFormatNoメソッド
		'''  	[Name]		GetFormatNo
		'''  	[Meaning]	採番値設定
		'''  	[Detail]	設定された情報をマスク文字を追加し、採番値を作成する
		''' -----------------------------------------------------------------------
		'''  	[In]		Prefix		接頭文字列
		'''  				getKeta		桁数（＝出力数)
		'''  				newNo		新採番値
		'''  	[Out]		Function:　string (採番値)
		'''  	[Notes]		指定された採取　
		''' -----------------------------------------------------------------------
		''' 	[History]
		''' 		[CoverStory]	2005/06/23(Thu)
		''' -----------------------------------------------------------------------
		Protected Function GetFormatNo(ByVal prefix As String, ByVal keta As Integer, ByVal newNo As Decimal)

			'0paddingするための0を必要な桁数分生成する
			Dim zero As String = New String("0"c, keta)
			'接頭文字列と新採番を結合して最終的な採番を作成する
			Dim retNo As String = prefix & Format(newNo, zero)

			' Format pads with zeros up to keta digits but never truncates: keta 3 with newNo 7
			' gives "007", while newNo 1234 gives "1234"; a negative keta makes the String
			' constructor throw.
			Return retNo

		End Function

#End Region

	End Class

End Namespace
