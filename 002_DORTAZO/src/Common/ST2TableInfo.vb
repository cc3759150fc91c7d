' Maps a numeric table index to a table name and the column names of that table's primary key. All
' the data lives in one shared array of private TableData entries, built once by the shared field
' initializer the first time the class is used. The two public shared functions turn a TBLIdx
' value into an array position with CInt and read the entry at that position. Nothing is searched
' by name, so an entry's place in the array is its identity. Inserting, removing or reordering
' entries changes which table every later TBLIdx value returns.
Namespace Common
#Region " テーブル定義(ST2TableInfo)"
''' <summary>
''' Used only through its shared functions, so callers need no instance. The array and both lookups
''' are Shared, so every caller in the process reads the same table.
''' </summary>
Public Class ST2TableInfo
    Private mTableName As String
    Private mPrimaryIdxInfo() As String

    '** テーブル識別子構造体
    Private Structure TableData
        '** Local変数
        Private mTableType As TBLType
        ''' <summary>
        ''' Belongs to the structure and is separate from the class-level field of the same name.
        ''' Each array entry carries its own copy of this string.
        ''' </summary>
        Private mTableName As String
        ''' <summary>
        ''' Column names in the order given at construction. Some entries hold a single empty string
        ''' instead of real column names, so Length is 1 for them, not 0.
        ''' </summary>
        Private mPrimaryKey() As String

        ''' <summary>
        ''' Stores the three arguments exactly as given, without checking them. A Nothing name or
        ''' key array would be kept as is and handed back unchanged by the getters.
        ''' </summary>
        Public Sub New(ByVal eTblType As TBLType, ByVal strName As String, _
                       ByVal strPKey() As String)
            ' Every entry gets a type: the first seven entries are Master and all the rest are
            ' Slip. Neither getter in this structure returns it, so the kind cannot be reached
            ' through the class's public functions.
            mTableType = eTblType
            ' The same name can appear at more than one array position; for example, MITM and MPRC
            ' each appear twice with different key columns. Lookup is positional, so each position
            ' keeps its own name and key list.
            mTableName = strName
            ' Array assignment copies only the reference, so the entry shares the array built in
            ' the initializer rather than holding a private copy.
            mPrimaryKey = strPKey
        End Sub

        ''' <summary>
        ''' テーブル名を戻す
        ''' </summary>
        Public Function GetTableName() As String
            ' Returns the stored string as is; no trimming or case change happens here.
            Return mTableName
        End Function

        ''' <summary>
        ''' プライマリーキーを戻す
        ''' </summary>
        Public Function GetPrimaryKey() As String()
            ' Returns the stored array reference itself. TblID(i) yields a copy of the structure,
            ' but that copy still points at the same String array. So if a caller changes an
            ' element of the result, every later GetPrimaryKey call for that index sees the
            ' change.
            Return mPrimaryKey
        End Function

    End Structure

    '** データテーブル構造体
    Private Shared TblID() As TableData = {
        New TableData(TBLType.Master, "SLCK", New String() _
            {"LCK_ID_CD"}),
        New TableData(TBLType.Master, "SMNBD", New String() _
            {"USR_ID_CD", "MNU_DSP_SEQ"}),
        New TableData(TBLType.Master, "SMNU", New String() _
            {"ROL_ID_KBN", "PRG_ID_CD"}),
        New TableData(TBLType.Master, "SPRG", New String() _
            {"PRG_ID_CD"}),
        New TableData(TBLType.Master, "SPRLG", New String() _
            {"PRG_LGR_CD"}),
        New TableData(TBLType.Master, "SPRM", New String() _
            {"ORG_ID_NO"}),
        New TableData(TBLType.Master, "SROL", New String() _
            {"ROL_ID_KBN"}),
        New TableData(TBLType.Slip, "MACBD", New String() _
            {"ACT_CLS_CD", "ACT_BDW_CD"}),
        New TableData(TBLType.Slip, "MACLC", New String() _
            {"ACT_SUM_CD"}),
        New TableData(TBLType.Slip, "MACS", New String() _
            {"ITM_ID_CD", "ACS_ID_CD"}),
        New TableData(TBLType.Slip, "MACT", New String() _
            {"ACT_ID_CD"}),
        New TableData(TBLType.Slip, "MATN", New String() _
            {"ATN_ID_CD"}),
        New TableData(TBLType.Slip, "MBDT", New String() _
            {"BDT_ID_CD"}),
        New TableData(TBLType.Slip, "MBLN", New String() _
            {"STF_ID_CD", "REC_ID_SEQ"}),
        New TableData(TBLType.Slip, "MBNK", New String() _
            {"BNK_ID_CD"}),
        New TableData(TBLType.Slip, "MCLD", New String() _
            {"CLD_ID_YMD"}),
        New TableData(TBLType.Slip, "MCLI", New String() _
            {"CLI_ID_CD", "CLI_GEN_SEQ"}),
        New TableData(TBLType.Slip, "MCSIN", New String() _
            {"CLI_ID_CD", "CLI_GEN_SEQ"}),
        New TableData(TBLType.Slip, "MCTX", New String() _
            {"CTX_VLS_YMD", "CTX_VLD_RNK"}),
        New TableData(TBLType.Slip, "MDPT", New String() _
            {"DPT_ID_CD"}),
        New TableData(TBLType.Slip, "MDSIN", New String() _
            {"CLI_ID_CD", "CLI_GEN_SEQ", "CLI_REL_CD"}),
        New TableData(TBLType.Slip, "MFIS", New String() _
            {"FSY_ID_CD"}),
        New TableData(TBLType.Slip, "MITBD", New String() _
            {"ITM_ID_CD", "ITM_GEN_SEQ", "REC_ID_SEQ"}),
        New TableData(TBLType.Slip, "MITCL", New String() _
            {"ITM_CLS_CD"}),
        New TableData(TBLType.Slip, "MITM", New String() _
            {"ITM_ID_CD", "ITM_GEN_SEQ"}),
        New TableData(TBLType.Slip, "MJRN", New String() _
            {"TRN_CLS_KBN", "TRN_ID_KBN", "ITM_ASS_KBN", "MTE_PRV_KBN", "CLI_TYP_KBN", "REC_ID_SEQ"}),
        New TableData(TBLType.Slip, "MPRC", New String() _
            {"ITM_ID_CD", "PTN_ID_NO", "PTN_RNK_SEQ"}),
        New TableData(TBLType.Slip, "MPRCD", New String() _
            {"ITM_ID_CD", "REC_USE_KBN", "PTN_ID_NO", "PTN_LIN_SEQ"}),
        New TableData(TBLType.Slip, "MPRCH", New String() _
            {"ITM_ID_CD", "REC_USE_KBN", "PTN_ID_NO"}),
        New TableData(TBLType.Slip, "MPSTD", New String() _
            {"ITM_ID_CD", "PST_ID_NO", "PST_ID_SEQ"}),
        New TableData(TBLType.Slip, "MPSTH", New String() _
            {"ITM_ID_CD", "PST_ID_NO"}),
        New TableData(TBLType.Slip, "MRDBD", New String() _
            {"RDP_GRP_CD", "FSY_ID_CD", "REC_ID_SEQ"}),
        New TableData(TBLType.Slip, "MRDP", New String() _
            {"RDP_ID_CD"}),
        New TableData(TBLType.Slip, "MRDPG", New String() _
            {"RDP_GRP_CD"}),
        New TableData(TBLType.Slip, "MRDPM", New String() _
            {"RDP_ID_CD", "STF_ID_CD"}),
        New TableData(TBLType.Slip, "MSHL", New String() _
            {"STC_SHL_KBN"}),
        New TableData(TBLType.Slip, "MSNCL", New String() _
            {"SND_CLS_KBN"}),
        New TableData(TBLType.Slip, "MSND", New String() _
            {"SND_CLS_KBN", "SND_ID_CD"}),
        New TableData(TBLType.Slip, "MSPIN", New String() _
            {"CLI_ID_CD", "CLI_GEN_SEQ"}),
        New TableData(TBLType.Slip, "MSRI", New String() _
            {"SRI_ID_CD"}),
        New TableData(TBLType.Slip, "MSTF", New String() _
            {"STF_ID_CD"}),
        New TableData(TBLType.Slip, "MTRCL", New String() _
            {"TRN_CLS_KBN"}),
        New TableData(TBLType.Slip, "MTRKB", New String() _
            {"TRN_CLS_KBN", "TRN_ID_KBN"}),
        New TableData(TBLType.Slip, "MTRMP", New String() _
            {"PTR_CLS_KBN", "PTR_ID_KBN", "TRN_CLS_KBN"}),
        New TableData(TBLType.Slip, "MTRST", New String() _
            {"TRN_CLS_KBN", "TRN_PTN_KBN", "TRN_ID_KBN"}),
        New TableData(TBLType.Slip, "MUNT", New String() _
            {"UNT_ID_CD"}),
        New TableData(TBLType.Slip, "MUSR", New String() _
            {"USR_ID_CD"}),
        New TableData(TBLType.Slip, "MWRIN", New String() _
            {"CLI_ID_CD", "CLI_GEN_SEQ", "CLI_REL_CD"}),
        New TableData(TBLType.Slip, "TRORH", New String() _
            {"ROR_DAT_NO"}),
        New TableData(TBLType.Slip, "TRORD", New String() _
            {"ROR_DAT_NO", "ROR_LIN_SEQ"}),
        New TableData(TBLType.Slip, "TDSHH", New String() _
            {"DSH_DAT_NO"}),
        New TableData(TBLType.Slip, "TDSHD", New String() _
            {"DSH_DAT_NO", "DSH_LIN_SEQ"}),
        New TableData(TBLType.Slip, "TDSHL", New String() _
            {"DSH_DAT_NO", "DSH_LIN_SEQ", "DSH_LOT_SEQ"}),
        New TableData(TBLType.Slip, "TSHPH", New String() _
            {"SHP_DAT_NO"}),
        New TableData(TBLType.Slip, "TSHPD", New String() _
            {"SHP_DAT_NO", "SHP_LIN_SEQ"}),
        New TableData(TBLType.Slip, "TSHPL", New String() _
            {"SHP_DAT_NO", "SHP_LIN_SEQ", "SHP_LOT_SEQ"}),
        New TableData(TBLType.Slip, "TSALH", New String() _
            {"SAL_DAT_NO"}),
        New TableData(TBLType.Slip, "TSALD", New String() _
            {"SAL_DAT_NO", "SAL_LIN_SEQ"}),
        New TableData(TBLType.Slip, "TSALS", New String() _
            {"SAL_DAT_NO", "SAL_LIN_SEQ", "ITM_CMP_SEQ"}),
        New TableData(TBLType.Slip, "TORDH", New String() _
            {"ORD_DAT_NO"}),
        New TableData(TBLType.Slip, "TORDD", New String() _
            {"ORD_DAT_NO", "ORD_LIN_SEQ"}),
        New TableData(TBLType.Slip, "TSARH", New String() _
            {"SAR_DAT_NO"}),
        New TableData(TBLType.Slip, "TSARD", New String() _
            {"SAR_DAT_NO", "SAR_LIN_SEQ"}),
        New TableData(TBLType.Slip, "TARVH", New String() _
            {"ARV_DAT_NO"}),
        New TableData(TBLType.Slip, "TARVD", New String() _
            {"ARV_DAT_NO", "ARV_LIN_SEQ"}),
        New TableData(TBLType.Slip, "TARVL", New String() _
            {"ARV_DAT_NO", "ARV_LIN_SEQ", "ARV_LOT_SEQ"}),
        New TableData(TBLType.Slip, "TPURH", New String() _
            {"PUR_DAT_NO"}),
        New TableData(TBLType.Slip, "TPURD", New String() _
            {"PUR_DAT_NO", "PUR_LIN_SEQ"}),
        New TableData(TBLType.Slip, "TPLP", New String() _
            {"PLP_DAT_NO"}),
        New TableData(TBLType.Slip, "TMTNC", New String() _
            {"PLP_DAT_NO", "PST_ID_SEQ"}),
        New TableData(TBLType.Slip, "TPRDH", New String() _
            {"PRD_DAT_NO"}),
        New TableData(TBLType.Slip, "TPRDD", New String() _
            {"PRD_DAT_NO", "PRD_LIN_SEQ"}),
        New TableData(TBLType.Slip, "TSPRH", New String() _
            {"SPR_DAT_NO"}),
        New TableData(TBLType.Slip, "TSPRD", New String() _
            {"SPR_DAT_NO", "SPR_LIN_SEQ"}),
        New TableData(TBLType.Slip, "TFPRH", New String() _
            {"FPR_DAT_NO"}),
        New TableData(TBLType.Slip, "TFPRD", New String() _
            {"FPR_DAT_NO", "FPR_LIN_SEQ"}),
        New TableData(TBLType.Slip, "TMCS", New String() _
            {"FPR_DAT_NO", "MTE_PST_SEQ"}),
        New TableData(TBLType.Slip, "TMCSL", New String() _
            {"FPR_DAT_NO", "MTE_PST_SEQ", "MTE_LOT_SEQ"}),
        New TableData(TBLType.Slip, "TARRH", New String() _
            {"ARR_DAT_NO"}),
        New TableData(TBLType.Slip, "TARRD", New String() _
            {"ARR_DAT_NO", "ARR_LIN_SEQ"}),
        New TableData(TBLType.Slip, "TMPAR", New String() _
            {"ARR_ID_NO", "REC_LIN_NO"}),
        New TableData(TBLType.Slip, "TTMDS", New String() _
            {"EVE_CLS_KBN", "TRN_DAT_NO"}),
        New TableData(TBLType.Slip, "TARC", New String() _
            {"CLI_ID_CD", "ARC_ID_YM"}),
        New TableData(TBLType.Slip, "TCHRH", New String() _
            {"CHR_DAT_NO"}),
        New TableData(TBLType.Slip, "TCHRD", New String() _
            {"CHR_DAT_NO", "CHR_LIN_SEQ"}),
        New TableData(TBLType.Slip, "TDPSH", New String() _
            {"DPS_DAT_NO"}),
        New TableData(TBLType.Slip, "TDPSD", New String() _
            {"DPS_DAT_NO", "DPS_LIN_SEQ"}),
        New TableData(TBLType.Slip, "TCOF", New String() _
            {"COF_DAT_NO", "COF_LIN_SEQ"}),
        New TableData(TBLType.Slip, "THCOF", New String() _
            {"DPS_SLP_NO", "REC_ID_SEQ"}),
        New TableData(TBLType.Slip, "TAPY", New String() _
            {"CLI_ID_CD", "APY_ID_YM"}),
        New TableData(TBLType.Slip, "TDUEH", New String() _
            {"DUE_DAT_NO"}),
        New TableData(TBLType.Slip, "TDUED", New String() _
            {"DUE_DAT_NO", "DUE_LIN_SEQ"}),
        New TableData(TBLType.Slip, "TPAYH", New String() _
            {"PAY_DAT_NO"}),
        New TableData(TBLType.Slip, "TPAYD", New String() _
            {"PAY_DAT_NO", "PAY_LIN_SEQ"}),
        New TableData(TBLType.Slip, "TCFP", New String() _
            {"CFP_DAT_NO", "CFP_LIN_SEQ"}),
        New TableData(TBLType.Slip, "THCFP", New String() _
            {"PAY_SLP_NO", "PAY_LIN_SEQ"}),
        New TableData(TBLType.Slip, "TTEG", New String() _
            {"TEG_DAT_NO"}),
        New TableData(TBLType.Slip, "TJRNH", New String() _
            {"JRN_DAT_NO"}),
        New TableData(TBLType.Slip, "TJRND", New String() _
            {"JRN_DAT_NO", "JRN_LIN_SEQ"}),
        New TableData(TBLType.Slip, "TSTC", New String() _
            {"WRH_ID_CD", "ITM_ID_CD"}),
        New TableData(TBLType.Slip, "TSTCL", New String() _
            {"WRH_ID_CD", "STC_SHL_KBN", "ITM_ID_CD", "ARV_LOT_NO"}),
        New TableData(TBLType.Slip, "TWIOH", New String() _
            {"WIO_DAT_NO", "DAT_CLS_KBN"}),
        New TableData(TBLType.Slip, "TWIOD", New String() _
            {"WIO_DAT_NO", "DAT_CLS_KBN", "WIO_LIN_SEQ"}),
        New TableData(TBLType.Slip, "TWIOL", New String() _
            {"WIO_DAT_NO", "DAT_CLS_KBN", "WIO_LIN_SEQ", "WIO_LOT_SEQ"}),
        New TableData(TBLType.Slip, "TINV", New String() _
            {"INV_ID_YM", "WRH_ID_CD", "ITM_ID_CD"}),
        New TableData(TBLType.Slip, "TPVR", New String() _
            {"PVR_DAT_NO", "WRH_ID_CD", "STC_SHL_KBN", "ITM_ID_CD", "ARV_LOT_NO"}),
        New TableData(TBLType.Slip, "THCLA", New String() _
            {"CLA_ID_YM"}),
        New TableData(TBLType.Slip, "THSAN", New String() _
            {"ATN_ID_YM", "ATN_ID_CD"}),
        New TableData(TBLType.Slip, "TJRN", New String() _
            {"TRN_SLP_YMD", "JRN_SLP_NO"}),
        New TableData(TBLType.Slip, "TJRSC", New String() _
            {"TRN_DAT_NO", "TRN_LIN_SEQ", "LIN_SUB_SEQ", "TRN_SLP_YMD", "TRN_CLS_KBN", "WRH_ID_CD", "ITM_ID_CD", "REC_ID_SEQ"}),
        New TableData(TBLType.Slip, "SMNU2", New String() _
            {"PRG_LGR_CD", "MNU_DSP_SEQ"}),
        New TableData(TBLType.Slip, "VSTC", New String() _
            {"PRG_LGR_CD", "MNU_DSP_SEQ"}),
        New TableData(TBLType.Slip, "TCLLG", New String() _
            {"CLA_DAT_NO"}),
        New TableData(TBLType.Slip, "MSNCL", New String() _
            {"SND_CLS_KBN"}),
        New TableData(TBLType.Slip, "MSND", New String() _
            {"SND_CLS_KBN", "SND_ID_CD"}),
        New TableData(TBLType.Slip, "MUSR", New String() _
            {"USR_ID_CD"}),
        New TableData(TBLType.Slip, "MCST", New String() _
            {"CST_ID_NO"}),
        New TableData(TBLType.Slip, "MKEN", New String() _
            {"KEN_ID_CD"}),
        New TableData(TBLType.Slip, "MARE", New String() _
            {"ARE_CLS_CD"}),
        New TableData(TBLType.Slip, "MJOB", New String() _
            {"JOB_ID_CD"}),
        New TableData(TBLType.Slip, "MITM", New String() _
            {"ITM_ID_CD"}),
        New TableData(TBLType.Slip, "MITC", New String() _
            {"ITM_CLS_CD"}),
        New TableData(TBLType.Slip, "MITS", New String() _
            {"ITM_SET_CD"}),
        New TableData(TBLType.Slip, "MPRC", New String() _
            {"MDA_ID_CD", "ITM_ID_CD", "STR_DAT_QTY", "PRC_ZNE_CD"}),
        New TableData(TBLType.Slip, "MMDA", New String() _
            {"MDA_ID_CD"}),
        New TableData(TBLType.Slip, "MAPM", New String() _
            {"APM_ID_CD"}),
        New TableData(TBLType.Slip, "MCAL", New String() _
            {"CAL_ID_DAY"}),
        New TableData(TBLType.Slip, "MSTF", New String() _
            {"STF_ID_CD"}),
        New TableData(TBLType.Slip, "MATT", New String() _
            {"ATT_ID_NO"}),
        New TableData(TBLType.Slip, "MITE", New String() _
            {""}),
        New TableData(TBLType.Slip, "MPRS", New String() _
            {"PRS_LV_CD"}),
        New TableData(TBLType.Slip, "MCRD", New String() _
            {"CRD_ID_CD"}),
        New TableData(TBLType.Slip, "MDTD", New String() _
            {""}),
        New TableData(TBLType.Slip, "TACS", New String() _
            {"ORD_ID_NO", "ORDD_ID_NO"}),
        New TableData(TBLType.Slip, "TANS", New String() _
            {"ORD_ID_NO", "ORDD_ID_NO"}),
        New TableData(TBLType.Slip, "TRTN", New String() _
            {"RTN_ID_YMD", "RSLP_ID_NO", "RTN_STT_KBN", "ORD_ID_NO", "ORDD_ID_NO"}),
        New TableData(TBLType.Slip, "TRCM", New String() _
            {"RSLP_ID_NO"}),
        New TableData(TBLType.Slip, "TITR", New String() _
            {""}),
        New TableData(TBLType.Slip, "TATC", New String() _
            {"CST_ID_NO", "ATT_ID_NO"}),
        New TableData(TBLType.Slip, "TCFM", New String() _
            {"CST_ID_NO", "CST_SEQ_NO"}),
        New TableData(TBLType.Slip, "TEML", New String() _
            {"CST_ID_NO", "EML_SEQ_NO"}),
        New TableData(TBLType.Slip, "TTEL", New String() _
            {"CST_ID_NO", "TEL_SEQ_NO"}),
        New TableData(TBLType.Slip, "TADR", New String() _
            {"ORD_ID_NO", "ADR_SEQ_NO"}),
        New TableData(TBLType.Slip, "TCMH", New String() _
            {"CST_ID_NO", "COM_ID_YMD", "COM_SEQ_NO"}),
        New TableData(TBLType.Slip, "TCMD", New String() _
            {"CST_ID_NO", "COM_ID_YMD", "COM_SEQ_NO", "COM_ID_CLS1"}),
        New TableData(TBLType.Slip, "TCDP", New String() _
            {""}),
        New TableData(TBLType.Slip, "MCMT", New String() _
            {"CMT_ID_KBN", "CMT_ID_CD"})
    }
    '** Public関数
    ''' <summary>
    ''' データテーブル名を戻す
    ''' </summary>
    Public Shared Function GetTableName(ByVal idx As TBLIdx) As String
        ' CInt(idx) is used directly as the array position, so the enum's numeric value must match
        ' the entry's place in TblID. For example, a value of 0 reaches the SLCK entry and a value
        ' of 1 reaches SMNBD. A value below 0 or above the last position raises
        ' IndexOutOfRangeException; no range check is made first.
        Return TblID(CInt(idx)).GetTableName
    End Function

    ''' <summary>
    ''' データテーブルのプライマリーキーを戻す
    ''' </summary>
    Public Shared Function GetPrimaryKey(ByVal idx As TBLIdx) As String()
        ' Uses the same positional lookup as GetTableName, so the name and the key always come
        ' from the same entry. For example, a value of 1 returns {"USR_ID_CD", "MNU_DSP_SEQ"} for
        ' SMNBD, and a value of 0 returns {"LCK_ID_CD"} for SLCK. Multi-column keys are returned
        ' in the order they were written in the initializer.
        Return TblID(CInt(idx)).GetPrimaryKey
    End Function


End Class
#End Region
End Namespace
