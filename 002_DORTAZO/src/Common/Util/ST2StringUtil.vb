Option Strict Off
Option Explicit On 
Imports System.Text

Namespace Common.Util

#Region " 文字列ユーティリティクラス "
	Public Class ST2StringUtil

		''' <summary>
		''' Nothing and DBNull both become "". Other values are converted to String by late binding,
		''' because Option Strict is Off.
		''' </summary>
		Public Shared Function ConvNullValueToString(ByVal inDat As Object) As String
			If inDat Is Nothing Then
				Return ""
			ElseIf System.Convert.IsDBNull(inDat) Then
				Return ""
			Else
				Return (inDat)
			End If

		End Function

		''' <summary>
		''' Nothing, DBNull and "" all become DBNull.Value. This is the reverse of
		''' ConvNullValueToString.
		''' </summary>
		Public Shared Function ConvStringToNullValue(ByVal inDat As Object) As Object
			If inDat Is Nothing Then
				Return DBNull.Value
			ElseIf System.Convert.IsDBNull(inDat) Then
				Return DBNull.Value
			ElseIf inDat = String.Empty Then
				Return DBNull.Value
			Else
				Return inDat
			End If
		End Function

		Public Function ConvNumToString(ByVal indat As Integer) As String
			Return indat.ToString
		End Function

		'''	<summary>
		'''	数値を文字列に変換する関数です
		'''	</summary>
		'''	<param	name="indat">変換する数値</param>
		'''	<param	name="kbn">数値文字列の形式区分</param>
		Public Function ConvNumToString(ByVal indat As Double, ByVal kbn As Short) As String
		End Function

		''' <summary>
		''' 文字列のﾃﾞｰﾀ長取得します
		''' </summary>
		''' <param name="inDat">ﾃﾞｰﾀ長を取得したい文字列</param>
		''' <returns>ﾃﾞｰﾀ長</returns>
		Public Shared Function GetLength(ByVal inDat As String) As Integer
			Return inDat.Length
		End Function

		''' <summary>
		''' 文字列のバイト数を取得します
		''' </summary>
		''' <param name="inDat">バイト数を取得したい文字列</param>
		''' <returns>バイト数</returns>
		Public Shared Function GetByte(ByVal inDat As String) As Integer

			'文字列のバイト数を取得する変数
			Dim lngByte As Integer = 0

			'エンコードオブジェクト
			Dim enc As System.Text.Encoding

			' In Shift_JIS, half-width characters take 1 byte and full-width characters take 2.
			' For example, "Aあ" gives 3.
			enc = System.Text.Encoding.GetEncoding("Shift_JIS")

			'バイト数を取得する
			lngByte = enc.GetByteCount(inDat)

			Return lngByte

		End Function

		''' <summary>
		''' 文字列を指定バイト数で分割します(区切り文字なし)
		''' </summary>
		''' <param name="StringData">分割するデータ</param>
		''' <param name="SplitByte">分割するバイト数</param>
		''' <returns>分割した文字列</returns>
		Public Overloads Shared Function GetSplitByteString(ByVal StringData As String, ByVal SplitByte As Integer) As String()
			Dim intCount As Integer
			Dim sb As New StringBuilder
			Dim enc As System.Text.Encoding
			Dim lngByte As Integer
			' A Nothing argument throws here. An empty string returns one element holding "".
			Dim strChar(StringData.Length - 1) As String
			Dim strReturnValue() As String
			Dim i As Integer
			Dim j As Integer

			'1文字ずつ配列に格納する
			For i = 0 To StringData.Length - 1
				strChar(i) = StringData.Substring(i, 1)
			Next

			enc = System.Text.Encoding.GetEncoding("Shift_JIS")

			intCount = 0

			For j = 0 To StringData.Length - 1
				sb.Append(strChar(j))

				' The test adds the next character to the buffer, so a piece is closed before that
				' character would pass SplitByte. For example, "あいう" with SplitByte 4 gives
				' {"あい","う"}.
				If j + 1 > StringData.Length - 1 Then
					lngByte = enc.GetByteCount(sb.ToString())
				Else
					lngByte = enc.GetByteCount(sb.ToString() & strChar(j + 1))
				End If

				'指定バイト数を超える場合は分割する
				If lngByte > SplitByte Then
					ReDim Preserve strReturnValue(intCount)
					strReturnValue(intCount) = sb.ToString()
					sb = Nothing
					sb = New StringBuilder
					intCount = intCount + 1
				End If
			Next

			' Whatever is left in the buffer becomes the last element, even when it is empty.
			ReDim Preserve strReturnValue(intCount)
			strReturnValue(intCount) = sb.ToString()

			Return strReturnValue
		End Function

		''' <summary>
		''' 半角のみかを判定します。
		''' </summary>
		''' <param name="inDat">チェックする値</param>
		''' <returns>半角のみであればTrue それ以外であればFalseを返す。</returns>
		Public Shared Function IsSingleByteString(ByVal inDat As String) As Boolean
			Dim lngByte As Integer = 0
			Dim enc As System.Text.Encoding
			enc = System.Text.Encoding.GetEncoding("Shift_JIS")

			lngByte = enc.GetByteCount(inDat)

			' The byte count equals the character count only when every character is 1 byte in
			' Shift_JIS. An empty string returns True.
			Return lngByte.Equals(inDat.Length)
		End Function

		''' <summary>
		''' 全角のみかを判定します。
		''' </summary>
		''' <param name="inDat">チェックする値</param>
		''' <returns>全角のみであればTrue それ以外であればFalseを返す。</returns>
		Public Shared Function IsDoubleByteString(ByVal inDat As String) As Boolean
			Dim enc As System.Text.Encoding
			enc = System.Text.Encoding.GetEncoding("Shift_JIS")
			' True only when the bytes are exactly twice the characters. An empty string returns
			' True.
			Return enc.GetByteCount(inDat).Equals(inDat.Length * 2)
		End Function

	End Class
#End Region

#Region " 数字系文字列ユーティリティクラス "
	Public Class ST2NumUtil

		''' <summary>
		''' 文字列を整数に変換する
		''' </summary>
		''' <returns>文字列を変換した整数</returns>
		Public Shared Function ConvStringToInt(ByVal inDat As String) As Integer
			Return CInt(inDat)
		End Function

		''' <summary>
		''' 数値のデータ長さを返す関数です.
		''' </summary>
		''' <param	name="inDat">数値データ</param>
		''' <returns>データ長</returns>
		Public Shared Function GetLength(ByVal inDat As Integer) As Integer
			' A minus sign is counted, so -123 gives 4.
			Return inDat.ToString.Length
		End Function

		''' <summary>
		'''文字列のバイト数を取得する関数です.
		''' </summary>
		'''	<param	name="inDat">文字列</param>
		'''	<returns>バイト数</returns>
		Public Shared Function GetByte(ByVal inDat As String) As Integer
			Return ST2StringUtil.GetByte(inDat)
		End Function

		''' <summary>
		''' 数値が指定した範囲内かを返す関数です.
		''' </summary>
		'''	<param	name="invalue">数値データ</param>
		'''	<param	name="minvalue">値の下限</param>
		'''	<param	name="maxvalue">値の上限</param>
		'''	<returns>
		''' true: 範囲内
		''' false: 範囲外
		'''	</returns>
		Public Overloads Shared Function CheckRange(ByVal invalue As Integer, ByVal minvalue As Integer, ByVal maxvalue As Integer) As Boolean
			Dim blnReturnValue As Boolean

			' Both bounds are inclusive. When minvalue is greater than maxvalue, the result is
			' always False.
			If minvalue <= invalue And invalue <= maxvalue Then
				blnReturnValue = True
			End If

			Return blnReturnValue
		End Function

		Public Overloads Shared Function CheckRange(ByVal invalue As Integer, ByVal minvalue As Integer, ByVal maxvalue As Integer, ByVal highvalue As Integer) As Boolean
			' highvalue is accepted even when it is outside the range. For example, range 1–12
			' with highvalue 99 accepts 99.
			If highvalue = invalue Then Return True
			'定数と等しい場合は範囲内
			Return CheckRange(invalue, minvalue, maxvalue)
		End Function

		''' <summary>
		''' 初期値と終了値がその関係として正しいかを返す関数です.
		''' </summary>
		'''	<param	name="fromValue">初期値</param>
		'''	<param	name="toValue">終了値</param>
		'''	<returns>
		''' true: 正
		''' false: 逆
		'''	</returns>
		Public Overloads Shared Function CheckRange(ByVal fromValue As Integer, ByVal toValue As Integer) As Boolean
			Dim blnReturnValue As Boolean

			' Equal values count as the correct order.
			If fromValue <= toValue Then
				blnReturnValue = True
			End If

			Return blnReturnValue
		End Function

		 ''' <summary>
		 ''' 桁数判定処理
		 ''' </summary>
		 ''' <param name="NumAmt">チェック項目</param>
		 ''' <param name="intPos">チェック項目整数部指定Byte</param>
		 ''' <param name="intNeg">チェック項目小数部指定Byte</param>
		 ''' <returns>True(整数部・小数部正常)/False(整数部・小数部超過)</returns>
		Public Shared Function GetNumberOfLengthInfo(ByVal NumAmt As String, ByRef intPos As Integer, ByRef intNeg As Integer) As Boolean
			Dim intPoint As Integer			'小数点位置

			Dim blnReturnValue As Boolean = False
			' Digit counts are returned through intPos and intNeg, and no limit is checked here.
			' The result is True unless an exception occurs, for example when NumAmt is Nothing.
			Try
				'カンマ除去
				NumAmt = NumAmt.Replace(",", "")
				'小数点検索
				intPoint = NumAmt.IndexOf(".")

				'小数点が検出されない場合
				If intPoint = -1 Then
					If NumAmt.IndexOf("-") >= 0 Then
						' A minus sign is not counted, with or without a decimal point. For example,
						' "-1,234" gives intPos 4 and intNeg 0, and "12.50" gives 2 and 2.
						intPos = NumAmt.Length - 1
					Else
						intPos = NumAmt.Length
					End If
					intNeg = 0
				Else
					'小数点が検出された場合
					'小数点より左の桁数
					intPos = NumAmt.Substring(0, intPoint).Replace("-", "").Length
					'小数点より右の桁数
					NumAmt = NumAmt.Substring(intPoint + 1)
					intNeg = NumAmt.Length
				End If
			Catch ex As System.Exception
				ST2Message2.Show(ex.Message, "16", "")
				Return False
			End Try

			'結果を返す
			Return True
		End Function
	End Class
#End Region

End Namespace
