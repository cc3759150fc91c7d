Imports DORTAZO.Frame.Logics
Imports DORTAZO.Frame.Logics.Common

' D12 business lookups through MAINLogic and its COMLogic, as a screen calls them
Public Class LookupTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this runs before every test. It first deletes
    ''' the rows this class inserts, chosen by code 'K1', program 'L1', class 'L' and items starting
    ''' with 'L'. It also empties MCTX and THCLA completely. Then it reinserts everything, so each
    ''' test reads the same tax rates, closings and prices however earlier runs left the database.
    ''' </summary>
    Public Sub New()
        TestEnv.Init()
        TestEnv.Sql("DELETE FROM MSND WHERE SND_CLS_KBN = 'K1'", "DELETE FROM SPRG WHERE PRG_ID_CD = 'L1'",
            "DELETE FROM MTRST WHERE TRN_CLS_KBN = 'L'", "DELETE FROM MTRKB WHERE TRN_CLS_KBN = 'L'",
            "DELETE FROM MITM WHERE ITM_ID_CD LIKE 'L%'", "DELETE FROM MPRCH WHERE ITM_ID_CD LIKE 'L%'", "DELETE FROM MPRCD WHERE ITM_ID_CD LIKE 'L%'",
            "DELETE FROM TINV WHERE ITM_ID_CD LIKE 'L%'", "DELETE FROM MCTX", "DELETE FROM THCLA",
            "INSERT INTO MSND (SND_CLS_KBN, SND_ID_CD, SND_ID_NM) VALUES ('K1', '1', '現金'), ('K1', '2', '振込')",
            "INSERT INTO MSND (SND_CLS_KBN, SND_ID_CD, SND_ID_NM, REC_DEL_FLG) VALUES ('K1', '3', '削除済', '9')",
            "INSERT INTO SPRG (PRG_ID_CD, TRN_PTN_KBN, TRN_CLS_KBN) VALUES ('L1', '01', 'L')",
            "INSERT INTO MTRST (TRN_CLS_KBN, TRN_PTN_KBN, TRN_ID_KBN, TRN_DFL_FLG) VALUES ('L', '01', '10', '0'), ('L', '01', '20', '1'), ('L', '01', '05', '0')",
            "INSERT INTO MTRKB (TRN_CLS_KBN, TRN_ID_KBN, TRN_ID_NM, STC_CTL_FLG) VALUES ('L', '10', '売上', '1'), ('L', '20', '返品', '0'), ('L', '05', '値引', '1')",
            "INSERT INTO MITM (ITM_ID_CD, ITM_GEN_SEQ, ITM_VLS_YMD, ITM_TXI_PRC_S, ITM_TXE_PRC_S, ITM_TXI_PRC_P, ITM_TXE_PRC_P, STD_CST_PRC) VALUES " &
                "('L1', 1, '20200101', 110, 100, 55, 50, 40), ('L1', 2, '20240101', 220, 200, 66, 60, 41), ('L2', 1, '20200101', 330, 300, 0, 0, 30)",
            "INSERT INTO MPRCH (ITM_ID_CD, REC_USE_KBN, PTN_ID_NO, PTN_SET_KBN, CLI_ID_CD, DAT_VLS_YMD, DAT_VLF_YMD) VALUES " &
                "('L1', '1', 'P01', '2', '', '20200101', '20991231'), ('L1', '1', 'P02', '1', 'CL1', '20200101', '20991231')",
            "INSERT INTO MPRCD (ITM_ID_CD, REC_USE_KBN, PTN_ID_NO, PTN_LIN_SEQ, RNG_LOW_QTY, ITM_TXI_PRC, ITM_TXE_PRC) VALUES " &
                "('L1', '1', 'P01', 1, 1, 99, 90), ('L1', '1', 'P01', 2, 10, 88, 80), ('L1', '1', 'P02', 1, 1, 77, 70)",
            "INSERT INTO TINV (INV_ID_YM, WRH_ID_CD, ITM_ID_CD, ASS_LST_PRC) VALUES ('202403', 'W1', 'L1', 45.5), ('202405', 'W1', 'L1', 46.5)",
            "INSERT INTO MCTX (CTX_VLS_YMD, CTX_VLD_RNK, TAX_RAT_VAL) VALUES ('20140401', '1', 8), ('20191001', '1', 10)",
            "INSERT INTO THCLA (CLA_ID_YM) VALUES ('202312'), ('202402')")
    End Sub

    <Fact>
    Public Sub D12_ComboDataComesFromMSND()
        Dim lg As New MAINLogic
        ' SetCBData loads the K1 entries before GetCBData and GetCBDataNm read them.
        lg.SetCBData("K1")
        Dim list As ArrayList = lg.GetCBData("K1", True)
        ' K1 has three MSND rows, but '3' carries REC_DEL_FLG '9'. Three entries are expected
        ' because the list is a blank entry (checked next) plus codes '1' and '2'.
        Assert.Equal(3, list.Count)
        Assert.Equal("", CType(list(0), DORTAZO.Common.ComboData).CodeData)
        Assert.Equal("振込", lg.GetCBDataNm("K1", "2"))
        ' The deleted code '3' yields an empty name rather than '削除済'.
        Assert.Equal("", lg.GetCBDataNm("K1", "3"))
    End Sub

    <Fact>
    Public Sub D12_TransactionClassesAndTheDefaultOne()
        Dim lg As New MAINLogic
        lg.SetMTRKBData("L1")
        Dim list As ArrayList = lg.GetMTRKBArray("L1")
        ' The rows were inserted as 10, 20, 05 but come back in ascending code order. Codes are
        ' trimmed before the comparison.
        Assert.Equal(New String() {"05", "10", "20"}, list.Cast(Of DORTAZO.Common.ComboData).Select(Function(c) c.CodeData.Trim()).ToArray())
        ' The class 'L' comes from SPRG's row for program L1.
        Assert.Equal("L", lg.GetTRNCLSKB("L1").Trim())
        ' '20' is the only MTRST row with TRN_DFL_FLG '1'.
        Assert.Equal("20", lg.GetDefTRNCLSKB("L1").Trim())
        ' MTRKB gives class '05' STC_CTL_FLG '1'.
        Assert.Equal("1", lg.GetTRNIDKB_StcCtl("L1", "05"))
        ' With no default, the lowest code is taken.
        TestEnv.Sql("UPDATE MTRST SET TRN_DFL_FLG = '0' WHERE TRN_CLS_KBN = 'L'")
        ' The default is read from what SetMTRKBData loaded, so the lookup is reloaded after the
        ' UPDATE.
        lg.SetMTRKBData("L1")
        Assert.Equal("05", lg.GetDefTRNCLSKB("L1").Trim())
    End Sub

    <Fact>
    Public Sub D12_UnitPricesPreferTheClientsPatternThenTiersThenTheItemMaster()
        Dim com As COMLogic = New MAINLogic().GetCOMLogi()
        ' Quantity 5 with no client falls in P01's first tier (from quantity 1), giving 90.
        Assert.Equal(90D, com.GetItemSaleUPrice("L1", "20240601", 5, "2", "", "2"))
        ' 25 reaches P01's second tier, which starts at 10, so the price is 80.
        Assert.Equal(80D, com.GetItemSaleUPrice("L1", "20240601", 25, "2", "", "2"))
        ' Quantity 10 sits exactly on the second tier's lower bound. With the fourth argument "1"
        ' the tax-inclusive column 88 comes back instead of 80.
        Assert.Equal(88D, com.GetItemSaleUPrice("L1", "20240601", 10, "1", "", "2"))
        ' CL1 has its own pattern P02, which wins over the shared P01 and gives 70.
        Assert.Equal(70D, com.GetItemSaleUPrice("L1", "20240601", 5, "2", "CL1", "2"))
        ' No quantity, or no pattern: the item master of that date's generation.
        Assert.Equal(200D, com.GetItemSaleUPrice("L1", "20240601", 0, "2", "", "2"))
        ' 20230601 is before generation 2's 20240101, so generation 1's tax-inclusive 110 is used.
        Assert.Equal(110D, com.GetItemSaleUPrice("L1", "20230601", 0, "0", "", "1"))
        ' L2 has no MPRCH pattern, so even with quantity 3 the price is the master's 300.
        Assert.Equal(300D, com.GetItemSaleUPrice("L2", "20240601", 3, "2", "", "2"))
        ' The buy price is ITM_TXE_PRC_P of generation 2, which is 60, not any P01 tier.
        Assert.Equal(60D, com.GetItemBuyUPrice("L1", "20240601", 3, "2", "", "2"))
    End Sub

    <Fact>
    Public Sub D12_CostPriceFromTheLatestStocktakeOrTheStandardCost()
        Dim com As COMLogic = New MAINLogic().GetCOMLogi()
        ' The latest stocktake month not after April 2024 is 202403, which gives 45.5. The 202405
        ' row is later and ignored.
        Assert.Equal(45.5D, com.GetCPrice("L1", "W1", "20240430"))
        Assert.Equal(46.5D, com.GetCPrice("L1", "W1", "20240601"))
        ' L2 has no TINV row, so its STD_CST_PRC of 30 is returned.
        Assert.Equal(30D, com.GetCPrice("L2", "W1", "20240601"))
    End Sub

    <Fact>
    Public Sub D12_TaxRateAndTaxOfASlip()
        Dim com As COMLogic = New MAINLogic().GetCOMLogi()
        Assert.Equal(10D, com.GetTax("20240101"))
        ' 20190930 is the day before the 10% row starts, so the 8% row from 20140401 applies.
        Assert.Equal(8D, com.GetTax("20190930"))
        Assert.Equal(100, com.GetExclusiveTax(1000, "20240101"))
        ' 1100 including tax at 10% holds 1100 × 10 / 110 = 100 of tax.
        Assert.Equal(100, com.GetInclusiveTax(1100, "20240101"))
        ' A negative amount keeps its sign: -1000 gives -100.
        Assert.Equal(-100, com.GetTax(-1000, "20240101", "2", ""))
        Assert.Equal(0, com.GetTax(1000, "20240101", "9", ""))
        ' Details build up on the COMLogic, so the list is emptied before this slip is built.
        com.ClearDetailInfo()
        com.AddDetailInfo(New COMLogic.DetailInfo(105, "20240101", "2", ""))
        com.AddDetailInfo(New COMLogic.DetailInfo(105, "20240101", "0", "2"))
        com.AddDetailInfo(New COMLogic.DetailInfo(1100, "20240101", "1", ""))
        ' The slip-total result 21 matches 10% of 210 taken once. The 1100 line is not counted.
        Assert.Equal(21, com.GetExclusiveTaxCalcDenpyoGoukei("20240101"))
        ' The per-line result 22 matches each 105 giving 10.5, rounded up to 11, twice.
        Assert.Equal(22, com.GetExclusiveTaxCalcDenpyoMeisai())
        Assert.Equal(100, com.GetInclusiveTaxCalcDenpyoGoukei("20240101"))
    End Sub

    <Fact>
    Public Sub D12_LastMonthlyProcessingAndBundleDates()
        Dim com As COMLogic = New MAINLogic().GetCOMLogi()
        ' The latest THCLA month is 202402, and its last day is 29 in the leap year 2004+20.
        Assert.Equal("20240229", com.GetLastMonthlyProcessingDate())
        ' The 10th is on or before closing day 20, so the cycle closes on 0820 and the result is
        ' the 20th one month later.
        Assert.Equal("20040920", com.GetBundleDate("20040810", "20", "1", 1))
        ' The 25th is past the 20th, so the cycle closes on 0920 and the result is 1020.
        Assert.Equal("20041020", com.GetBundleDate("20040825", "20", "1", 1))
        ' Closing day 31 applied one month after January 31 lands on February 29, 2004, the
        ' month's last day.
        Assert.Equal("20040229", com.GetBundleDate("20040131", "31", "1", 1))
        ' A one-digit closing day is compared as a day, not as text.
        Assert.Equal("20241005", com.GetBundleDate("20240810", "5", "2", 1))
        ' A seven-character date returns Nothing.
        Assert.Null(com.GetBundleDate("2004013", "20", "1", 1))
    End Sub

End Class
