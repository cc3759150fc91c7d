' Looks up unit prices and cost prices for slips and calculates consumption tax on amounts. Unit
' prices come first from the price master (MPRCH joined with MPRCD), trying the client's own
' pattern before the general one and taking the highest quantity tier not above the quantity, and
' fall back to the item master. Cost prices come from the latest inventory record and fall back to
' the item master's standard cost. Every lookup clears and refills a named table in the inherited
' ST2Ds dataset and then reads row 0, so each result must be read before the next lookup of the
' same kind. Tax uses the MCTX rate valid on a date, rounds half up on the absolute amount, and
' takes the effective category from GetTaxKbn, where item category "0" defers to the client's.
' Slip-level tax works on the myDetail list, which callers reset with ClearDetailInfo and fill
' with AddDetailInfo before calling the Calc functions.
Option Explicit On 

Imports System
Imports System.Collections
Imports System.Text
Imports DORTAZO.Common
Imports DORTAZO.Common.Util
Imports DORTAZO.Database

Namespace Frame.Logics.Common

    ''' <summary>
    ''' 各伝票間で共通して使用する処理を定義する
    ''' </summary>
    ''' <remarks></remarks>
    Public Class COMLogic
        Inherits ST2Logic

        ''' <summary>計算境界に持たせる明細単位の情報</summary>
        Private myDetail As New ArrayList
        ''' <summary>
        ''' 入力された購入数量での単価を価格マスタから取得する
        ''' 取得できなかった場合は 0 を返却する
        ''' </summary>
        ''' <param name="ItemCode"></param>
        ''' <param name="TargetDate"></param>
        ''' <param name="BuyQuantity"></param>
        ''' <param name="ItemTaxKbn"></param>
        ''' <param name="ClientCode"></param>
        ''' <param name="ClientTaxKbn"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetItemBuyUPrice(ByVal ItemCode As String, _
                                         ByVal TargetDate As String, _
                                         ByVal BuyQuantity As Decimal, _
                                         ByVal ItemTaxKbn As String, _
                                         ByVal ClientCode As String, _
                                         ByVal ClientTaxKbn As String) As Decimal

            ' 品目マスタ
            Dim MITM As Decimal
            ' 価格マスタ
            Dim MPRC As Decimal

            ' Both lookups always run, even when the quantity is zero. The price master is asked
            ' for REC_USE_KBN "2" here, while GetItemSaleUPrice passes "1" and reads the sales
            ' columns of the item master.
            MITM = Me.GetBuyUPriceFromMITM(ItemCode, TargetDate, ItemTaxKbn, ClientTaxKbn)
            MPRC = Me.GetUPriceFromMPRC(ItemCode, TargetDate, BuyQuantity, ItemTaxKbn, ClientCode, ClientTaxKbn, "2")

            ' A zero quantity uses the item master price, as does a price master result of 0 (no
            ' matching tier, blank item code or a query error); otherwise the tiered price wins.
            ' Formatting then parsing rounds to two decimals, e.g. 123.456 becomes "123.46" and
            ' then 123.46.
            If BuyQuantity.Equals(0) Then
                Return Decimal.Parse(Format(MITM, "#,###,##0.00"))
            ElseIf MPRC.Equals(0) Then
                Return Decimal.Parse(Format(MITM, "#,###,##0.00"))
            Else
                Return Decimal.Parse(Format(MPRC, "#,###,##0.00"))
            End If

        End Function

        ''' <summary>
        ''' 入力された売上数量での単価を価格マスタから取得する
        ''' 取得できなかった場合は 0 を返却する
        ''' </summary>
        ''' <param name="ItemCode"></param>
        ''' <param name="TargetDate"></param>
        ''' <param name="SaleQuantity"></param>
        ''' <param name="ItemTaxKbn"></param>
        ''' <param name="ClientCode"></param>
        ''' <param name="ClientTaxKbn"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetItemSaleUPrice(ByVal ItemCode As String, _
                                          ByVal TargetDate As String, _
                                          ByVal SaleQuantity As Decimal, _
                                          ByVal ItemTaxKbn As String, _
                                          ByVal ClientCode As String, _
                                          ByVal ClientTaxKbn As String) As Decimal

            ' 品目マスタ
            Dim MITM As Decimal
            ' 価格マスタ
            Dim MPRC As Decimal

            ' Same flow as GetItemBuyUPrice, but with the item master's sales price columns and
            ' price master use category "1".
            MITM = Me.GetSaleUPriceFromMITM(ItemCode, TargetDate, ItemTaxKbn, ClientTaxKbn)
            MPRC = Me.GetUPriceFromMPRC(ItemCode, TargetDate, SaleQuantity, ItemTaxKbn, ClientCode, ClientTaxKbn, "1")

            ' Zero quantity or a zero tier price falls back to the item master price; the result
            ' is rounded to two decimals through the format string.
            If SaleQuantity.Equals(0) Then
                Return Decimal.Parse(Format(MITM, "#,###,##0.00"))
            ElseIf MPRC.Equals(0) Then
                Return Decimal.Parse(Format(MITM, "#,###,##0.00"))
            Else
                Return Decimal.Parse(Format(MPRC, "#,###,##0.00"))
            End If

        End Function

        ''' <summary>
        ''' 入力された購入数量での単価を、品目マスタから取得する
        ''' </summary>
        ''' <param name="ItemCode"></param>
        ''' <param name="TargetDate"></param>
        ''' <param name="ItemTaxKbn"></param>
        ''' <param name="ClientTaxKbn"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetBuyUPriceFromMITM(ByVal ItemCode As String, _
                                             ByVal TargetDate As String, _
                                             ByVal ItemTaxKbn As String, _
                                             ByVal ClientTaxKbn As String) As Decimal

            ' rRes keeps its default of 0 when no item row is found or the effective tax category
            ' is not "1", "2" or "9".
            Dim rRes As Decimal
            Dim MITM As String

            ' 品目マスタSQLセット
            MITM = DORTAZO.Common.ST2TableInfo.GetTableName(TBLIdx.ID_MITM)
            ' SetMITM refills the shared item master table for this item and date; it has to run
            ' before the table is read, or a row left by an earlier lookup would be used.
            Me.SetMITM(ItemCode, TargetDate)

            If Not ST2DBUtil.IsTable(ST2Ds.Tables(MITM)) Then

                rRes = 0

            Else

                ' Category "1" reads the tax-included purchase price; "2" and "9" both read the
                ' tax-excluded purchase price. For example, item category "0" with client category
                ' "1" resolves to "1".
                Select Case Me.GetTaxKbn(ItemTaxKbn, ClientTaxKbn)

                    ' 税込
                    Case "1"
                        rRes = ST2Ds.Tables(MITM).Rows.Item(0)("ITM_TXI_PRC_P")

                        ' 外税
                    Case "2"
                        rRes = ST2Ds.Tables(MITM).Rows.Item(0)("ITM_TXE_PRC_P")

                        ' 非課税
                    Case "9"
                        rRes = ST2Ds.Tables(MITM).Rows.Item(0)("ITM_TXE_PRC_P")

                    Case Else
                End Select

            End If

            Return rRes

        End Function

        ''' <summary>
        ''' 入力された出庫数量での単価を、品目マスタから取得する
        ''' </summary>
        ''' <param name="ItemCode"></param>
        ''' <param name="TargetDate"></param>
        ''' <param name="ItemTaxKbn"></param>
        ''' <param name="ClientTaxKbn"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetSaleUPriceFromMITM(ByVal ItemCode As String, _
                                              ByVal TargetDate As String, _
                                              ByVal ItemTaxKbn As String, _
                                              ByVal ClientTaxKbn As String) As Decimal

            Dim rRes As Decimal
            Dim MITM As String

            ' 品目マスタSQLセット
            MITM = DORTAZO.Common.ST2TableInfo.GetTableName(TBLIdx.ID_MITM)
            ' Refills the same shared item master table as the purchase variant, so the two must
            ' not be interleaved with reads of each other's results.
            Me.SetMITM(ItemCode, TargetDate)

            If Not ST2DBUtil.IsTable(ST2Ds.Tables(MITM)) Then

                rRes = 0

            Else

                ' Category "1" reads the tax-included sales price; "2" and "9" read the
                ' tax-excluded sales price; any other value leaves 0.
                Select Case Me.GetTaxKbn(ItemTaxKbn, ClientTaxKbn)

                    ' 税込
                    Case "1"
                        rRes = ST2Ds.Tables(MITM).Rows.Item(0)("ITM_TXI_PRC_S")

                        ' 外税
                    Case "2"
                        rRes = ST2Ds.Tables(MITM).Rows.Item(0)("ITM_TXE_PRC_S")

                        ' 非課税
                    Case "9"
                        rRes = ST2Ds.Tables(MITM).Rows.Item(0)("ITM_TXE_PRC_S")

                    Case Else
                End Select

            End If

            Return rRes

        End Function

        ''' <summary>
        ''' 購入数量に対してマッチする単価を、価格マスタから取得する
        ''' 取得できなかった場合には、0 を返却する
        ''' </summary>
        ''' <param name="ItemCode"></param>
        ''' <param name="Quantity"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetUPriceFromMPRC(ByVal ItemCode As String, _
                                          ByVal TargetDate As String, _
                                          ByVal Quantity As Decimal, _
                                          ByVal ItemTaxKbn As String, _
                                          ByVal ClientCode As String, _
                                          ByVal ClientTaxKbn As String, _
                                          ByVal UseKbn As String) As Decimal

            ' A blank item code returns 0 without a query. This check runs before the Try, so
            ' ItemCode must not be Nothing.
            If ItemCode.Trim.Length = 0 Then
                Return 0
            End If

            Dim rPrice As Decimal
            Dim sql As String

            Dim MPRC As String
            Dim MPRC_SQL As StringBuilder

            Try

                ' One table name serves both the client-specific and the general query. The SELECT
                ' joins header and detail on pattern number, use category and item code, and
                ' GetMPRCSql supplies the WHERE and ORDER BY.
                MPRC = DORTAZO.Common.ST2TableInfo.GetTableName(TBLIdx.ID_MPRCD)
                MPRC_SQL = New StringBuilder
                MPRC_SQL.Append("SELECT MPRCH.ITM_ID_CD,     " & vbNewLine)
                MPRC_SQL.Append("       MPRCH.REC_USE_KBN,   " & vbNewLine)
                MPRC_SQL.Append("       MPRCH.PTN_ID_NO,     " & vbNewLine)
                MPRC_SQL.Append("       MPRCH.PTN_SET_KBN,   " & vbNewLine)
                MPRC_SQL.Append("       MPRCH.CLI_ID_CD,     " & vbNewLine)
                MPRC_SQL.Append("       MPRCH.PTN_ID_NM,     " & vbNewLine)
                MPRC_SQL.Append("       MPRCD.RNG_LOW_QTY,   " & vbNewLine)
                MPRC_SQL.Append("       MPRCD.ITM_TXI_PRC,   " & vbNewLine)
                MPRC_SQL.Append("       MPRCD.ITM_TXE_PRC,   " & vbNewLine)
                MPRC_SQL.Append("       MPRCH.DAT_VLS_YMD,   " & vbNewLine)
                MPRC_SQL.Append("       MPRCH.DAT_VLF_YMD    " & vbNewLine)
                MPRC_SQL.Append("FROM MPRCH INNER JOIN MPRCD " & vbNewLine)
                MPRC_SQL.Append("  ON MPRCH.PTN_ID_NO   = MPRCD.PTN_ID_NO    " & vbNewLine)
                MPRC_SQL.Append(" AND MPRCH.REC_USE_KBN = MPRCD.REC_USE_KBN  " & vbNewLine)
                MPRC_SQL.Append(" AND MPRCH.ITM_ID_CD   = MPRCD.ITM_ID_CD    " & vbNewLine)

                ' 価格マスタSQLセット
                sql = MPRC_SQL.ToString

                ' The client-specific pattern is tried first. If the client code is blank, no row
                ' matches, or the category is not "1", "2" or "9", control falls through to the
                ' general pattern below.
                If Not ClientCode.Trim.Length = 0 Then

                    ' 価格マスタSQLセット
                    Me.ClearDataTable(MPRC)
                    ' Clearing first means rows from an earlier lookup can never be mistaken for
                    ' this one's result.
                    Me.CreateDataTable(sql + GetMPRCSql(ClientCode, ItemCode, TargetDate, Quantity, UseKbn), MPRC)

                    If ST2DBUtil.IsTable(ST2Ds.Tables(MPRC)) Then

                        Select Case Me.GetTaxKbn(ItemTaxKbn, ClientTaxKbn)

                            ' 税込
                            Case "1"
                                ' Row 0 is the tier with the highest RNG_LOW_QTY not above the
                                ' absolute quantity, because the query sorts that column in
                                ' descending order.
                                rPrice = ST2Ds.Tables(MPRC).Rows.Item(0)("ITM_TXI_PRC")
                                Return rPrice

                                ' 外税
                            Case "2"
                                rPrice = ST2Ds.Tables(MPRC).Rows.Item(0)("ITM_TXE_PRC")
                                Return rPrice

                                ' 非課税
                            Case "9"
                                rPrice = ST2Ds.Tables(MPRC).Rows.Item(0)("ITM_TXE_PRC")
                                Return rPrice

                            Case Else
                        End Select

                    End If

                End If

                ' 価格マスタSQLセット
                Me.ClearDataTable(MPRC)
                ' The general pattern query replaces whatever the client-specific query left in
                ' the table.
                Me.CreateDataTable(sql + GetMPRCSql(ItemCode, TargetDate, Quantity, UseKbn), MPRC)

                If ST2DBUtil.IsTable(ST2Ds.Tables(MPRC)) Then

                    Select Case Me.GetTaxKbn(ItemTaxKbn, ClientTaxKbn)

                        ' 税込
                        Case "1"
                            rPrice = ST2Ds.Tables(MPRC).Rows.Item(0)("ITM_TXI_PRC")
                            Return rPrice

                            ' 外税
                        Case "2"
                            rPrice = ST2Ds.Tables(MPRC).Rows.Item(0)("ITM_TXE_PRC")
                            Return rPrice

                            ' 非課税
                        Case "9"
                            rPrice = ST2Ds.Tables(MPRC).Rows.Item(0)("ITM_TXE_PRC")
                            Return rPrice

                        ' With an unrecognised category the Select does nothing, and the final
                        ' Return yields rPrice's default of 0.
                        Case Else
                    End Select

                Else
                    ' No general tier either, so 0 is returned and the callers fall back to the
                    ' item master price.
                    rPrice = 0
                    Return rPrice
                End If

            Catch ex As System.Exception
                ' Any exception, including a Nothing ClientCode, yields 0 without logging, which
                ' the callers again treat as "use the item master price".
                rPrice = 0
            End Try

            Return rPrice

        End Function

        ''' <summary>
        ''' 原価単価を取得する
        ''' </summary>
        ''' <param name="ItemCode"></param>
        ''' <param name="WarehouseCode"></param>
        ''' <param name="TargetDate"></param>
        ''' <returns></returns>
        ''' <remarks>棚卸テーブルから最新の単価を取得する。
        ''' 取得できない場合は品目マスタの標準原単価を取得する</remarks>
        Public Function GetCPrice(ByVal ItemCode As String, _
                                  ByVal WarehouseCode As String, _
                                  ByVal TargetDate As String) As Decimal

            Try

                ' The inventory price is tried first; GetTINVPrice returns 0 both when no row
                ' exists and when the stored price is null.
                Dim rPrice As Decimal = Me.GetTINVPrice(ItemCode, WarehouseCode, TargetDate)

                ' 取得できなかった場合は、品目マスタの 標準原単価を取得する
                '+------+
                '| MITM |
                '+------+
                If rPrice.Equals(0) Then
                    ' A zero inventory price falls back to the standard cost of the item
                    ' generation valid on TargetDate. Both branches round to two decimals.
                    Dim rdPrice As Decimal = GetMITMPrice(ItemCode, TargetDate)
                    Return Decimal.Parse(Format(rdPrice, "#,###,##0.00"))

                    '+------+
                    '| TINV | 
                    '+------+
                Else
                    Return Decimal.Parse(Format(rPrice, "#,###,##0.00"))
                End If

            Catch ex As System.Exception
                ' After logging and showing SYS012 the function ends without a Return, so the
                ' caller receives the Decimal default of 0.
                ST2ErrorManager.WriteLog(ex)
                ST2Message2.Show("SYS012", "", ST2ErrorManager.GetErrorInfo(ex))
            End Try

        End Function

        ''' <summary>
        ''' 購入数量に対してマッチする単価を、価格マスタから取得するための SQL を返却する（得意先による検索）
        ''' </summary>
        ''' <param name="ClientCode"></param>
        ''' <param name="ItemCode"></param>
        ''' <param name="TargetDate"></param>
        ''' <param name="SaleQuantity"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetMPRCSql(ByVal ClientCode As String, _
                                    ByVal ItemCode As String, _
                                    ByVal TargetDate As String, _
                                    ByVal SaleQuantity As Decimal, _
                                    ByVal UseKbn As String) As String

            ' The client-specific filter requires PTN_SET_KBN "1" and the given CLI_ID_CD. Single
            ' quotes in every value are doubled so the value stays inside its SQL string literal,
            ' and the validity dates are inclusive on both ends.
            Dim rSql As New StringBuilder

            rSql.Append("WHERE MPRCH.ITM_ID_CD   = '" & Replace(ItemCode, "'", "''") & "'" & vbNewLine)
            rSql.Append("  AND MPRCH.REC_USE_KBN = '" & Replace(UseKbn, "'", "''") & "'" & vbNewLine)
            rSql.Append("  AND MPRCH.PTN_SET_KBN = '1'" & vbNewLine)
            rSql.Append("  AND MPRCH.CLI_ID_CD   = '" & Replace(ClientCode, "'", "''") & "'" & vbNewLine)
            ' The absolute value lets negative quantities match tiers. With tiers 1, 10 and 100
            ' and quantity -25, the value 25 keeps tiers 1 and 10, and the descending sort puts 10
            ' first.
            rSql.Append("  AND MPRCD.RNG_LOW_QTY <= " & Math.Abs(SaleQuantity) & vbNewLine)
            rSql.Append("  AND MPRCH.DAT_VLS_YMD <='" & Replace(TargetDate, "'", "''") & "'" & vbNewLine)
            rSql.Append("  AND MPRCH.DAT_VLF_YMD >='" & Replace(TargetDate, "'", "''") & "'" & vbNewLine)
            rSql.Append("ORDER BY MPRCD.RNG_LOW_QTY DESC" & vbNewLine)

            Return rSql.ToString

        End Function

        ''' <summary>
        ''' 購入数量に対してマッチする単価を、価格マスタから取得するための SQL を返却する
        ''' </summary>
        ''' <param name="ItemCode"></param>
        ''' <param name="TargetDate"></param>
        ''' <param name="SaleQuantity"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetMPRCSql(ByVal ItemCode As String, _
                                    ByVal TargetDate As String, _
                                    ByVal SaleQuantity As Decimal, _
                                    ByVal UseKbn As String) As String

            ' Same as the client-specific filter, but with PTN_SET_KBN "2" and no client
            ' condition, so it matches the pattern shared by all clients.
            Dim rSql As New StringBuilder

            rSql.Append("WHERE MPRCH.ITM_ID_CD   = '" & Replace(ItemCode, "'", "''") & "'" & vbNewLine)
            rSql.Append("  AND MPRCH.REC_USE_KBN = '" & Replace(UseKbn, "'", "''") & "'" & vbNewLine)
            rSql.Append("  AND MPRCH.PTN_SET_KBN = '2'" & vbNewLine)
            rSql.Append("  AND MPRCD.RNG_LOW_QTY <= " & Math.Abs(SaleQuantity) & vbNewLine)
            rSql.Append("  AND MPRCH.DAT_VLS_YMD <='" & Replace(TargetDate, "'", "''") & "'" & vbNewLine)
            rSql.Append("  AND MPRCH.DAT_VLF_YMD >='" & Replace(TargetDate, "'", "''") & "'" & vbNewLine)
            rSql.Append("ORDER BY MPRCD.RNG_LOW_QTY DESC" & vbNewLine)

            Return rSql.ToString

        End Function

        ''' <summary>
        ''' 品目マスタ 情報取得
        ''' </summary>
        ''' <param name="ItemCode"></param>
        ''' <param name="TargetDate"></param>
        ''' <remarks></remarks>
        Private Sub SetMITM(ByVal ItemCode As String, _
                            ByVal TargetDate As String)

            Dim sql As StringBuilder
            ' The item master table name is shared with GetMITMPrice, so either method overwrites
            ' the other's rows.
            Dim dtName As String = DORTAZO.Common.ST2TableInfo.GetTableName(TBLIdx.ID_MITM)

            Try

                sql = New StringBuilder
                sql.Append(" SELECT " & vbNewLine)
                sql.Append("        ITM_ID_CD,          -- 品目コード" & vbNewLine)
                sql.Append("        ITM_GEN_SEQ,        -- 品目世代" & vbNewLine)
                sql.Append("        ITM_ID_NM,          -- 品目名称" & vbNewLine)
                sql.Append("        ITM_TXI_PRC_S,      -- 税込販売単価" & vbNewLine)
                sql.Append("        ITM_TXE_PRC_S,      -- 税抜販売単価" & vbNewLine)
                sql.Append("        ITM_TXI_PRC_P,      -- 税込仕入単価" & vbNewLine)
                sql.Append("        ITM_TXE_PRC_P,      -- 税抜仕入単価" & vbNewLine)
                sql.Append("        ITM_CTX_KBN_S,      -- 税適用区分(販売)" & vbNewLine)
                sql.Append("        ITM_CTX_KBN_P       -- 税適用区分(仕入)" & vbNewLine)
                sql.Append(" FROM MITM" & vbNewLine)
                ' The subquery picks the highest ITM_GEN_SEQ whose ITM_VLS_YMD is on or before
                ' TargetDate. For example, with generation 1 valid from 20040101, generation 2
                ' from 20040701 and TargetDate 20040501, generation 1 is chosen.
                sql.Append(" WHERE ITM_ID_CD = '" & Replace(ItemCode, "'", "''") & "' " & vbNewLine)
                sql.Append("   AND ITM_GEN_SEQ = ")
                sql.Append("          (SELECT MAX(ITM_GEN_SEQ) " & vbNewLine)
                sql.Append("           FROM MITM tITM" & vbNewLine)
                sql.Append("           WHERE tITM.ITM_ID_CD = '" & Replace(ItemCode, "'", "''") & "' " & vbNewLine)
                sql.Append("             AND tITM.ITM_VLS_YMD <= '" & Replace(TargetDate, "'", "''") & "' )" & vbNewLine)
                ' REC_DEL_FLG is checked only on the chosen generation, not inside the subquery,
                ' so if that generation is not flagged "1" no row is returned and callers get 0.
                sql.Append("   AND REC_DEL_FLG = '1' ")

                Me.ClearDataTable(dtName)
                Me.CreateDataTable(sql.ToString, dtName)

            Catch ex As System.Exception
                ' On a failed query the table is cleared, so the callers' IsTable check treats the
                ' item as not found.
                Me.ClearDataTable(dtName)
            End Try

        End Sub

        ''' <summary>
        ''' 棚卸情報(TINV)を取得する
        ''' </summary>
        ''' <param name="ItemCode"></param>
        ''' <param name="WarehouseCode"></param>
        ''' <param name="TargetDate"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetTINVPrice(ByVal ItemCode As String, _
                                      ByVal WarehouseCode As String, _
                                      ByVal TargetDate As String) As Decimal

            Dim sql As StringBuilder
            ' The inventory table is keyed by item and warehouse; rows are taken for months up to
            ' TargetDate, newest first.
            Dim dtTINV As String = DORTAZO.Common.ST2TableInfo.GetTableName(TBLIdx.ID_TINV)

            Try

                sql = New StringBuilder
                ' NVL turns a null ASS_LST_PRC into 0, which GetCPrice treats the same as a
                ' missing row.
                sql.Append("SELECT NVL(T.ASS_LST_PRC,0) ITM_CST_PRC  " & vbNewLine)
                sql.Append("FROM TINV T                                       -- 棚卸テーブル  " & vbNewLine)
                sql.Append("WHERE T.ITM_ID_CD  = '" & Replace(ItemCode, "'", "''") & "'           -- 品目コード" & vbNewLine)
                sql.Append("  AND T.WRH_ID_CD  = '" & Replace(WarehouseCode, "'", "''") & "'     -- 倉庫コード " & vbNewLine)
                sql.Append("  AND T.INV_ID_YM <= '" & Replace(TargetDate, "'", "''") & "'         -- 対象日 " & vbNewLine)
                sql.Append("ORDER BY T.INV_ID_YM Desc ")

                Me.ClearDataTable(dtTINV)
                Me.CreateDataTable(sql.ToString, dtTINV)

            Catch ex As System.Exception
                Me.ClearDataTable(dtTINV)
            End Try

            ' The read happens after the Try, so a failed query, whose table was cleared, still
            ' ends in 0 here.
            If ST2DBUtil.IsTable(ST2Ds.Tables(dtTINV)) Then
                Return ST2Ds.Tables(dtTINV).Rows.Item(0)("ITM_CST_PRC")
            Else
                Return 0
            End If

        End Function

        ''' <summary>
        ''' 入力された品目コードを基に原価単価を返却する
        ''' </summary>
        ''' <param name="ItemCode"></param>
        ''' <param name="TargetDate"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetMITMPrice(ByVal ItemCode As String, _
                                      ByVal TargetDate As String) As Decimal

            ' sRes is assigned only when a row exists; otherwise 0 is returned directly.
            Dim sRes As Decimal
            Dim sql As StringBuilder
            Dim dtName As String = DORTAZO.Common.ST2TableInfo.GetTableName(TBLIdx.ID_MITM)

            Try

                sql = New StringBuilder
                sql.Append(" SELECT " & vbNewLine)
                sql.Append("        ITM_ID_CD,          -- 品目コード" & vbNewLine)
                sql.Append("        ITM_GEN_SEQ,        -- 品目世代" & vbNewLine)
                sql.Append("        ITM_ID_NM,          -- 品目名称" & vbNewLine)
                ' Uses the same generation selection and deletion-flag rule as SetMITM, but reads
                ' the standard cost column.
                sql.Append("        STD_CST_PRC,        -- 標準原単価" & vbNewLine)
                sql.Append("        UNT_CNV_QTY         -- 単位変換量" & vbNewLine)
                sql.Append(" FROM MITM" & vbNewLine)
                sql.Append(" WHERE ITM_ID_CD = '" & Replace(ItemCode, "'", "''") & "' " & vbNewLine)
                sql.Append("   AND ITM_GEN_SEQ = ")
                sql.Append("          (SELECT MAX(ITM_GEN_SEQ) " & vbNewLine)
                sql.Append("           FROM MITM tITM" & vbNewLine)
                sql.Append("           WHERE tITM.ITM_ID_CD = '" & Replace(ItemCode, "'", "''") & "' " & vbNewLine)
                sql.Append("             AND tITM.ITM_VLS_YMD <= '" & Replace(TargetDate, "'", "''") & "' )" & vbNewLine)
                sql.Append("   AND REC_DEL_FLG = '1' ")

                Me.ClearDataTable(dtName)
                Me.CreateDataTable(sql.ToString, dtName)

            Catch ex As System.Exception
                Me.ClearDataTable(dtName)
            End Try

            If ST2DBUtil.IsTable(ST2Ds.Tables(dtName)) Then
                ' The column is converted through CStr and Decimal.Parse rather than cast
                ' directly.
                sRes = Decimal.Parse(CStr(ST2Ds.Tables(dtName).Rows.Item(0)("STD_CST_PRC")))
                Return sRes
            Else
                Return 0
            End If

        End Function


        ''' <summary>
        ''' 課税区分を取得する
        ''' </summary>
        ''' <param name="ItemTaxKbn"></param>
        ''' <param name="ClientTaxKbn"></param>
        ''' <returns></returns>
        ''' <remarks>品目マスタの税区分が 0 の場合、得意先マスタの税区分を返却する。それ以外の場合は品目マスタの区分を返却する</remarks>
        Private Function GetTaxKbn(ByVal ItemTaxKbn As String, _
                                   ByVal ClientTaxKbn As String) As String

            ' "0" on the item means "follow the client". For example, item "0" with client "2"
            ' gives "2", and item "1" with client "2" gives "1".
            Select Case ItemTaxKbn
                Case "0"
                    Return ClientTaxKbn
                Case Else
                    Return ItemTaxKbn
            End Select

        End Function

        ''' <summary>
        ''' 対象金額の内税を計算する
        ''' </summary>
        ''' <param name="targetPrice">対象金額</param>
        ''' <returns>内税</returns>
        ''' <remarks></remarks>
        Public Function GetInclusiveTax(ByVal targetPrice As Long, ByVal targetDate As String) As Integer
            Dim retTax As Decimal
            Dim isNegative As Boolean = False
            Try
                If (targetPrice < 0) Then
                    isNegative = True
                End If
                ' The amount is divided by one plus the rate and 0.5 is added; Decimal.ToInt32
                ' then truncates, which rounds the base amount half up. For example, 1080 at rate
                ' 0.08 gives 1000 + 0.5, which truncates to 1000.
                retTax = CDbl(Decimal.Divide(Math.Abs(targetPrice), (Decimal.One + Me.GetTaxToDecimal(targetDate)))) + 0.5
                ' Tax is the absolute amount minus the rounded base: 1080 - 1000 = 80.
                retTax = Math.Abs(targetPrice) - Decimal.ToInt32(retTax)
                If (isNegative) Then
                    ' The sign is restored afterwards, so -1080 gives -80 and rounding is the same
                    ' for refunds as for sales.
                    Return Decimal.ToInt32(retTax) * -1
                Else
                    Return Decimal.ToInt32(retTax)
                End If
            Catch ex As System.Exception
                ' Any failure returns 0 tax; if GetTax itself fails, it has already shown a
                ' message and returned a 0 rate, which also gives 0 here.
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' 対象金額の本体価格を計算する
        ''' </summary>
        ''' <param name="targetPrice">対象金額</param>
        ''' <returns>本体価格</returns>
        ''' <remarks></remarks>
        Public Function GetSubstancePrice(ByVal targetPrice As Long, ByVal targetDate As String) As Integer
            ' The base amount is the amount minus its inclusive tax, e.g. 1080 - 80 = 1000 at rate
            ' 0.08.
            Return CInt(targetPrice - Me.GetInclusiveTax(targetPrice, targetDate))
        End Function

        ''' <summary>
        ''' 対象金額の外税を計算する
        ''' </summary>
        ''' <param name="targetPrice">対象金額</param>
        ''' <returns>外税</returns>
        ''' <remarks></remarks>
        Public Function GetExclusiveTax(ByVal targetPrice As Long, ByVal targetDate As String) As Integer
            Dim retTax As Decimal
            Dim isNegative As Boolean = False
            Try
                If (targetPrice < 0) Then
                    isNegative = True
                End If
                ' Multiplies by one plus the rate and rounds half up by adding 0.5 and truncating.
                ' For example, 1000 at 0.08 gives 1080.5, which truncates to 1080.
                retTax = CDbl(Decimal.Multiply(Math.Abs(targetPrice), (Decimal.One + GetTaxToDecimal(targetDate)))) + 0.5
                ' Tax is the rounded gross amount minus the absolute amount, 1080 - 1000 = 80; the
                ' sign is then restored as in GetInclusiveTax.
                retTax = Decimal.ToInt32(retTax) - Math.Abs(targetPrice)
                If (isNegative) Then
                    Return Decimal.ToInt32(retTax) * -1
                Else
                    Return Decimal.ToInt32(retTax)
                End If
            Catch ex As System.Exception
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' 計算境界の内税または外税を返します.
        ''' </summary>
        ''' <param name="targetPrice">対象金額</param>
        ''' <param name="targetDate">対象日付</param>
        ''' <param name="itmTaxKbn">品目の税区分</param>
        ''' <param name="cliTaxKbn">得意先の税区分</param>
        ''' <returns>税</returns>
        ''' <remarks></remarks>
        Public Function GetTax(ByVal targetPrice As Long, ByVal targetDate As String, _
                               ByVal itmTaxKbn As String, ByVal cliTaxKbn As String) As Integer
            ' The amount is treated according to the effective category; any category other than
            ' "1", "2" or "9" leaves the function without a Return, giving 0.
            Select Case Me.GetTaxKbn(itmTaxKbn, cliTaxKbn)
                Case "1" '1:内税
                    Return Me.GetInclusiveTax(targetPrice, targetDate)
                Case "2" '2:外税
                    Return Me.GetExclusiveTax(targetPrice, targetDate)
                Case "9" '9:非課税
                    Return 0
                Case Else
            End Select
        End Function

        ''' <summary>
        ''' 計算境界に持っている内容をクリアします.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ClearDetailInfo()
            ' Recreates the list if it is Nothing and then empties it. It should be called before
            ' collecting lines for a new slip, since myDetail persists across calls.
            If IsNothing(myDetail) Then
                myDetail = New ArrayList
            End If
            myDetail.Clear()
        End Sub

        ''' <summary>
        ''' 明細の内容を計算境界に持たせます.
        ''' </summary>
        ''' <param name="di"></param>
        ''' <remarks></remarks>
        Public Sub AddDetailInfo(ByVal di As DetailInfo)
            ' DetailInfo is a Structure, so the list holds a boxed copy; later changes to the
            ' caller's variable do not affect the stored entry.
            myDetail.Add(di)
        End Sub

        ''' <summary>
        ''' 計算境界に持たせた伝票単位の内税の計算を実施します.
        ''' </summary>
        ''' <param name="TargetDate">対象日付</param>
        ''' <returns>伝票単位の内税</returns>
        ''' <remarks></remarks>
        Public Function GetInclusiveTaxCalcDenpyoGoukei(ByVal TargetDate As String) As Integer
            Dim sumPrice As Long = 0
            Dim di As DetailInfo

            For Each di In myDetail
                ' A line counts as tax-included when its item category is "1", or when it is "0"
                ' and its client category is "1", mirroring GetTaxKbn.
                If (di.GetItmTaxKbn = "1") Or _
                   (di.GetItmTaxKbn = "0" And di.GetCliTaxKbn = "1") Then
                    sumPrice += di.GetPrice
                End If
            Next

            ' A zero total returns 0 without reading the tax rate from the database.
            If (sumPrice = 0) Then
                Return 0
            Else
                ' Tax is rounded once on the slip total. For three lines of 100 at 0.08, 300 /
                ' 1.08 = 277.78 rounds to 278, giving tax 22, whereas the line-level method gives
                ' 21.
                Return Me.GetInclusiveTax(sumPrice, TargetDate)
            End If
        End Function

        ''' <summary>
        ''' 計算境界に持たせた明細単位の内税の計算を実施します.
        ''' </summary>
        ''' <returns>明細単位の内税</returns>
        ''' <remarks></remarks>
        Public Function GetInclusiveTaxCalcDenpyoMeisai() As Integer
            Dim sumTax As Integer = 0
            Dim di As DetailInfo

            For Each di In myDetail
                If (di.GetItmTaxKbn = "1") Or _
                   (di.GetItmTaxKbn = "0" And di.GetCliTaxKbn = "1") Then
                    ' Each line is rounded separately with its own date: 100 / 1.08 = 92.59 rounds
                    ' to 93, tax 7, so three lines give 21.
                    sumTax += GetInclusiveTax(di.GetPrice, di.GetTargetDate)
                End If
            Next

            Return sumTax
        End Function

        ''' <summary>
        ''' 計算境界に持たせた伝票単位の外税の計算を実施します.
        ''' </summary>
        ''' <param name="TargetDate">対象日付</param>
        ''' <returns>伝票単位の外税</returns>
        ''' <remarks></remarks>
        Public Function GetExclusiveTaxCalcDenpyoGoukei(ByVal TargetDate As String) As Integer
            Dim sumPrice As Long = 0
            Dim di As DetailInfo

            For Each di In myDetail
                ' A line counts as tax-added when its item category is "2", or when it is "0" and
                ' its client category is "2".
                If (di.GetItmTaxKbn = "2") Or _
                   (di.GetItmTaxKbn = "0" And di.GetCliTaxKbn = "2") Then
                    sumPrice += di.GetPrice
                End If
            Next

            If (sumPrice = 0) Then
                Return 0
            Else
                ' Tax is rounded once on the slip total. For three lines of 15 at 0.08, 45 × 1.08
                ' = 48.6 rounds to 49, giving tax 4, whereas the line-level method gives 3.
                Return Me.GetExclusiveTax(sumPrice, TargetDate)
            End If
        End Function

        ''' <summary>
        ''' 計算境界に持たせた明細単位の外税の計算を実施します.
        ''' </summary>
        ''' <returns>明細単位の外税</returns>
        ''' <remarks></remarks>
        Public Function GetExclusiveTaxCalcDenpyoMeisai() As Integer
            Dim sumTax As Integer = 0
            Dim di As DetailInfo

            For Each di In myDetail
                If (di.GetItmTaxKbn = "2") Or _
                   (di.GetItmTaxKbn = "0" And di.GetCliTaxKbn = "2") Then
                    ' Each line is rounded separately: 15 × 1.08 = 16.2 rounds to 16, tax 1 per
                    ' line.
                    sumTax += GetExclusiveTax(di.GetPrice, di.GetTargetDate)
                End If
            Next

            Return sumTax
        End Function

        ''' <summary>
        ''' TAXマスタから有効な消費税率を取得します.(整数型)
        ''' </summary>
        ''' <param name="targetDate">対象日付</param>
        ''' <returns>消費税率(整数型)</returns>
        ''' <remarks></remarks>
        Private Function GetTaxToRate(ByVal targetDate As String) As Integer
            ' CInt rounds the rate to the nearest integer, with halves going to the even
            ' neighbour.
            Return CInt(Me.GetTax(targetDate))
        End Function

        ''' <summary>
        ''' TAXマスタから有効な消費税率を取得します.(小数型)
        ''' </summary>
        ''' <param name="targetDate">対象日付</param>
        ''' <returns>消費税率(小数型)</returns>
        ''' <remarks></remarks>
        Private Function GetTaxToDecimal(ByVal targetDate As String) As Decimal
            ' The percentage is divided by 100 and rounded to two decimals through the format
            ' string, e.g. a stored 8 becomes 0.08.
            Return Decimal.Parse(Format(Me.GetTax(targetDate) / 100, "#,###.00"))
        End Function

        ''' <summary>
        ''' TAXマスタから有効な消費税率を取得します.(小数型)
        ''' </summary>
        ''' <param name="targetDate">対象日付</param>
        ''' <returns>消費税率(小数型)</returns>
        ''' <remarks></remarks>
        Public Function GetTax(ByVal targetDate As String) As Decimal

            Dim tax As Decimal
            Dim st2cmd As ST2Command
            Try
                Dim sql As New StringBuilder
                sql.Append("SELECT TAX_RAT_VAL " & vbNewLine)
                sql.Append("FROM MCTX " & vbNewLine)
                ' Only rates with rank "1", flag "1" and a start date on or before targetDate
                ' qualify. The descending sort makes the scalar result the most recently started
                ' one.
                sql.Append("WHERE CTX_VLS_YMD <= '" & Replace(targetDate, "'", "''") & "'" & vbNewLine)
                sql.Append("  AND CTX_VLD_RNK = '1' " & vbNewLine)
                sql.Append("  AND REC_DEL_FLG = '1' " & vbNewLine)
                sql.Append("ORDER BY CTX_VLS_YMD DESC" & vbTab & vbNewLine)

                ' The connection is opened here and closed in the Finally block on both the
                ' success and the error path.
                ST2Db.CnOpen()
                st2cmd = ST2Db.CreateCommand(sql.ToString)
                tax = st2cmd.ExecuteScalar
                If (IsNothing(tax)) Then : tax = 0 : End If
                Return tax
            Catch ex As System.Exception
                ST2ErrorManager.WriteLog(ex)
                ST2Message2.Show("SYS012", "", ST2ErrorManager.GetErrorInfo(ex))
                ' On error the rate is 0, so tax functions that use it produce 0 tax.
                Return 0
            Finally
                ST2Db.CnClose()
            End Try

        End Function

        ''' <summary>
        ''' 前回の月次処理実績日付を取得する
        ''' </summary>
        ''' <returns>前回の月次処理実績日付</returns>
        ''' <remarks></remarks>
        Public Function GetLastMonthlyProcessingDate() As String

            Dim st2cmd As ST2Command
            Dim procDate As String
            Dim wDate As DateTime
            Dim lastDay As String

            Try
                Dim sql As New StringBuilder
                ' The newest CLA_ID_YM is read as a year-month string whose first six characters
                ' are the year and month.
                sql.Append("SELECT CLA_ID_YM " & vbNewLine)
                sql.Append("FROM THCLA " & vbNewLine)
                sql.Append("ORDER BY CLA_ID_YM DESC" & vbNewLine)

                ST2Db.CnOpen()
                st2cmd = ST2Db.CreateCommand(sql.ToString)

                procDate = ST2Db.ExecuteScalar(st2cmd)
                If (IsNothing(procDate)) Then
                    ' When there is no record at all, a fixed minimum date string is returned
                    ' instead.
                    Return "00010101"
                End If

                ' Adding a month to the first of the month and stepping back one day gives the
                ' last day of that month. For example, "200402" gives 2004/03/01, then 2004/02/29,
                ' so "29" is appended to make "20040229".
                wDate = Date.Parse(procDate.Substring(0, 4) & "/" & procDate.Substring(4, 2) & "/" & "01").AddMonths(1)
                lastDay = Format(wDate.AddDays(-1), "yyyy/MM/dd").ToString.Substring(8, 2)

                Return procDate & lastDay

            Catch ex As System.Exception
                ST2ErrorManager.WriteLog(ex)
                ' After the message the function ends without a Return, so the caller receives
                ' Nothing.
                ST2Message2.Show("SYS012", "", ST2ErrorManager.GetErrorInfo(ex))
            Finally
                ST2Db.CnClose()
            End Try

        End Function

        ''' <summary>
        ''' 注釈：取引先区分マスタの集約サイクル、取引先マスタ20レコード目の締日、支払日に対応した日付を返します
        ''' 　　　例：集約サイクル(2:月次) 締日(99:月末)  支払日(2:翌月) → 20040831
        ''' 　　　例：集約サイクル(2:月次) 締日( 5:5日) 　支払日(2:翌月) → 20040905
        ''' </summary>
        ''' <param name="TargetDate">対象日付(yyyyMMdd)</param>
        ''' <param name="BundleDate">締日(1～27日,99末) (99:月末)</param>
        ''' <param name="Cycle">集約サイクル(0.1:週次 2:月次 3:旬次 9:未設定) (2:月次)</param>
        ''' <param name="NextKbn">翌月翌旬翌週区分(0:当月･同一 1:翌月-1旬-1週 2:翌々月-2旬-2週) (1:翌月)</param>
        ''' <returns>支払日付(yyyyMMdd)   </returns>
        ''' <remarks>
        ''' 1.ひとまず集約サイクルを月次(2)に準拠
        ''' </remarks>
        Public Function GetBundleDate(ByVal TargetDate As String, ByVal BundleDate As String, ByVal Cycle As String, ByVal NextKbn As Integer) As String

            Dim counter As Integer
            Dim wDate As Date
            Dim retDate As String = Nothing
            Dim chkBundleDate As String
            Dim chkTargetDate As String

            Try
                ' A blank date, or one that is not exactly eight numeric characters, leaves the
                ' Try early and returns Nothing.
                If TargetDate.ToString.Trim = "" Then : Exit Try : End If
                If Not (TargetDate.ToString.Length = 8 And IsNumeric(TargetDate)) Then : Exit Try : End If

                '締日が存在しない場合
                If Integer.Parse(BundleDate) > 27 Then
                    ' Any closing day above 27 is treated as month end ("99"); a non-numeric
                    ' BundleDate throws and returns Nothing.
                    chkBundleDate = "99"
                    '締日が存在する場合
                Else
                    ' Padding to two digits makes the string comparison below agree with numeric
                    ' order, e.g. "05" against "15".
                    chkBundleDate = Integer.Parse(BundleDate).ToString("00")
                End If

                chkTargetDate = TargetDate.ToString.Substring(6, 2)

                ' A target day on or before the closing day stays in the cycle NextKbn months
                ' ahead; a later day moves one month further. For example, target 20040815 with
                ' closing day 5 and NextKbn 0 gives counter 1.
                If chkTargetDate <= chkBundleDate Then
                    counter = NextKbn
                ElseIf chkTargetDate > chkBundleDate Then
                    counter = NextKbn + 1
                End If

                ' The eight-digit string is converted to a Date and then shifted by counter
                ' months; AddMonths clamps the day, e.g. 20040131 plus one month becomes
                ' 2004/02/29.
                wDate = (DORTAZO.Common.Util.ST2DateUtil.ConvDateStringToWithSlash(TargetDate))
                wDate = wDate.AddMonths(counter)

                If chkBundleDate = "99" Then
                    ' For month end the day becomes the last day of the shifted month, e.g.
                    ' 20040815 with closing day 99 and NextKbn 0 gives 20040831.
                    wDate = New Date(wDate.Year, wDate.Month, Date.DaysInMonth(wDate.Year, wDate.Month))
                Else
                    ' Otherwise the day becomes the closing day, e.g. September and "05" give
                    ' 20040905. A closing day of 0 makes this constructor throw, which returns
                    ' Nothing.
                    wDate = New Date(wDate.Year, wDate.Month, chkBundleDate)
                End If

                retDate = Format(wDate, "yyyyMMdd")

            Catch ex As System.Exception
                retDate = Nothing
            End Try

            Return retDate

        End Function

        ''' <summary>
        ''' Holds one detail line's amount, date and item and client tax categories. Values are set
        ''' only by the constructor and read through the getters by the slip-level and line-level
        ''' tax totals.
        ''' </summary>
        Public Structure DetailInfo
            ''' <summary>明細単位の金額</summary>
            Private mPrice As Long
            ''' <summary>対象日付</summary>
            Private mTargetDate As String
            ''' <summary>品目の税区分</summary>
            Private mItmTaxKbn As String
            ''' <summary>得意先の税区分</summary>
            Private mCliTaxKbn As String

            ''' <summary>
            ''' 明細単位の情報のコンストラクタ.
            ''' </summary>
            ''' <param name="Price">明細単位の金額</param>
            ''' <param name="TargetDate">対象日付</param>
            ''' <param name="ItmTaxKbn">品目の税区分</param>
            ''' <param name="CliTaxKbn">得意先の税区分</param>
            ''' <remarks></remarks>
            Public Sub New(ByVal Price As Long, ByVal TargetDate As String, ByVal ItmTaxKbn As String, ByVal CliTaxKbn As String)
                mPrice = Price
                mTargetDate = TargetDate
                mItmTaxKbn = ItmTaxKbn
                mCliTaxKbn = CliTaxKbn
            End Sub

            ''' <summary>
            ''' 明細単位の金額を返します.
            ''' </summary>
            ''' <returns>明細単位の金額</returns>
            ''' <remarks></remarks>
            Public Function GetPrice() As Long
                Return mPrice
            End Function

            ''' <summary>
            ''' 対象日付を返します.
            ''' </summary>
            ''' <returns>対象日付</returns>
            ''' <remarks></remarks>
            Public Function GetTargetDate() As String
                Return mTargetDate
            End Function

            ''' <summary>
            ''' 品目の税区分を返します.
            ''' </summary>
            ''' <returns>品目の税区分</returns>
            ''' <remarks></remarks>
            Public Function GetItmTaxKbn() As String
                Return mItmTaxKbn
            End Function

            ''' <summary>
            ''' 得意先の税区分を返します.
            ''' </summary>
            ''' <returns>得意先の税区分</returns>
            ''' <remarks></remarks>
            Public Function GetCliTaxKbn() As String
                Return mCliTaxKbn
            End Function
        End Structure

    End Class

End Namespace
