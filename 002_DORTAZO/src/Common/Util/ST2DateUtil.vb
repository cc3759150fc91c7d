' Converts and compares date strings in yyyymmdd and yyyy/mm/dd form, shifts dates by years,
' months or days, finds month ends, and converts between Gregorian and Japanese era dates. Most
' string helpers read fields at fixed character positions, so input must already be in one of
' these layouts. Parsing goes through ConvDateToString, which returns the default DateTime rather
' than throwing on bad input. The era functions use a ja-JP culture with JapaneseCalendar: they
' either format with WarekiFormat and slice the result, or build such a string and parse it back.
' The sentinel DATE_HIGHVALUE counts as valid and sorts after every date.
Namespace Common.Util

    Public Class ST2DateUtil

        ''' <summary>
        ''' Sentinel date: IsDateString accepts it in slashed or eight-digit form, and CompareDateTo
        ''' orders it after every real date.
        ''' </summary>
        Public Const DATE_HIGHVALUE As String = "9999/99/99"

        ''' <summary>
        ''' gg gives the era name and yy the two-digit year within the era, so output looks like
        ''' "平成19年03月31日". The Gregorian* helpers below depend on these fixed positions.
        ''' </summary>
        Private Const WarekiFormat As String = "ggyy年MM月dd日"      'Format指定文字列
        Private Const SeirekiFormat As String = "yyyy/MM/dd"      'Format指定文字列

        ''' <summary>
        ''' String⇔Date型変換
        ''' </summary>
        ''' <param name="sSource">String</param>
        ''' <returns>DateTime</returns>
        ''' <remarks></remarks>
        Public Shared Function StrToDate(ByVal sSource As String) As DateTime
            ' Delegates to ConvDateToString, so Nothing or an unparseable string gives the default
            ' DateTime (0001/01/01), not an exception.
            Return ConvDateToString(sSource)
        End Function

        ''' <summary>
        ''' Date⇔String型変換
        ''' </summary>
        ''' <param name="sSource">DateTime</param>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Public Shared Function DateToStr(ByVal sSource As DateTime) As String
            ' Uses DateTime.ToString with the current culture, so the text includes the time part;
            ' DateToStrFormat trims it afterwards.
            Return sSource.ToString
        End Function

        ''' <summary>
        ''' yyyymmdd⇔yyyy/mm/dd変換
        ''' </summary>
        ''' <param name="DateString">変換対象文字列</param>
        ''' <returns>変換文字列</returns>
        ''' <remarks></remarks>
        Public Shared Function ConvDateStringToWithSlash(ByVal DateString As String) As String
            Dim resultString As String = ""

            ' Nothing gives an empty string. So does any value that is neither 10 characters long
            ' nor 8 numeric characters.
            If IsNothing(DateString) Then Return resultString

            ' Ten-character input is passed through unchanged, without checking its separators.
            If DateString.Length = 10 Then
                resultString = DateString
            End If

            ' Example: "20070331" becomes "2007/03/31".
            If IsNumeric(DateString) And DateString.Length = 8 Then
                Dim sbReturn As New System.Text.StringBuilder
                sbReturn.Append(DateString.Substring(0, 4))
                sbReturn.Append("/")
                sbReturn.Append(DateString.Substring(4, 2))
                sbReturn.Append("/")
                sbReturn.Append(DateString.Substring(6, 2))
                resultString = sbReturn.ToString
            End If
            Return resultString

        End Function

        ''' <summary>
        ''' yyyy/mm/dd⇔yyyymmdd変換
        ''' </summary>
        ''' <param name="DateString">変換対象文字列</param>
        ''' <returns>変換文字列</returns>
        ''' <remarks></remarks>
        Public Shared Function ConvDateStringToRemoveSlash(ByVal DateString As String) As String
            Dim resultString As String = ""

            If IsNothing(DateString) Then Return resultString

            ' Eight-character input is returned as is, without checking that it is numeric.
            If DateString.Length = 8 Then
                resultString = DateString
            End If

            ' Takes characters 0–3, 5–6 and 8–9 whatever the separators are; "2007/03/31" gives
            ' "20070331".
            If DateString.Length = 10 Then
                Dim sbReturn As New System.Text.StringBuilder
                sbReturn.Append(DateString.Substring(0, 4))
                sbReturn.Append(DateString.Substring(5, 2))
                sbReturn.Append(DateString.Substring(8, 2))
                resultString = sbReturn.ToString
            End If
            Return resultString
        End Function

        ''' <summary>
        ''' 文字列からDate型変換
        ''' </summary>
        ''' <param name="DateString">変換対象文字列</param>
        ''' <returns>変換時刻</returns>
        ''' <remarks></remarks>
        Public Shared Function ConvDateToString(ByVal DateString As String) As DateTime

            ' Exit Function and a failed parse both return this default value, 0001/01/01
            ' 00:00:00.
            Dim resultDateTime As DateTime = Nothing

            If IsNothing(DateString) Then Exit Function

            Dim sdt As String
            sdt = DateString

            ' Removing spaces and slashes lets "2007/03/31" and "20070331" reach the same
            ' eight-digit check.
            sdt = sdt.Replace(" ", "")
            sdt = sdt.Replace("/", "")

            Try
                ' Each field goes straight to the DateTime constructor. An out-of-range month or
                ' day such as "20071332" throws, and the Catch below turns that into the default
                ' value.
                If IsNumeric(sdt) And sdt.Length = 8 Then
                    resultDateTime = New DateTime(CInt(sdt.Substring(0, 4)), _
                                                CInt(sdt.Substring(4, 2)), _
                                                CInt(sdt.Substring(6, 2)))
                End If
            Catch ex As System.Exception

            End Try

            Return resultDateTime

        End Function

        ''' <summary>
        ''' 年移動
        ''' </summary>
        ''' <param name="sDATE">元となる日付文字列</param>
        ''' <param name="nMoveValue">移動値</param>
        ''' <returns>変更文字列</returns>
        ''' <remarks></remarks>
        Public Function ChangeYear(ByVal sDATE As String, ByVal nMoveValue As Integer) As String
            Dim RetDate As String
            ' StrToDate parses the string, AddYears shifts it, and .Date drops any time part. For
            ' example, "20080229" plus one year gives 2009/02/28, because AddYears clamps to the
            ' last day of the month.
            RetDate = DateToStr(StrToDate(sDATE).AddYears(nMoveValue).Date)
            RetDate = DateToStrFormat(RetDate)
            Return RetDate
        End Function


        ''' <summary>
        ''' 月移動
        ''' </summary>
        ''' <param name="sDATE">元となる日付文字列</param>
        ''' <param name="nMoveValue">移動値</param>
        ''' <returns>変更文字列</returns>
        ''' <remarks></remarks>
        Public Function ChangeMonth(ByVal sDATE As String, ByVal nMoveValue As Integer) As String
            Dim RetDate As String
            ' AddMonths clamps the day when it overflows the target month: "20070131" plus one
            ' month gives 2007/02/28.
            RetDate = DateToStr(StrToDate(sDATE).AddMonths(nMoveValue).Date)
            RetDate = DateToStrFormat(RetDate)
            Return RetDate
        End Function

        ''' <summary>
        ''' 日移動
        ''' </summary>
        ''' <param name="sDATE">元となる日付文字列</param>
        ''' <param name="nMoveValue">移動値</param>
        ''' <returns>変更文字列</returns>
        ''' <remarks></remarks>
        Public Function ChangeDay(ByVal sDATE As String, ByVal nMoveValue As Integer) As String
            Dim RetDate As String
            ' An unparseable sDATE becomes 0001/01/01 before the shift, so the result is a date
            ' counted from that point.
            RetDate = DateToStr(StrToDate(sDATE).AddDays(nMoveValue).Date)
            RetDate = DateToStrFormat(RetDate)
            Return RetDate
        End Function

        ''' <summary>
        ''' 年移動
        ''' </summary>
        ''' <param name="dtDATE">元となる日付時刻</param>
        ''' <param name="nMoveValue">移動値</param>
        ''' <returns>変更文字列</returns>
        ''' <remarks></remarks>
        Public Function ChangeYear(ByVal dtDATE As DateTime, ByVal nMoveValue As Integer) As String
            Dim RetDate As String
            ' Same path as the string overload but skips parsing; the time of dtDATE is dropped by
            ' .Date.
            RetDate = DateToStr(dtDATE.AddYears(nMoveValue).Date)
            RetDate = DateToStrFormat(RetDate)
            Return RetDate
        End Function


        ''' <summary>
        ''' 月移動
        ''' </summary>
        ''' <param name="dtDATE">元となる日付時刻</param>
        ''' <param name="nMoveValue">移動値</param>
        ''' <returns>変更文字列</returns>
        ''' <remarks></remarks>
        Public Function ChangeMonth(ByVal dtDATE As DateTime, ByVal nMoveValue As Integer) As String
            Dim RetDate As String
            RetDate = DateToStr(dtDATE.AddMonths(nMoveValue).Date)
            RetDate = DateToStrFormat(RetDate)
            Return RetDate
        End Function

        ''' <summary>
        ''' 日移動
        ''' </summary>
        ''' <param name="dtDATE">元となる日付時刻</param>
        ''' <param name="nMoveValue">移動値</param>
        ''' <returns>変更文字列</returns>
        ''' <remarks></remarks>
        Public Function ChangeDay(ByVal dtDATE As DateTime, ByVal nMoveValue As Integer) As String
            Dim RetDate As String
            RetDate = DateToStr(dtDATE.AddDays(nMoveValue).Date)
            RetDate = DateToStrFormat(RetDate)
            Return RetDate
        End Function

        ''' <summary>
        ''' 日付文字列余分排除
        ''' </summary>
        ''' <param name="sDate"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function DateToStrFormat(ByVal sDate As String) As String
            ' Only strings longer than ten characters are changed: "2007/03/31 0:00:00" loses its
            ' slashes and is cut at the first space, giving "20070331". Shorter strings come back
            ' as given.
            If sDate.Length > 10 Then
                sDate = sDate.Replace("/", "")
                sDate = sDate.Split(" "c)(0)
            End If
            Return sDate
        End Function

        ''' <summary>
        ''' 当月1日取得
        ''' </summary>
        ''' <param name="sDate">基となる日付文字列</param>
        ''' <returns>変更文字列</returns>
        ''' <remarks></remarks>
        Public Function GetFirstDay(ByVal sDate As String) As String
            ' Replaces the last two characters with "01", so "20070315" gives "20070301" and
            ' "2007/03/15" gives "2007/03/01". The string must be at least two characters long.
            sDate = sDate.Remove(sDate.Length - 2, 2)
            sDate += "01"
            Return sDate
        End Function

        ''' <summary>
        ''' 月の日数を求める
        ''' </summary>
        ''' <param name="sDate">FromDate</param>
        ''' <returns>日数</returns>
        ''' <remarks></remarks>
        Public Function GetDaysInMonth(ByVal sDate As String) As String
            ' Parses the string twice. An unparseable string gives the default DateTime, so the
            ' result is "31", the length of January.
            Return Date.DaysInMonth(StrToDate(sDate).Year, StrToDate(sDate).Month).ToString
        End Function

        ''' <summary>
        ''' 年を取得する
        ''' </summary>
        ''' <param name="iDate">yyyymmまたは、yyyymmdd、yyyy/mm、yyyy/mm/dd形式の日付文字列</param>
        ''' <returns>文字列yyyy</returns>
        ''' <remarks>
        ''' 「年」を取得する
        ''' 例：200703 ⇒ 2007
        ''' 例：20070331 ⇒ 2007
        ''' 例：2007/03 ⇒ 2007
        ''' 例：2007/03/31 ⇒ 2007
        ''' </remarks>
        Public Shared Function GetYear(ByVal iDate As String) As String


            ' Fewer than four characters throws. Otherwise both branches return the first four
            ' characters, with or without slashes.
            If iDate.Length < 4 Then
                Throw New System.Exception("年を取得出来ませんでした")
            Else
                If IsDate(iDate) Then
                    '"/"有りの場合
                    Return iDate.Substring(0, 4)

                Else
                    '"/"無しの場合
                    Return iDate.Substring(0, 4)
                End If

            End If
        End Function

        ''' <summary>
        ''' 月を取得する
        ''' </summary>
        ''' <param name="iDate">yyyymmまたは、yyyymmdd形式の日付文字列</param>
        ''' <returns>文字列mm</returns>
        ''' <remarks>
        ''' 「月」を取得する
        ''' 例：200703 ⇒ "03"
        ''' 例：20070331 ⇒ "03"
        ''' </remarks>
        Public Shared Function GetThisMonth(ByVal iDate As String) As String

            ' Both branches take two characters from index 4, so input shorter than six characters
            ' throws. "200703" and "20070331" both give "03".
            If iDate.Length < 5 Then

                Return iDate.Substring(4, 2)

            Else
                Return iDate.Substring(4, 2)

            End If

        End Function


        ''' <summary>
        ''' 年月を取得する
        ''' </summary>
        ''' <param name="iDate">yyyymmddまたは、yyyy/mm/dd形式の時刻文字列</param>
        ''' <returns>文字列yyyymm</returns>
        ''' <remarks>
        ''' 「年月」を取得する
        ''' 例：20070331 ⇒ 200703
        ''' 例:2007/03/31 ⇒ 200703
        ''' </remarks>
        Public Shared Function GetMonth(ByVal iDate As String) As String
            ' A string IsDate accepts is read as yyyy/mm/..., using characters 0–3 and 5–6, so
            ' "2007/03/31" gives "200703". Any other string gives its first six characters.
            If IsDate(iDate) Then
                '"/"有りの場合
                Return iDate.Substring(0, 4) & iDate.Substring(5, 2)
            Else
                '"/"無しの場合
                Return iDate.Substring(0, 6)
            End If
        End Function

        ''' <summary>
        ''' 年月を取得する
        ''' </summary>
        ''' <param name="iDate">DateTime型</param>
        ''' <returns>文字列yyyymm</returns>
        ''' <remarks>
        ''' 「年月」を取得する
        ''' 例：20070331 ⇒ 200703
        ''' </remarks>
        Public Shared Function GetMonth(ByVal iDate As DateTime) As String
            ' Zero-pads both parts, so year 2007 and month 3 give "200703".
            Return Format(iDate.Year, "0000") & Format(iDate.Month, "00")
        End Function

        ''' <summary>
        ''' 翌月を取得する
        ''' </summary>
        ''' <param name="iDate">yyyymm</param>
        ''' <returns>文字列yyyymm</returns>
        ''' <remarks>
        ''' 「翌月」を取得する
        ''' 例：200703 ⇒ 200704
        ''' 例：200712 ⇒ 200801
        ''' </remarks>
        Public Shared Function GetNextMonth(ByVal iDate As String) As String
            Dim strNextMonth As String = ""
            ' Only month values above 12 are rejected; input needs at least six characters.
            If CDbl(iDate.Substring(4, 2)) > 12 Then
                Throw New System.Exception("日付ではありません")
            Else
                ' December rolls to January of the next year: "200712" gives "2008" & "01" =
                ' "200801".
                If CDbl(iDate.Substring(4, 2)) = 12 Then
                    iDate = CStr(CInt(iDate.Substring(0, 4)) + 1) & "01"
                    strNextMonth = iDate
                Else
                    ' Other months add 1 to the six-digit number, so "200703" gives 200704.
                    iDate = CStr(CInt(iDate.Substring(0, 6)) + 1)
                    strNextMonth = iDate
                End If
            End If

            Return strNextMonth

        End Function

        ''' <summary>
        ''' 月末日を取得する
        ''' </summary>
        ''' <param name="sDate">yyyymmまたはyyyymmdd</param>
        ''' <returns>文字列yyyymmdd</returns>
        ''' <remarks>
        ''' 「月末」を取得する
        ''' 例：200703 ⇒ 20070331
        ''' 例：200802 ⇒ 20080229
        ''' </remarks>
        Public Shared Function GetLastDay(ByVal sDate As String) As String

            Dim iLast As Integer
            Dim iMonth As String

            sDate = sDate.Replace("/", "")

            ' A blank string returns Nothing, while a month outside 1–12 returns "".
            If sDate.Trim = "" Then
                Exit Function
            End If

            iMonth = GetThisMonth(sDate)

            If iMonth = "" OrElse CInt(iMonth) > 12 Then
                Return ""
            Else
                If CInt(iMonth) < 1 Then
                    Return ""
                End If
            End If

            ' Reads the year from the first four characters and looks up the month's length, which
            ' is 28 to 31. So iLast always adds exactly two digits.
            iLast = Date.DaysInMonth(CInt(GetYear(sDate)), CInt(iMonth))

            ' Drops the day from eight-digit input before adding the last day: "20080215" gives
            ' "200802" + "29" = "20080229". Six-digit "200703" gives "20070331".
            If sDate.Length <> 6 Then
                sDate = sDate.Remove(sDate.Length - 2, 2)
            End If

            sDate += iLast.ToString

            Return sDate

        End Function

        ''' <summary>
        ''' 日付文字列判定
        ''' </summary>
        ''' <param name="DateString">判定対象日付文字列</param>
        ''' <returns>真偽(true=成功)</returns>
        ''' <remarks></remarks>
        Public Shared Function IsDateString(ByVal DateString As String) As Boolean
            Dim result As Boolean = False

            If IsNothing(DateString) Then Return False

            ' An eight-digit value is converted to slashed form first. The sentinel therefore
            ' passes as "99999999" or "9999/99/99".
            If IsNumeric(DateString) And DateString.Length = 8 Then
                If ConvDateStringToWithSlash(DateString) = DATE_HIGHVALUE Then
                    Return True
                Else
                    Return IsDate(ConvDateStringToWithSlash(DateString))
                End If

            ElseIf DateString.Length = 10 Then

                If DateString = DATE_HIGHVALUE Then
                    Return True
                Else
                    Return IsDate(DateString)
                End If

            End If

            ' Input that is neither eight numeric characters nor ten characters long returns
            ' False.
            Return result

        End Function

        ''' <summary>
        ''' 日付・文字列の比較
        ''' </summary>
        ''' <param name="fromValue">比較対象日付文字列</param>
        ''' <param name="toValue">比較対象日付文字列</param>
        ''' <returns>-1:fromValue＜toValue、0:fromValue＝toValue、1:fromValue＞toValue
        ''' 　　　(Compareと逆)</returns>
        ''' <remarks>日付文字列は、yyyymmddまたは、yyyy/mm/dd形式</remarks>
        Public Shared Function CompareDateTo(ByVal fromValue As String, ByVal toValue As String) As Integer
            Dim result As Integer

            ' Brings eight-character values to slashed form so the sentinel test and DateValue see
            ' one layout; "20070331" becomes "2007/03/31". A non-numeric eight-character value
            ' becomes "", which DateValue rejects.
            If fromValue.Length = 8 Then
                fromValue = ConvDateStringToWithSlash(fromValue)
            End If
            If toValue.Length = 8 Then
                toValue = ConvDateStringToWithSlash(toValue)
            End If

            ' The sentinel is later than any date and equal to itself. Every other value goes
            ' through DateValue, which throws on a string that is not a date.
            If toValue = DATE_HIGHVALUE Then
                If fromValue = DATE_HIGHVALUE Then Return 0
                Return -1
            End If
            If fromValue = DATE_HIGHVALUE Then Return 1

            Dim fromDate As Date
            Dim toDate As Date

            fromDate = DateValue(fromValue)
            toDate = DateValue(toValue)

            ' The result is negative when fromValue is earlier, zero when equal and positive when
            ' later.
            result = fromDate.CompareTo(toDate)
            Return result

        End Function

        ''' <summary>
        ''' ところの月末日を取得する
        ''' </summary>
        ''' <param name="strYM">年月（yyyymm）</param>
        ''' <returns>年月日（yyyymmdd）</returns>
        ''' <remarks></remarks>
        Public Shared Function GetLastDateOfMonth(ByVal strYM As String)

            ' Accepts six or eight characters but uses only the first six.
            If strYM.Length <> 6 AndAlso strYM.Length <> 8 Then
                Return ""
            End If

            Dim iYear As Integer, iMonth As Integer
            iYear = CInt(strYM.Substring(0, 4))
            iMonth = CInt(strYM.Substring(4, 2))

            Dim retDate As New Date
            ' Day 0 of the next month is the last day of this month. For 200802, DateSerial(2008,
            ' 3, 0) gives 2008/02/29, so the result is "20080229". For month 12, DateSerial(y, 13,
            ' 0) rolls over to December 31 of year y.
            retDate = DateSerial(iYear, iMonth + 1, 0)

            Return retDate.ToString("yyyyMMdd")

        End Function

        ''' <summary>
        ''' 元号名を取得する
        ''' </summary>
        ''' <param name="iEra">元号</param>
        ''' <returns>元号名</returns>
        ''' <remarks></remarks>
        Public Shared Function GetJapaneseEraName(ByVal iEra As ST2JapaneseEra) As String
            Dim EraNames As String() = GetJapaneseEraNameList()
            ' Uses the era's numeric value as an index into the list. This works only when each
            ' ST2JapaneseEra value equals the position of its name in GetJapaneseEraNameList.
            Return EraNames(iEra)
        End Function

        ''' <summary>
        ''' 元号名一覧を取得する
        ''' </summary>
        ''' <returns>元号名の配列</returns>
        ''' <remarks></remarks>
        Public Shared Function GetJapaneseEraNameList() As String()
            ' Each name has two characters; the Substring(0, 2) calls on formatted era dates rely
            ' on this.
            Return New String() {"明治", "大正", "昭和", "平成", "令和"}
        End Function

        ''' <summary>
        ''' 元号名から元号を取得する
        ''' </summary>
        ''' <param name="strEraName">元号名</param>
        ''' <returns>元号</returns>
        ''' <remarks></remarks>
        Public Shared Function GetJapaneseEra(ByVal strEraName As String) As Integer
            ' Hashtable returns Nothing for an unknown name, and CInt turns that into 0.
            Return CInt(GetJapaneseEraHTList.Item(strEraName))
        End Function

        ''' <summary>
        ''' 元号名と元号の対応表を取得する
        ''' </summary>
        ''' <returns>Hashtable(元号名, 元号)</returns>
        ''' <remarks></remarks>
        Public Shared Function GetJapaneseEraHTList() As Hashtable
            ' Builds a new table on each call, keyed by era name with the enum as value. Names
            ' come from GetJapaneseEraName, so both lookups use the same list.
            Dim htEra As New Hashtable
            htEra.Add(GetJapaneseEraName(ST2JapaneseEra.Meiji), ST2JapaneseEra.Meiji)
            htEra.Add(GetJapaneseEraName(ST2JapaneseEra.Taisyo), ST2JapaneseEra.Taisyo)
            htEra.Add(GetJapaneseEraName(ST2JapaneseEra.Syowa), ST2JapaneseEra.Syowa)
            htEra.Add(GetJapaneseEraName(ST2JapaneseEra.Heisei), ST2JapaneseEra.Heisei)
            htEra.Add(GetJapaneseEraName(ST2JapaneseEra.Reiwa), ST2JapaneseEra.Reiwa)
            Return htEra
        End Function

        ''' <summary>
        ''' 和暦日付判定
        ''' </summary>
        ''' <param name="strGregorianDateBy8Byte">西暦日付文字列(yyyymmdd)</param>
        ''' <returns>真偽</returns>
        ''' <remarks></remarks>
        Public Shared Function IsJapaneseDate(ByVal strGregorianDateBy8Byte As String) As Boolean
            Dim dtDate As DateTime
            Dim culture As New System.Globalization.CultureInfo("ja-JP", True)
            culture.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar
            '日付でない、または和暦の範囲より前の場合はFalse
            If Not DateTime.TryParseExact(strGregorianDateBy8Byte, "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, dtDate) Then Return False
            ' Dates before the earliest date JapaneseCalendar supports are rejected before era
            ' formatting runs.
            If dtDate < culture.DateTimeFormat.Calendar.MinSupportedDateTime Then Return False
            ' The era name the culture formats for the date must also be in this module's table. A
            ' date is Japanese only when both agree.
            Return GetJapaneseEraHTList.ContainsKey(dtDate.ToString("gg", culture))
        End Function

        ''' <summary>
        ''' 和暦日付文字列を取得する
        ''' </summary>
        ''' <param name="iYear">西暦年</param>
        ''' <param name="iMonth">月</param>
        ''' <param name="iDay">日</param>
        ''' <returns>和暦日付文字列(ggyy年MM月dd日)</returns>
        ''' <remarks></remarks>
        Public Shared Function GetJapaneseDate(ByVal iYear As Integer, ByVal iMonth As Integer, ByVal iDay As Integer) As String
            Dim culture As System.Globalization.CultureInfo
            Dim sJapaneseDate As String
            Dim dtDate As DateTime
            Try
                culture = New System.Globalization.CultureInfo("ja-JP", True)
                culture.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar
                ' An invalid year, month or day throws here. The handler shows the message, then
                ' passes the exception to the caller.
                dtDate = New DateTime(iYear, iMonth, iDay)
                ' 2007, 3, 31 gives "平成19年03月31日", with era in characters 0–1, year 2–3, month 5–6
                ' and day 8–9.
                sJapaneseDate = dtDate.ToString(WarekiFormat, culture)
                Return sJapaneseDate
            Catch ex As System.Exception
                MessageBox.Show(ex.Message)
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' 和暦から西暦日付文字列を取得する
        ''' </summary>
        ''' <param name="iEra">元号</param>
        ''' <param name="iYear">和暦年</param>
        ''' <param name="iMonth">月</param>
        ''' <param name="iDay">日</param>
        ''' <returns>西暦日付文字列(yyyy/MM/dd)</returns>
        ''' <remarks></remarks>
        Public Shared Function GetGregorianDate(ByVal iEra As ST2JapaneseEra, ByVal iYear As Integer, ByVal iMonth As Integer, ByVal iDay As Integer) As Object
            Dim culture As System.Globalization.CultureInfo
            Dim dtDate As DateTime
            Dim sJapaneseDate As String
            Try
                culture = New System.Globalization.CultureInfo("ja-JP", True)
                culture.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar
                ' Builds a string in WarekiFormat from the parts. Heisei, 19, 3, 31 gives
                ' "平成19年03月31日". ParseExact reads it back through JapaneseCalendar, giving
                ' 2007/03/31, so the result is "2007/03/31".
                sJapaneseDate = GetJapaneseEraName(iEra) & Format(iYear, "00") & "年" & Format(iMonth, "00") & "月" & Format(iDay, "00") & "日"
                dtDate = DateTime.ParseExact(sJapaneseDate, WarekiFormat, culture)
                Return Format(dtDate, SeirekiFormat)
            Catch ex As System.Exception
                MessageBox.Show(ex.Message)
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' 西暦日付から元号名を取得する
        ''' </summary>
        ''' <param name="strGregorianDateBy8Byte">西暦日付文字列(yyyymmdd)</param>
        ''' <returns>元号名</returns>
        ''' <remarks></remarks>
        Public Shared Function GregorianDateToEraName(ByVal strGregorianDateBy8Byte As String) As String
            Dim sDate As String = strGregorianDateBy8Byte
            Try
                Dim sJapaneseDate As String = GetJapaneseDate(CInt(sDate.Substring(0, 4)), CInt(sDate.Substring(4, 2)), CInt(sDate.Substring(6, 2)))
                ' Characters 0–1 of the formatted date are the era name, such as "平成".
                Return sJapaneseDate.Substring(0, 2)
            Catch ex As System.Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' 西暦日付から元号を取得する
        ''' </summary>
        ''' <param name="strGregorianDateBy8Byte">西暦日付文字列(yyyymmdd)</param>
        ''' <returns>元号</returns>
        ''' <remarks></remarks>
        Public Shared Function GregorianDateToEra(ByVal strGregorianDateBy8Byte As String) As ST2JapaneseEra
            Dim sDate As String = strGregorianDateBy8Byte
            Try
                Dim sJapaneseDate As String = GetJapaneseDate(CInt(sDate.Substring(0, 4)), CInt(sDate.Substring(4, 2)), CInt(sDate.Substring(6, 2)))
                ' Turns the two-character era name back into the enum through the name table.
                Return CType(GetJapaneseEra(sJapaneseDate.Substring(0, 2)), ST2JapaneseEra)
            Catch ex As System.Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' 西暦日付から和暦年を取得する
        ''' </summary>
        ''' <param name="strGregorianDateBy8Byte">西暦日付文字列(yyyymmdd)</param>
        ''' <returns>和暦年(yy)</returns>
        ''' <remarks></remarks>
        Public Shared Function GregorianDateToYear(ByVal strGregorianDateBy8Byte As String) As String
            Dim sDate As String = strGregorianDateBy8Byte
            Try
                Dim sJapaneseDate As String = GetJapaneseDate(CInt(sDate.Substring(0, 4)), CInt(sDate.Substring(4, 2)), CInt(sDate.Substring(6, 2)))
                ' Characters 2–3 are the two-digit era year, such as "19" for 2007.
                Return sJapaneseDate.Substring(2, 2)
            Catch ex As System.Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' 西暦日付から月を取得する
        ''' </summary>
        ''' <param name="strGregorianDateBy8Byte">西暦日付文字列(yyyymmdd)</param>
        ''' <returns>月(MM)</returns>
        ''' <remarks></remarks>
        Public Shared Function GregorianDateToMonth(ByVal strGregorianDateBy8Byte As String) As String
            Dim sDate As String = strGregorianDateBy8Byte
            Try
                Dim sJapaneseDate As String = GetJapaneseDate(CInt(sDate.Substring(0, 4)), CInt(sDate.Substring(4, 2)), CInt(sDate.Substring(6, 2)))
                ' Characters 5–6 are the month, which is the same in both calendars.
                Return sJapaneseDate.Substring(5, 2)
            Catch ex As System.Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' 西暦日付から日を取得する
        ''' </summary>
        ''' <param name="strGregorianDateBy8Byte">西暦日付文字列(yyyymmdd)</param>
        ''' <returns>日(dd)</returns>
        ''' <remarks></remarks>
        Public Shared Function GregorianDateToDay(ByVal strGregorianDateBy8Byte As String) As String
            Dim sDate As String = strGregorianDateBy8Byte
            Try
                Dim sJapaneseDate As String = GetJapaneseDate(CInt(sDate.Substring(0, 4)), CInt(sDate.Substring(4, 2)), CInt(sDate.Substring(6, 2)))
                ' Characters 8–9 are the day.
                Return sJapaneseDate.Substring(8, 2)
            Catch ex As System.Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' 和暦日付から西暦年を取得する
        ''' </summary>
        ''' <param name="iEra">元号</param>
        ''' <param name="strJapaneseDateBy6Byte">和暦日付文字列(yymmdd)</param>
        ''' <returns>西暦年(yyyy)</returns>
        ''' <remarks></remarks>
        Public Shared Function JapaneseDateToYear(ByVal iEra As ST2JapaneseEra, ByVal strJapaneseDateBy6Byte As String) As String
            Dim sGregorianDate As String
            Dim sDate As String = strJapaneseDateBy6Byte
            Try
                ' strJapaneseDateBy6Byte is yymmdd, such as "190331". GetGregorianDate returns
                ' yyyy/MM/dd, so characters 0–3 hold the Gregorian year.
                sGregorianDate = CStr(GetGregorianDate(iEra, CInt(sDate.Substring(0, 2)), CInt(sDate.Substring(2, 2)), CInt(sDate.Substring(4, 2))))
                Return sGregorianDate.Substring(0, 4)
            Catch ex As System.Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' 和暦日付から月を取得する
        ''' </summary>
        ''' <param name="iEra">元号</param>
        ''' <param name="strJapaneseDateBy6Byte">和暦日付文字列(yymmdd)</param>
        ''' <returns>月(MM)</returns>
        ''' <remarks></remarks>
        Public Shared Function JapaneseDateToMonth(ByVal iEra As ST2JapaneseEra, ByVal strJapaneseDateBy6Byte As String) As String
            Dim sGregorianDate As String
            Dim sDate As String = strJapaneseDateBy6Byte
            Try
                sGregorianDate = CStr(GetGregorianDate(iEra, CInt(sDate.Substring(0, 2)), CInt(sDate.Substring(2, 2)), CInt(sDate.Substring(4, 2))))
                ' Characters 5–6 of the yyyy/MM/dd result are the month.
                Return sGregorianDate.Substring(5, 2)
            Catch ex As System.Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' 和暦日付から日を取得する
        ''' </summary>
        ''' <param name="iEra">元号</param>
        ''' <param name="strJapaneseDateBy6Byte">和暦日付文字列(yymmdd)</param>
        ''' <returns>日(dd)</returns>
        ''' <remarks></remarks>
        Public Shared Function JapaneseDateToDay(ByVal iEra As ST2JapaneseEra, ByVal strJapaneseDateBy6Byte As String) As String
            Dim sGregorianDate As String
            Dim sDate As String = strJapaneseDateBy6Byte
            Try
                sGregorianDate = CStr(GetGregorianDate(iEra, CInt(sDate.Substring(0, 2)), CInt(sDate.Substring(2, 2)), CInt(sDate.Substring(4, 2))))
                ' Characters 8–9 of the yyyy/MM/dd result are the day.
                Return sGregorianDate.Substring(8, 2)
            Catch ex As System.Exception
                Throw ex
            End Try
        End Function
    End Class

End Namespace
