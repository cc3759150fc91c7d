' Keeps one company's corporate number and its SPRM row in a private DataSet. SetCompanyInfo
' stores the number, then SetSPRMData queries SPRM for that number into a table named by
' tableName. Each name getter then reads one column of row 0 of that table, and returns an empty
' string whenever ST2DBUtil.IsTable rejects the table, as it may before any load. GetCompanyIdNo
' returns whatever number was last set. Calling SetCompanyInfo again runs the same clear-then-fill
' for the new number.
Namespace Common.App

    ''' <summary>
    ''' 会社情報クラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ST2CompanyInfo

#Region " メンバ定数・変数定義 "

        '会社法人番号
        Private sComIdNo As String
        '取得テーブル設定
        Private dset As System.Data.DataSet
        ''' <summary>
        ''' Name from ST2TableInfo for TBLIdx.SYS_SPRM. The same name is used to clear, fill and
        ''' read the table, so all three must agree or the getters look at a different table.
        ''' </summary>
        Private tableName As String

#End Region


#Region " コンストラクタ "
        Public Sub New()
            '会社情報取得テーブル情報の設定
            tableName = ST2TableInfo.GetTableName(TBLIdx.SYS_SPRM)
            ' Starts with no tables, so dset.Tables(tableName) yields Nothing until SetSPRMData
            ' has filled it.
            dset = New System.Data.DataSet
        End Sub

#End Region

#Region "会社法人番号   "
        ' *******************************************
        '   会社法人番号を取得する
        '   引数 : なし
        '   戻値 : String      会社法人番号
        ' *******************************************
        Public Function GetCompanyIdNo() As String

            ' Nothing until SetCompanyInfo runs. It is stored before the SPRM query, so it holds
            ' the new number even when that query throws.
            Return sComIdNo

        End Function

#End Region

#Region " 会社名１   "
        ' *******************************************
        '   会社名１を取得する
        '   引数 : なし
        '   戻値 : String      会社名１
        ' *******************************************
        Public Function GetCompanyName1() As String
            ' Only the first row is read, since the query selects by a single ORG_ID_NO. CStr
            ' throws on a DBNull value, so a NULL ORG_ID_NM1 raises an exception instead of giving
            ' an empty string; the other getters behave the same way.
            If ST2DBUtil.IsTable(dset.Tables(tableName)) Then
                Return CStr(dset.Tables(tableName).Rows(0)("ORG_ID_NM1"))
            Else
                Return ""
            End If
        End Function

#End Region

#Region " 会社名２   "
        ' *******************************************
        '   会社名２を取得する
        '   引数 : なし
        '   戻値 : String      会社名２
        ' *******************************************
        Public Function GetCompanyName2() As String

            If ST2DBUtil.IsTable(dset.Tables(tableName)) Then
                ' Same row-0 lookup as GetCompanyName1, reading ORG_ID_NM2.
                Return CStr(dset.Tables(tableName).Rows(0)("ORG_ID_NM2"))
            Else
                Return ""
            End If

        End Function

#End Region


#Region " 会社略称   "
        ' *******************************************
        '   会社略称を取得する
        '   引数 : なし
        '   戻値 : String      会社略称
        ' *******************************************
        Public Function GetCompanyAbbreviation() As String

            If ST2DBUtil.IsTable(dset.Tables(tableName)) Then
                Return CStr(dset.Tables(tableName).Rows(0)("ORG_ID_ABB"))
            Else
                Return ""
            End If

        End Function

#End Region

#Region " 会計開始月   "
        ' *******************************************
        '   会計開始月を取得する
        '   引数 : なし
        '   戻値 : String      会計開始月
        ' *******************************************
        Public Function GetFinancialStartMonth() As String

            If ST2DBUtil.IsTable(dset.Tables(tableName)) Then
                ' Returned as the raw column text; no conversion to a month number is done here.
                Return CStr(dset.Tables(tableName).Rows(0)("FIS_BGN_MM"))
            Else
                Return ""
            End If

        End Function

#End Region

#Region " 直送倉庫コード   "
        ' *******************************************
        '   直送倉庫コードを取得する
        '   引数 : なし
        '   戻値 : String      直送倉庫コード
        ' *******************************************
        Public Function GetDirectWarehouseCode() As String

            If ST2DBUtil.IsTable(dset.Tables(tableName)) Then
                Return CStr(dset.Tables(tableName).Rows(0)("WRH_DRC_CD"))
            Else
                Return ""
            End If

        End Function

#End Region

#Region " 運賃品目コード   "
        ' *******************************************
        '   運賃品目コードを取得する
        '   引数 : なし
        '   戻値 : String      運賃品目コード
        ' *******************************************
        Public Function GetCarriageItemCode() As String

            If ST2DBUtil.IsTable(dset.Tables(tableName)) Then
                Return CStr(dset.Tables(tableName).Rows(0)("ITM_FRG_CD"))
            Else
                Return ""
            End If

        End Function

#End Region


#Region " 財務処理日   "
        ' *******************************************
        '   財務処理日を取得する
        '   引数 : なし
        '   戻値 : String      財務処理日
        ' *******************************************
        Public Function GetFinancialClaStuDd() As String

            If ST2DBUtil.IsTable(dset.Tables(tableName)) Then
                Return CStr(dset.Tables(tableName).Rows(0)("CLA_STU_DD"))
            Else
                Return ""
            End If

        End Function

#End Region


#Region "会社情報を設定する"
        ' *******************************************
        '   会社情報を設定する
        '   引数 : idNo String      会社法人番号
        '          db [in]情報取り出し済みのST2DBAccessオブジェクト
        '   戻値 : なし 
        ' *******************************************
        Public Sub SetCompanyInfo(ByVal idNo As String, ByVal db As Database.ST2DBAccess)
            '法人番号設定
            sComIdNo = idNo
            '会社情報(SPRM)取得
            SetSPRMData(idNo, db)

        End Sub
#End Region

        ''' <summary>
        ''' 会社情報(SPRM)データを設定する
        ''' </summary>
        ''' <param name="idNo"> [in]法人番号 </param>
        ''' <param name="db">[in]情報取り出し済みのST2DBAccessオブジェクト</param>
        ''' <remarks></remarks>
        Private Sub SetSPRMData(ByVal idNo As String, ByVal db As Database.ST2DBAccess)

            Dim strSql As System.Text.StringBuilder

            Try
                'インスタンス生成
                strSql = New System.Text.StringBuilder

                strSql.Append("SELECT * FROM SPRM " & vbCrLf)
                ' Each single quote in the number is doubled inside the SQL literal, e.g. AB'1
                ' becomes WHERE ORG_ID_NO = 'AB''1'.
                strSql.Append("WHERE ORG_ID_NO = '" & Replace(idNo, "'", "''") & "' " & vbCrLf)

                ' Runs before the fill, against the same tableName that the getters read.
                ST2DBUtil.ClearDataTable(dset, tableName)

                ST2DBUtil.CreateDataTable(db, dset, tableName, strSql.ToString)


            Catch exp As System.Exception
                'ログ書き込み
                ST2ErrorManager.WriteLog(exp)
                Call ST2Message2.Show("SYS012", "", ST2ErrorManager.GetErrorInfo(exp))
                ' After the log entry and the SYS012 message, the exception is rethrown, so the
                ' caller of SetCompanyInfo also sees the failure.
                Throw exp
            Finally
                strSql = Nothing

            End Try


        End Sub

    End Class

End Namespace
