Imports DORTAZO
Imports DORTAZO.Common
Imports DORTAZO.Common.App
Imports DORTAZO.Database

' D3-D8 against the database stand-in, through the framework as an application calls it
Public Class DatabaseTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so TestEnv.Init runs before every
    ''' test here.
    ''' </summary>
    Public Sub New()
        TestEnv.Init()
    End Sub

    <Fact>
    Public Sub D3_QueriesReadersAdaptersAndServerTime()
        ' Clearing the T3 rows first makes the counts below exact and lets the test run again on
        ' the same data.
        TestEnv.Sql("DELETE FROM MSND WHERE SND_CLS_KBN = 'T3'")
        Dim db As New ST2DBAccess
        db.CnOpen()
        ' The INSERT selects from a two-row VALUES list, so ExecuteNonQuery reports 2 affected
        ' rows; each name is 'N' joined to its code, giving NA and NB.
        Assert.Equal(2, db.ExecuteNonQuery("INSERT INTO MSND (SND_CLS_KBN, SND_ID_CD, SND_ID_NM) SELECT 'T3', x, 'N' || x FROM (VALUES ('A'), ('B')) v(x)"))
        ' ExecuteScalar returns an Object, so the COUNT(*) is converted with CInt before it is
        ' compared.
        Assert.Equal(2, CInt(db.ExecuteScalar(db.CreateCommand("SELECT COUNT(*) FROM MSND WHERE SND_CLS_KBN = 'T3'"))))
        ' The reader's query is ordered by code, so the first Read lands on code A, whose name is
        ' NA.
        Using dr As IDataReader = db.ExecuteReader(db.CreateCommand("SELECT SND_ID_NM FROM MSND WHERE SND_CLS_KBN = 'T3' ORDER BY SND_ID_CD"))
            Assert.True(dr.Read())
            Assert.Equal("NA", dr("SND_ID_NM"))
        End Using
        Dim ds As New DataSet
        ' Fill returns the number of rows it loaded into the table named MSND in ds, here the two
        ' T3 rows.
        Assert.Equal(2, db.Fill(ds, "MSND", db.CreateDataAdapter("SELECT * FROM MSND WHERE SND_CLS_KBN = 'T3'")))
        Assert.Equal("NB", ds.Tables("MSND").Rows(1)("SND_ID_NM"))
        ' The framework connection is closed before a second connection is opened on the same
        ' connection string.
        db.CnClose()
        ' An open provider connection can be wrapped, and names its database.
        Using raw As New Odbc.OdbcConnection(ST2App.GetSystemInfo().GetConnectString())
            ' ST2Connection wraps the provider connection, and Open and Database are called
            ' through the wrapper, not on raw.
            Dim wrapped As New ST2Connection(raw)
            wrapped.Open()
            Assert.Equal("st2", wrapped.Database())
            wrapped.Close()
        End Using

        Dim info As ST2SystemInfo = ST2App.GetSystemInfo()
        ' GetNowDate is compared with the local date as yyyyMMdd, for example 20240510.
        Assert.Equal(Date.Now.ToString("yyyyMMdd"), info.GetNowDate())
        ' GetNowTime must be exactly nine digits, with no separators.
        Assert.Matches("^[0-9]{9}$", info.GetNowTime())
    End Sub

    <Fact>
    Public Sub D3_DataTableHelpersCopyAndCreateTables()
        Dim db As New ST2DBAccess
        Dim ds As New DataSet
        db.CnOpen()
        ' CreateDataTable runs the query over db, so it has to be called while the connection is
        ' open; the result is added to ds under the name SPRG.
        ST2DBUtil.CreateDataTable(db, ds, "SPRG", "SELECT * FROM SPRG")
        db.CnClose()
        Assert.True(ds.Tables.Contains("SPRG"))
        ' The copy is checked only by its column count against the source table.
        Dim copy As DataTable = ST2DBUtil.CopyDataTable(ds, "SPRG", "SPRG2")
        Assert.Equal(ds.Tables("SPRG").Columns.Count, copy.Columns.Count)
        ' Renaming a table to its own name keeps it in its DataSet.
        ST2DBUtil.ChangeDataTable(ds, "SPRG", "SPRG")
        ' This overload takes the DataTable itself instead of the DataSet and a table name.
        ST2DBUtil.ChangeDataTable(ds.Tables("SPRG"), "SPRG")
        ' Assert.Same checks that the table still belongs to the very same DataSet object after
        ' both renames.
        Assert.Same(ds, ds.Tables("SPRG").DataSet)
    End Sub

    <Fact>
    Public Sub D4_TransactionHoldsTheLockUntilCommitOrRollback()
        ' The lock table and THCLA are emptied so every count below is absolute.
        TestEnv.Sql("DELETE FROM SLCK", "DELETE FROM THCLA")
        Dim db As New ST2DBAccess
        db.CnOpen()
        db.BeginTrans()
        ' The lock row is counted through TestEnv.Sql, outside db's transaction, so it has to be
        ' visible there while the transaction is still open.
        Assert.Equal(1, CInt(TestEnv.Sql("SELECT COUNT(*) FROM SLCK")))
        ' A second writer is refused while the lock is held.
        Dim other As New ST2DBAccess
        other.CnOpen()
        ' A second ST2DBAccess that tries to begin a transaction while db holds the lock gets a
        ' DbLockException.
        Assert.Throws(Of DORTAZO.Exception.DbLockException)(Sub() other.BeginTrans())
        other.CnClose()
        db.ExecuteNonQuery("INSERT INTO THCLA (CLA_ID_YM) VALUES ('202401')")
        ' Commit removes the lock row and keeps the 202401 insert, as the two counts below show.
        db.CommitTrans()
        Assert.Equal(0, CInt(TestEnv.Sql("SELECT COUNT(*) FROM SLCK")))
        Assert.Equal(1, CInt(TestEnv.Sql("SELECT COUNT(*) FROM THCLA")))

        db.BeginTrans()
        db.ExecuteNonQuery("INSERT INTO THCLA (CLA_ID_YM) VALUES ('202402')")
        ' The rollback discards 202402, so it is missing from the final count.
        db.RollBackTrans()
        ' A split commit goes on in a new transaction.
        db.BeginTrans()
        db.ExecuteNonQuery("INSERT INTO THCLA (CLA_ID_YM) VALUES ('202403')")
        ' CommitTrans(True) commits 202403 and opens a new transaction, so the 202404 insert falls
        ' into that transaction and the rollback below undoes it.
        db.CommitTrans(True)
        db.ExecuteNonQuery("INSERT INTO THCLA (CLA_ID_YM) VALUES ('202404')")
        db.RollBackTrans()
        db.CnClose()
        Assert.Equal(0, CInt(TestEnv.Sql("SELECT COUNT(*) FROM SLCK")))
        ' The two rows left are 202401 and 202403.
        Assert.Equal(2, CInt(TestEnv.Sql("SELECT COUNT(*) FROM THCLA")))
        ' Commit with no transaction begun does nothing.
        Dim idle As New ST2DBAccess
        ' idle never opened a connection or a transaction, and CommitTrans must return without
        ' throwing.
        idle.CommitTrans()
    End Sub

    <Fact>
    Public Sub D5_CommandBuilderUpdateStampsRowsAndRefusesAChangedRow()
        ' SLCK is cleared so that a lock row left by another test cannot make BeginTrans fail
        ' here.
        TestEnv.Sql("DELETE FROM SLCK", "DELETE FROM SPRG WHERE PRG_ID_CD LIKE 'T5%'")
        Dim db As New ST2DBAccess
        Dim ds As New DataSet
        db.CnOpen()
        ' The adapter is kept because InitCommandBuilder below builds its commands from this same
        ' adapter.
        Dim da As ST2DataAdapter = db.CreateDataAdapter("SELECT * FROM SPRG")
        db.Fill(ds, "SPRG", da)
        Dim tbl As DataTable = ds.Tables("SPRG")
        ' Setting the key from TBLIdx.SYS_SPRG gives the table a primary key on PRG_ID_CD, which
        ' Rows.Find needs later.
        ST2DBUtil.SetPrimaryKeys(tbl, TBLIdx.SYS_SPRG)
        Assert.Equal("prg_id_cd", tbl.PrimaryKey(0).ColumnName.ToLower())
        ' Values are placed by position, so T5A and the name go into the first two columns.
        tbl.Rows.Add("T5A", "画面A")
        ST2DBUtil.SetUpdateInfo(tbl, "TEST")
        Dim cb As ST2CommandBuilder = db.InitCommandBuilder(da)
        db.BeginTrans()
        ' UpdateByCommandBuilder returns the number of rows written, one for the added row.
        Assert.Equal(1, db.UpdateByCommandBuilder(ds, "SPRG", cb))
        db.CommitTrans()
        ' The creator column holds EXAMPLE rather than the TEST passed to SetUpdateInfo.
        Assert.Equal("EXAMPLE", TestEnv.Sql("SELECT REC_CRE_USR FROM SPRG WHERE PRG_ID_CD = 'T5A'"))
        ' AcceptChanges marks the row unchanged, so the next update sends only the name edit.
        tbl.AcceptChanges()

        ' Another writer changes the row after the fill: the update is refused.
        TestEnv.Sql("UPDATE SPRG SET REC_UPD_HMS = '000000000' WHERE PRG_ID_CD = 'T5A'")
        tbl.Rows.Find("T5A")("PRG_ID_NM") = "画面B"
        ST2DBUtil.SetUpdateInfo(tbl, "TEST")
        ' The builder is built again for the second update.
        cb = db.InitCommandBuilder(da)
        db.BeginTrans()
        ' The stored REC_UPD_HMS no longer matches the copy held in tbl, so the update is refused
        ' with a DbUpdateException.
        Assert.Throws(Of DORTAZO.Exception.DbUpdateException)(Sub() db.UpdateByCommandBuilder(ds, "SPRG", cb))
        db.RollBackTrans()
        db.CnClose()
        ' After the rollback, the stored name is still the first one.
        Assert.Equal("画面A", TestEnv.Sql("SELECT PRG_ID_NM FROM SPRG WHERE PRG_ID_CD = 'T5A'"))
    End Sub

    <Fact>
    Public Sub D6_TemporaryNumbersLeaveTheCounterAndPermanentOnesAdvanceIt()
        ' The counter starts at 41 with prefix A and 5 digits, so the next number is A followed by
        ' 00042.
        TestEnv.Sql("DELETE FROM MATN WHERE ATN_ID_CD = 'T6'", "INSERT INTO MATN (ATN_ID_CD, ATN_PRE_VAL, ATN_DGT_QTY, ATN_ACQ_NO) VALUES ('T6', 'A', 5, 41)")
        Dim db As New ST2DBAccess
        Dim mgr As New ST2AutoNoManager("T6")
        db.CnOpen()
        ' A temporary number is the counter plus one, formatted (41 + 1 gives A00042), and the
        ' stored counter is not changed.
        Assert.Equal("A00042", mgr.GetTemporaryNo(db))
        ' Asking for two numbers gives 42 and 43, both still counted from 41.
        Assert.Equal(New String() {"A00042", "A00043"}, mgr.GetTemporaryNo(db, 2))
        ' A permanent number returns A00042 and stores 42, so the next temporary number is 43, and
        ' the final check reads 42.
        Assert.Equal("A00042", mgr.GetPermanentNo(db))
        Assert.Equal("A00043", mgr.GetTemporaryNo(db))
        db.CnClose()
        Assert.Equal(42, CInt(TestEnv.Sql("SELECT ATN_ACQ_NO FROM MATN WHERE ATN_ID_CD = 'T6'")))
    End Sub

    <Fact>
    Public Sub D7_RightsComeFromTheUsersRoleOnTheScreen()
        ' Role T7 may only view T7REF (update flag 0, reference flag 1) and has both flags 0 on
        ' T7NONE.
        TestEnv.Sql("DELETE FROM SMNU WHERE ROL_ID_KBN = 'T7'", "DELETE FROM MUSR WHERE USR_ID_CD = 'T7USER'",
                    "INSERT INTO MUSR (USR_ID_CD, ROL_ID_KBN) VALUES ('T7USER', 'T7')",
                    "INSERT INTO SMNU (ROL_ID_KBN, PRG_ID_CD, UPD_CTL_FLG, REF_CTL_FLG) VALUES ('T7', 'T7REF', '0', '1')",
                    "INSERT INTO SMNU (ROL_ID_KBN, PRG_ID_CD, UPD_CTL_FLG, REF_CTL_FLG) VALUES ('T7', 'T7NONE', '0', '0')")
        Assert.Equal("T7", ST2AuthorityManager.GetUserAuthorityID("T7USER").Trim())
        ' The row comes from SMNU for the role of the given user and the given screen.
        Dim row As DataRow = ST2AuthorityManager.GetFormAuthorityRow("T7USER", "T7REF")
        Assert.False(ST2AuthorityManager.IsModifyAbleForm(row))
        Assert.True(ST2AuthorityManager.IsRefAbleForm(row))
        ' A reference flag of 1 alone is enough to make the screen usable, even with the update
        ' flag at 0.
        Assert.True(ST2AuthorityManager.IsUseableForm(row))
        Assert.False(ST2AuthorityManager.IsUseableForm(ST2AuthorityManager.GetFormAuthorityRow("T7USER", "T7NONE")))
        ' A screen with no SMNU row for the role gives Nothing, not an empty row.
        Assert.Null(ST2AuthorityManager.GetFormAuthorityRow("T7USER", "NOSUCH"))
    End Sub

    <Fact>
    Public Sub D8_CompanyInformationIsReadFromSPRM()
        TestEnv.Sql("DELETE FROM SPRM WHERE ORG_ID_NO = 'T8'",
                    "INSERT INTO SPRM (ORG_ID_NO, ORG_ID_NM1, ORG_ID_NM2, ORG_ID_ABB, FIS_BGN_MM, WRH_DRC_CD, ITM_FRG_CD, CLA_STU_DD) VALUES ('T8', '株式会社テスト', '本社', 'テスト', '04', 'W1', 'FRG', '20')")
        Dim db As New ST2DBAccess
        Dim info As New ST2CompanyInfo
        db.CnOpen()
        ' The T8 row is read while db is open, and the getters are called after CnClose, so they
        ' return the values read here.
        info.SetCompanyInfo("T8", db)
        db.CnClose()
        Assert.Equal("株式会社テスト", info.GetCompanyName1())
        Assert.Equal("04", info.GetFinancialStartMonth())
        Assert.Equal("W1", info.GetDirectWarehouseCode())
        ' GetFinancialClaStuDd returns the CLA_STU_DD column, 20 in the inserted row.
        Assert.Equal("20", info.GetFinancialClaStuDd())
    End Sub

End Class
