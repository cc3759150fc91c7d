Namespace Common

    ''' <summary>
    ''' テーブル挙動を設定
    ''' </summary>
    ''' <remarks>各モジュールが使用するテーブル
    ''' </remarks>
    Public Enum TBLIdx

#Region "基本テーブル"
        ''' <summary>
        ''' Values are implicit from 0, so SYS_SPRM = 5. Inserting or reordering any member shifts
        ''' every value after it.
        ''' </summary>
        SYS_SLCK    '2004-12-06
        ''' <summary>
        ''' Counting from SYS_SLCK = 0, this member is 1, and each numbered member below is one more
        ''' than the member above it.
        ''' </summary>
        SYS_SMNBD
        SYS_SMNU
        SYS_SPRG
        SYS_SPRLG
        SYS_SPRM
        SYS_SROL
        ''' <summary>
        ''' ID_MACBD = 7, the first ID_ member, following the seven SYS_ members (0 to 6).
        ''' </summary>
        ID_MACBD
        ID_MACLC
        ID_MACS
        ID_MACT
        ID_MATN
        ID_MBDT
        ID_MBLN
        ID_MBNK
        ID_MCLD
        ID_MCLI
        ID_MCSIN
        ID_MCTX
        ID_MDPT
        ID_MDSIN
        ID_MFIS
        ID_MITBD
        ID_MITCL
        ID_MITM
        ID_MJRN
        ID_MPRC
        ID_MPRCD
        ID_MPRCH
        ID_MPSTD
        ID_MPSTH
        ID_MRDBD
        ID_MRDP
        ID_MRDPG
        ID_MRDPM
        ID_MSHL
        ''' <summary>
        ''' ID_MSNCL = 36, and ID_MSND on the next line is 37. DS_MSNCL and DS_MSND below share
        ''' these suffixes but are 113 and 114, so the prefix decides the value.
        ''' </summary>
        ID_MSNCL
        ID_MSND
        ID_MSPIN
        ID_MSRI
        ID_MSTF
        ID_MTRCL
        ID_MTRKB
        ID_MTRMP
        ID_MTRST
        ID_MUNT
        ID_MUSR
        ID_MWRIN
        ''' <summary>
        ''' ID_TRORH = 48, where the T-named ID_ members begin after the M-named ones end at
        ''' ID_MWRIN = 47.
        ''' </summary>
        ID_TRORH
        ID_TRORD
        ID_TDSHH
        ID_TDSHD
        ID_TDSHL
        ID_TSHPH
        ID_TSHPD
        ID_TSHPL
        ID_TSALH
        ID_TSALD
        ID_TSALS
        ID_TORDH
        ID_TORDD
        ID_TSARH
        ID_TSARD
        ID_TARVH
        ID_TARVD
        ID_TARVL
        ID_TPURH
        ID_TPURD
        ID_TPLP
        ID_TMTNC
        ID_TPRDH
        ID_TPRDD
        ID_TSPRH
        ID_TSPRD
        ID_TFPRH
        ID_TFPRD
        ID_TMCS
        ID_TMCSL
        ID_TARRH
        ID_TARRD
        ID_TMPAR
        ID_TTMDS
        ID_TARC
        ID_TCHRH
        ID_TCHRD
        ID_TDPSH
        ID_TDPSD
        ID_TCOF
        ID_THCOF
        ID_TAPY
        ID_TDUEH
        ID_TDUED
        ID_TPAYH
        ID_TPAYD
        ID_TCFP
        ID_THCFP
        ID_TTEG
        ID_TJRNH
        ID_TJRND
        ID_TSTC
        ID_TSTCL
        ID_TWIOH
        ID_TWIOD
        ID_TWIOL
        ID_TINV
        ID_TPVR
        ID_THCLA
        ID_THSAN
        ID_TJRN
        ID_TJRSC
        ''' <summary>
        ''' ID_SMNU2 = 110, a separate value from SYS_SMNU = 2.
        ''' </summary>
        ID_SMNU2
        ID_VSTC
        ''' <summary>
        ''' ID_TCLLG = 112 closes this region, so any member added here raises every DS_ value by
        ''' one.
        ''' </summary>
        ID_TCLLG

#End Region

#Region "ST2テーブル"
        ''' <summary>
        ''' Numbering continues from the first region, which holds 113 members (0 to 112), so
        ''' DS_MSNCL = 113.
        ''' </summary>
        DS_MSNCL
        DS_MSND
        DS_MUSR
        DS_MCST
        DS_MKEN
        DS_MARE
        DS_MJOB
        ''' <summary>
        ''' DS_MITM = 120, while ID_MITM is 24.
        ''' </summary>
        DS_MITM
        DS_MITC
        DS_MITS
        DS_MPRC
        DS_MMDA
        DS_MAPM
        DS_MCAL
        DS_MSTF
        DS_MATT
        DS_MITE
        DS_MPRS
        DS_MCRD
        DS_MDTD
        ''' <summary>
        ''' DS_TACS = 133, the first T-named DS_ member.
        ''' </summary>
        DS_TACS
        DS_TANS
        DS_TRTN
        DS_TRCM
        DS_TITR
        DS_TATC
        DS_TCFM
        DS_TEML
        DS_TTEL
        DS_TADR
        DS_TCMH
        DS_TCMD
        DS_TCDP
        ''' <summary>
        ''' DS_MCMT = 146 is the largest value, so the enum holds 147 members.
        ''' </summary>
        DS_MCMT
#End Region

    End Enum

End Namespace
