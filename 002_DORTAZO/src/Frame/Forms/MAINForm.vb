' Provides a base data-entry screen whose behaviour derived screens supply by overriding hook
' methods. Toolbar buttons and F-keys all pass through ExecuteProcess, which runs a Check hook,
' then a Before hook, then the action, then an After hook; register and delete are handed to the
' FrmLg logic object. Three radio buttons switch between new, modify and reference modes. The
' current mode is held in FrmLg, and each switch re-enables toolbar buttons from the ToolBarMode
' array and calls the matching ChangeXMode hook. CheckAuthority is meant to run before the form
' loads: it resolves the initial mode from the user's permission row, and the Load handler then
' applies that mode, enables the radio buttons by permission, and calls the derived FormLoad and
' grid design hooks.
Imports System.Data.SqlClient
Imports DORTAZO.Common.Util
Imports DORTAZO.Common.Controls
Imports DORTAZO.Common.App
Imports DORTAZO.Common
Imports DORTAZO.Tools
Imports System.Drawing.Printing

Namespace Frame.Forms
''' <summary>
''' FrmLg is never assigned in this class, and ToolBarMode is only set through SetToolBarInfo. A
''' derived screen must supply both before Load runs, because Load, ExecuteProcess and RB_Mode_Click
''' dereference them directly.
''' </summary>
Public Class MAINForm
    Inherits ST2Form

    '-----------------------
    ' プロパティ
    '-----------------------

    ' フォームロジック
    Protected FrmLg As Logics.MAINLogic

    ' フォームモードをオープン画面（登録/修正/参照画面）として開く。：true、単独画面として開く：false
    Private m_bMode As Boolean

    ' データグリッドビュー処理用連番キーヘッダテキスト
    Protected TDG_SeqColName As String

    ' ツールバーモード設定
    Protected ToolBarMode() As ST2ToolBarGroupType

    ' フォームの状態
    Protected bFormState As Boolean = True

    ' フォームを画面クローズ時に閉じるかどうか
    Private bFormCloseMessage As Boolean = True

    ' 画面キャプチャクラス
    Private oCScreen As DORTAZO.Common.ST2CaptureScreen

    ' --------------------------------------------------------
    '   プロパティ
    ' --------------------------------------------------------
    Public WriteOnly Property FormCloseMessage() As Object
        Set(ByVal Value As Object)
            ' The Object value is implicitly converted to Boolean on assignment, so a value that
            ' cannot be converted throws here. Setting it to False makes MAINForm_Closing skip the
            ' exit confirmation.
            bFormCloseMessage = Value
        End Set
    End Property


    ' 初期表示モード
    Protected m_iInitMode As ST2FunctionMode = ST2FunctionMode.OPT_MODE
    ' 登録モード使用可能
    Protected m_bNewModeAble As Boolean = True
    ' 修正モード使用可能
    Protected m_bModModeAble As Boolean = True
    ' 参照モード使用可能
    Protected m_bRefModeAble As Boolean = True
    ' 権限チェック有効/無効
    Protected m_bEnableAuthority As Boolean = True
    ' フォーム権限
    Protected m_drFormAuthority As DataRow

    Public Sub New(ByVal strFormTypeID As String, ByVal strFormInstanceInfo As String)
        ' The type ID passed to the base is later used by CheckAuthority, through GetFormTypeID,
        ' to look up the form's permission row.
        MyBase.New(strFormTypeID, strFormInstanceInfo)

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        TDG_SeqColName = ""
        ' With KeyPreview on, MAINForm_KeyDown sees F-keys before the focused control does, which
        ' is what makes the PF-key shortcuts work anywhere on the form. Only this constructor sets
        ' it.
        Me.KeyPreview = True

        ' 開始時にステータスバーに情報を設定する
        SBP_S02.Text = ST2App.GetSystemInfo.GetLoginId
        ' The system date is reformatted with slashes before it is shown in the third status
        ' panel; the second panel shows the login ID.
        SBP_S03.Text = ST2DateUtil.ConvDateStringToWithSlash(ST2App.GetSystemInfo.GetNowDate)

        ' Closing is wired with AddHandler rather than Handles, so each constructor must add it.
        ' Both constructors do, which means every close shows the confirmation unless
        ' FormCloseMessage was set to False.
        AddHandler MyBase.Closing, AddressOf MAINForm_Closing
    End Sub

    ''' <summary>
    ''' デフォルトコンストラクタ
    ''' </summary>
    ''' <remarks>
    ''' InitializeComponentに基づいて自動生成されたデフォルトコンストラクタの設定を復帰するために,
    ''' デフォルトコンストラクタを定義しておく.
    ''' </remarks>
    Public Sub New()
        ' This constructor skips the status bar text, KeyPreview and TDG_SeqColName setup done by
        ' the parameterised constructor, so F-key handling and the status panels stay at their
        ' designer defaults.
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        AddHandler MyBase.Closing, AddressOf MAINForm_Closing
    End Sub

#Region " 初期状態設定処理 "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 初期表示モードを設定する。
    ''' </summary>
    ''' <param name="mdMode">初期表示モード</param>
    ''' <param name="bNewModeAble">登録モード使用可能フラグ</param>
    ''' <param name="bModModeAble">修正モード使用可能フラグ</param>
    ''' <param name="bRefModeAble">参照モード使用可能フラグ</param>
    ''' <param name="bEnableAuthority">権限チェック可否フラグ</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/23	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Sub SetInitMode(ByVal mdMode As ST2FunctionMode, Optional ByVal bNewModeAble As Boolean = True _
        , Optional ByVal bModModeAble As Boolean = True, Optional ByVal bRefModeAble As Boolean = True _
        , Optional ByVal bEnableAuthority As Boolean = True)

        ' 初期表示モード
        m_iInitMode = mdMode
        ' 登録モード使用可能
        m_bNewModeAble = bNewModeAble
        ' 修正モード使用可能
        m_bModModeAble = bModModeAble
        ' 参照モード使用可能
        m_bRefModeAble = bRefModeAble
        ' 権限チェック有効/無効
        m_bEnableAuthority = bEnableAuthority

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 権限を確認し、モード別ラジオボタンを使用可能とする
    ''' </summary>
    ''' <returns>権限初期処理が正常に終了するか</returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/23	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Function CheckAuthority() As Boolean
        ' Starts False so that every Exit Try path reports failure. Only the three automatic mode
        ' picks and the final assignment at the bottom of the Try report success.
        Dim bIsSucc As Boolean = False
        ' The permission row is fetched even when m_bEnableAuthority is False. It is kept in
        ' m_drFormAuthority because the Load handler enables the mode radio buttons from it later.
        Try
            ' フォーム権限設定 
            '------
            'UPD 05-08-23 DEBUG
            '------
            ' 権限チェックの処理
            m_drFormAuthority = ST2AuthorityManager.GetFormAuthorityRow(ST2App.GetSystemInfo.GetLoginId _
                , Me.GetFormTypeID)

            '------
            'UPD 05-09-03 DEBUG（権限チェック有効/無効対応）
            '------
            ' 権限チェックの処理
            If m_bEnableAuthority Then
                ' With checking enabled, a user who has no permission row for this form type gets
                ' False, and the caller is expected not to open the form.
                If IsNothing(m_drFormAuthority) Then
                    ' フォーム権限が存在しない場合、フォームは開かない。
                    Exit Try
                End If

                ' OPT_MODE means the caller chose no initial mode, so one is picked in priority
                ' order: new, then modify, then reference. Example: the user can modify,
                ' m_bNewModeAble is False and m_bModModeAble is True, so the first test fails and
                ' the second yields MOD_MODE. The non-short-circuit And calls the permission check
                ' even when the flag is False.
                If m_iInitMode = ST2FunctionMode.OPT_MODE Then
                    ' 初期表示モードが設定されていない場合
                    If ST2AuthorityManager.IsModifyAbleForm(m_drFormAuthority) And m_bNewModeAble Then
                        ' 修正可能な場合で新規可能ならば初期表示モードを新規モードに設定
                        m_iInitMode = ST2FunctionMode.NEW_MODE
                        ' Exit Try skips the OPT_MODE test below, because a concrete mode has just
                        ' been chosen.
                        bIsSucc = True
                        Exit Try
                    ElseIf ST2AuthorityManager.IsModifyAbleForm(m_drFormAuthority) And m_bModModeAble Then
                        ' 修正可能な場合で修正可能ならば初期表示モードを修正モードに設定
                        m_iInitMode = ST2FunctionMode.MOD_MODE
                        bIsSucc = True
                        Exit Try
                    ElseIf ST2AuthorityManager.IsRefAbleForm(m_drFormAuthority) And m_bRefModeAble Then
                        ' 参照可能な場合で参照可能ならば初期表示モードを参照モードに設定
                        m_iInitMode = ST2FunctionMode.REF_MODE
                        bIsSucc = True
                        Exit Try
                    End If
                Else
                    ' 初期表示モードが設定されている場合
                    ' 設定されている初期表示モードで更新可能な場合はそのまま表示する
                    If m_iInitMode = ST2FunctionMode.NEW_MODE Then
                        ' Not A Or Not B rejects the mode when either the permission or the
                        ' caller's enable flag is missing. Example: SetInitMode(NEW_MODE, False)
                        ' fails here even for a user with full permission.
                        If Not ST2AuthorityManager.IsModifyAbleForm(m_drFormAuthority) Or Not m_bNewModeAble Then
                            ' 新規モードの場合で更新不可なら画面を開かない
                            Exit Try
                        End If
                    End If
                    ' These three checks are independent Ifs rather than ElseIf. Only the one
                    ' matching m_iInitMode can fire, since the mode is not changed inside them.
                    If m_iInitMode = ST2FunctionMode.MOD_MODE Then
                        If Not ST2AuthorityManager.IsModifyAbleForm(m_drFormAuthority) Or Not m_bModModeAble Then
                            ' 修正モードの場合で更新不可なら画面を開かない
                            Exit Try
                        End If
                    End If
                    ' Reference mode needs reference permission, not modify permission. A
                    ' read-only user therefore passes here but fails the new and modify checks
                    ' above.
                    If m_iInitMode = ST2FunctionMode.REF_MODE Then
                        If Not ST2AuthorityManager.IsRefAbleForm(m_drFormAuthority) Or Not m_bRefModeAble Then
                            ' 参照モードの場合で参照不可なら画面を開かない
                            Exit Try
                        End If
                    End If
                End If
            End If

            ' This is reached when checking is disabled, when an explicit mode passed its check,
            ' or when no automatic pick matched. With checking disabled, the caller must pass an
            ' explicit mode through SetInitMode, or the form is refused here.
            If m_iInitMode = ST2FunctionMode.OPT_MODE Then
                ' 権限がまったくない場合はフォームは開かないことにする。
                Exit Try
            End If

            ' Success here means m_iInitMode now holds NEW_MODE, MOD_MODE or REF_MODE, which the
            ' Load handler's Select relies on.
            bIsSucc = True
        Catch oExcept As System.Exception
            ' Any exception, including one from the permission lookup, is only logged, and the
            ' method returns False.
            ST2ErrorManager.WriteLog(oExcept)
        End Try

        ' メソッドの結果を返却する。
        Return bIsSucc

    End Function

#End Region

#Region " 照会処理／登録処理 "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' モード情報を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/23	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Function GetReadMode() As Boolean
        ' The value set by SetReadMode, which the Load handler uses to choose between the read and
        ' write initialisation hooks.
        Return m_bMode
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' モード情報を設定する
    ''' </summary>
    ''' <param name="bRead">モード情報</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/23	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Sub SetReadMode(ByVal bRead As Boolean)
        ' Must be set before the form loads. True makes Load call InitializeReadMode and append
        ' the read-mode tag to the caption; False makes it call InitializeWriteMode.
        m_bMode = bRead
    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 照会モードの初期処理をする
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' 
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/23	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Function InitializeReadMode() As Boolean
        ' The default succeeds. An override that returns False, or throws, makes the Load handler
        ' close the form.
        Return True
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 更新モードの初期処理をする
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/23	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Function InitializeWriteMode() As Boolean
        ' Same contract as InitializeReadMode: returning False or throwing closes the form during
        ' Load.
        Return True
    End Function


#End Region

#Region " コンボボックス値一覧設定処理 "

    ''' -----------------------------------------------------------------------------
    ''' <summary> 登録／修正／参照／　ラジオボタン　設定処理 </summary>
    ''' <param name="Mode"></param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/27	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Protected Sub SetMode(ByVal Mode As ST2FunctionMode)
        ' Only the radio button Checked state changes. Setting Checked in code does not raise
        ' Click, so RB_Mode_Click does not run and FrmLg's mode is untouched. OPT_MODE matches no
        ' case and leaves the buttons as they are.
        Select Case Mode
            Case ST2FunctionMode.NEW_MODE
                RB_NewMode.Checked = True
            Case ST2FunctionMode.MOD_MODE
                RB_ModMode.Checked = True
            Case ST2FunctionMode.REF_MODE
                RB_RefMode.Checked = True
        End Select
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>ｲﾝﾌﾟﾙｽｸﾘｰﾝコンボボックス選択金設定処理</summary>
    ''' <param name="List"></param>
    ''' <param name="TDBG"></param>
    ''' <param name="Cap"></param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/27	Created
    ''' 0000520: [担当者マスタ] ドロップダウンコンボボックスの表示件数設定について 2014.09.04
    ''' 0000674: [ドロップダウンリスト] 表示件数の見直しについて 2014.09.25
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Sub SetTGComboList(ByRef List As ArrayList, ByVal TDBG As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal Cap As String)
        ' Fills the value list of the grid column named Cap from a list of ComboData items, so the
        ' cell stores the code but shows the name.
        Dim i As Integer
        Dim nIndex As Integer

        ' ドロップダウンリストにコードを表示するように設定する。
        ' (コンボボックス用のリストを作成し、それを参照するように設定する。)
        Dim vl As C1.Win.C1TrueDBGrid.ValueItems = TDBG.Columns(Cap).ValueItems
        ' Cap must name an existing column in TDBG; the column indexer is used directly.
        With vl
            Dim Values As C1.Win.C1TrueDBGrid.ValueItemCollection = .Values
            ' Clearing first makes repeated calls replace the list instead of appending duplicate
            ' entries.
            Values.Clear()

            ' The upper bound List.Count gives Count + 1 slots. The loop fills indexes 0 to Count
            ' - 1, and only those items are added.
            Dim ChoiceIc(List.Count) As C1.Win.C1TrueDBGrid.ValueItem
            For i = 0 To List.Count - 1
                ChoiceIc(i) = New C1.Win.C1TrueDBGrid.ValueItem
                ' Every list element must be a ComboData; any other type makes CType throw
                ' InvalidCastException partway through, leaving only the items before it in
                ' Values.
                ChoiceIc(i).DisplayValue = CType(List(i), ComboData).NameData
                ChoiceIc(i).Value = CType(List(i), ComboData).CodeData
                Values.Add(ChoiceIc(i))
            Next
            'UPD 0000520 2014.09.04 START
            .Presentation = C1.Win.C1TrueDBGrid.PresentationEnum.ComboBox
            ' Translate makes the cell show the DisplayValue (name) for the stored Value (code)
            ' instead of the raw code.
            .Translate = True
            ' The dropdown height follows the item count. A list of 25 entries shows 25 rows, and
            ' an empty list sets 0.
            .MaxComboItems = List.Count          '表示項目数は件数分表示するよう設定
            'UPD 0000674 2014.09.25 START
            .Validate = True
            'UPD 0000674 2014.09.25 END
            'UPD 0000520 2014.09.04 END
        End With

        ' Only the split at the grid's SplitIndex gets the dropdown list style. Other splits of
        ' the same column keep their own setting.
        nIndex = TDBG.SplitIndex
        TDBG.Splits(nIndex).DisplayColumns(Cap).DropDownList = True
    End Sub

#End Region

#Region " ツールバーボタンの有効／無効設定 "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 指定されたモードに応じて、ツールバーボタンの状態を設定する。
    ''' </summary>
    ''' <param name="iToolBarMode">ツールバーモード</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/23	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Protected Sub SetToolBarButtonEnabled(ByVal iToolBarMode As ST2ToolBarGroupType)

        ' 3桁の01の組み合わせの数値を取り出す。
        Dim sMode As String = [Enum].Format(GetType(ST2ToolBarGroupType), iToolBarMode, "d").ToString
        ' Writes the formatted mode digits to the console on every call, which helps when tracing
        ' which buttons a mode enables.
        Console.WriteLine("ToolBarMode : {0}", sMode)

        ' すべてのメニューバーを無効にする
        BT_EXECUTE.Enabled = False
        ' Every command button is disabled first, so only the buttons named by the current mode's
        ' digits end up enabled. BT_HARDCOPY is not in this set and keeps whatever state it
        ' already has.
        BT_DELETE.Enabled = False
        BT_CLEAR.Enabled = False
        BT_SERCH.Enabled = False
        BT_LIST.Enabled = False
        BT_PRINTSET.Enabled = False
        BT_OUTPUT.Enabled = False
        BT_TOEXCEL.Enabled = False
        BT_END.Enabled = False

        ' それぞれの1の並びは、有効にするメニューを示す
        Dim i As Integer
        ' Each decimal digit of the mode value selects one button by its ST2ToolBarButton value.
        ' Example: a mode formatting as "140" enables the buttons whose ST2ToolBarButton values
        ' are 1, 4 and 0, and a digit that matches no button is ignored.
        For i = 0 To sMode.Length - 1
            ' CInt on a single character expects a digit. Repeated digits just re-enable the same
            ' button.
            Select Case CInt(sMode.Substring(i, 1))
                '登録
                Case ST2ToolBarButton.Execute
                    BT_EXECUTE.Enabled = True
                    Continue For
                    '削除
                Case ST2ToolBarButton.Delete
                    BT_DELETE.Enabled = True
                    Continue For
                    'クリア
                Case ST2ToolBarButton.Clear
                    BT_CLEAR.Enabled = True
                    Continue For
                    '検索
                Case ST2ToolBarButton.Serch
                    BT_SERCH.Enabled = True
                    Continue For
                    '一覧
                Case ST2ToolBarButton.List
                    BT_LIST.Enabled = True
                    Continue For
                    '印刷設定
                Case ST2ToolBarButton.OutPutSetting
                    BT_PRINTSET.Enabled = True
                    Continue For
                    '印刷
                Case ST2ToolBarButton.OutPut
                    BT_OUTPUT.Enabled = True
                    Continue For
                    'エクセル
                Case ST2ToolBarButton.ToExcel
                    BT_TOEXCEL.Enabled = True
                    Continue For
                    '終了
                Case ST2ToolBarButton.Finish
                    BT_END.Enabled = True
                    Continue For
            End Select
        Next
    End Sub

#End Region

#Region " データの出力処理（帳票、ファイル等）用 "

#Region " 定数定義 "

    ''' <summary>
    ''' Carries the wait message and parent form from InitOutPutDataParam to OutPutDataProc.
    ''' ExecuteProcess replaces it on each output run, just before the call.
    ''' </summary>
    Private m_OutputDataParam As OutPutDataParam = Nothing

#End Region

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 処理パラメータを初期処理
    ''' </summary>
    ''' <param name="strWaitMessage">待機メッセージ</param>
    ''' <param name="frm">親フォーム</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/27	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Private Sub InitOutPutDataParam(Optional ByVal strWaitMessage As String = Nothing, Optional ByVal frm As Form = Nothing)
        ' Either argument may be Nothing. OutPutDataProc then skips the wait dialog, the form
        ' disabling, or both.
        m_OutputDataParam = New OutPutDataParam(strWaitMessage, frm)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' データの出力処理を行う
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/27	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Private Sub OutPutDataProc()
        ' Declared outside the Try so the Finally block can close the dialog even when OutPutData
        ' throws.
        Dim dlgMessage As MESSAGEForm = Nothing
        ' The wait cursor stays until the Finally block restores the default, on both normal and
        ' failing paths.
        Cursor.Current = Cursors.WaitCursor
        Try
            ' Disabling the parent form blocks clicks and key input while output runs; the Finally
            ' block re-enables and reactivates it.
            If Not m_OutputDataParam.m_frm Is Nothing Then
                m_OutputDataParam.m_frm.Enabled = False
            End If

            ' A Nothing message means no wait dialog is shown; the cursor and form disabling still
            ' apply.
            If Not m_OutputDataParam.m_strWaitMessage Is Nothing Then
                dlgMessage = New MESSAGEForm
                dlgMessage.SetMessageString(m_OutputDataParam.m_strWaitMessage)
                dlgMessage.Show()
                dlgMessage.Activate()
                ' DoEvents lets the wait dialog paint before OutPutData, which runs on the UI
                ' thread, starts blocking it.
                System.Windows.Forms.Application.DoEvents()
            End If

            ' 出力処理を実行する。
            OutPutData()

        Catch oExcept As System.Exception
            ' The exception is rethrown after the Finally cleanup, so it reaches ExecuteProcess
            ' and AfterOutPutData is not called.
            Throw oExcept
        Finally
            ' 待機メッセージが表示されている場合は閉じる
            If Not dlgMessage Is Nothing Then
                ' The wait dialog is closed here, even when OutPutData threw.
                dlgMessage.Close()
                dlgMessage = Nothing
            End If

            ' 親フォームが存在する場合は使用可能に戻す
            If Not m_OutputDataParam.m_frm Is Nothing Then
                ' Re-enabling without reactivating could leave another window in front after the
                ' wait dialog closes.
                m_OutputDataParam.m_frm.Enabled = True
                m_OutputDataParam.m_frm.Activate()
            End If

            ' Restores the normal cursor, which was switched to the wait cursor at the start.
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' 処理パラメータクラス
    ''' </summary>
    ''' <remarks></remarks>
    Private Class OutPutDataParam

        ''' <summary>
        ''' Nothing means no wait dialog is shown.
        ''' </summary>
        Public m_strWaitMessage As String
        ''' <summary>
        ''' The form to disable during output; Nothing skips the disabling.
        ''' </summary>
        Public m_frm As Form = Nothing

        ''' <summary>
        ''' Takes the two values the output run needs: the wait message and the form to disable.
        ''' </summary>
        Public Sub New(ByVal strWaitMessage As String, ByVal frm As Form)
            m_strWaitMessage = strWaitMessage
            m_frm = frm
        End Sub

    End Class

#End Region

#Region " ツールバーパラメータ設定処理 "

    ''' <summary>
    ''' ツールバーモードを設定する
    ''' </summary>
    ''' <param name="bValue">ツールバーモード</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub SetToolBarInfo(ByVal bValue() As ST2ToolBarGroupType)
        ' The array is indexed by mode: entry 0 for new, 1 for modify, 2 for reference, as
        ' RB_Mode_Click and Load use it. Load also indexes it by FrmLg's mode value, so it must be
        ' set before the form loads and hold at least three entries.
        ToolBarMode = bValue
    End Sub


#End Region

#Region " 画面キャプチャ関連処理 "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' フォームのハードコピーを印刷します。
    ''' 
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/05/31	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Private Sub PrintScreen()
        ' The capture object is created on first use and reused for later hardcopies.
        If Not IsCaptureScreen() Then
            oCScreen = New DORTAZO.Common.ST2CaptureScreen()
        End If
        ' The form image is captured before printing, because the PrintPage handler draws the
        ' stored image rather than the live form.
        oCScreen.SetFormImageToCapture(Me)

        ' Print raises PD_PrintScreen_PrintPage, which draws the captured image and then resets
        ' it.
        PD_PrintScreen.Print()
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 画面キャプチャクラスを生成されているかを判定する
    ''' </summary>
    ''' <returns>生成されていればTrue、そうでなければFalse</returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/01	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Private Function IsCaptureScreen() As Boolean
        ' True once PrintScreen has created the capture object; it is never released afterwards.
        If Not IsNothing(oCScreen) Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "PFキー処理関連処理"
    ''' <summary>
    ''' Maps F-keys to the same commands as the toolbar. ExecuteProcess still refuses a command
    ''' whose button is disabled, so shortcuts follow the current mode.
    ''' </summary>
    Private Sub SetPFKeyAction(ByVal inKeyValue As System.Windows.Forms.Keys)
        'PFキーに対応するボタンを押す (PFキー対応)
        Select Case inKeyValue
            Case System.Windows.Forms.Keys.F1
                ' Moving focus to a button first raises Leave and Validating on the control being
                ' edited, as a mouse click on a toolbar button would, before the command runs.
                Me.BT_END.Focus()
                ExecuteProcess("BT_EXECUTE")
            Case System.Windows.Forms.Keys.F2
                Me.BT_END.Focus()
                ExecuteProcess("BT_DELETE")
            Case System.Windows.Forms.Keys.F3
                Me.BT_END.Focus()
                ExecuteProcess("BT_CLEAR")
            Case System.Windows.Forms.Keys.F4
            ' F4 to F11 each have an empty case and do nothing. Only F1, F2, F3 and F12 trigger
            ' commands.
            Case System.Windows.Forms.Keys.F5
            Case System.Windows.Forms.Keys.F6
            Case System.Windows.Forms.Keys.F7
            Case System.Windows.Forms.Keys.F8
            Case System.Windows.Forms.Keys.F9
            Case System.Windows.Forms.Keys.F10
            Case System.Windows.Forms.Keys.F11
            Case System.Windows.Forms.Keys.F12
                Me.BT_END.Focus()
                ExecuteProcess("BT_END")
        End Select
    End Sub
#End Region


    ''' <summary>
    ''' Walks the whole control tree recursively so that read-only TextBoxes, including those nested
    ''' in panels or group boxes, are skipped by Tab.
    ''' </summary>
    Public Sub SetTextTabstopOfControls(ByVal ctlControls As Control.ControlCollection)
        Dim ctlControl As Control
        For Each ctlControl In ctlControls
            If TypeOf ctlControl Is TextBox Then
                ' TypeOf also matches TextBox subclasses, and TabStop follows the current ReadOnly
                ' value only at the time of the call.
                ctlControl.TabStop = Not CType(ctlControl, TextBox).ReadOnly
            End If
            ' Recurses into every control, not only containers; controls without children just
            ' return at once.
            SetTextTabstopOfControls(ctlControl.Controls)
        Next
    End Sub

    ''' <summary>
    ''' Entry point for the tab-stop pass. It should be called again after ReadOnly states change,
    ''' for example after a mode switch.
    ''' </summary>
    Public Sub SetTextTabstop()
        Dim ctlControl As Control
        For Each ctlControl In Me.Controls
            If TypeOf ctlControl Is TextBox Then
                ctlControl.TabStop = Not CType(ctlControl, TextBox).ReadOnly
            End If
            ' Top-level controls are handled in this loop, and their descendants by
            ' SetTextTabstopOfControls.
            SetTextTabstopOfControls(ctlControl.Controls)
        Next
    End Sub

#Region " 画面処理 "

#Region " データ処理 "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 登録を行うか確認をする。
    ''' </summary>
    ''' <returns>エラーが存在しない場合</returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/23	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Function CheckExecute() As Boolean
        ' Returning False from an override stops the register command before BeforExecute,
        ' FrmLg.Execute and AfterExecute.
        Return True
    End Function

    ''' <summary>
    ''' Runs after CheckExecute passes and before FrmLg.Execute.
    ''' </summary>
    Public Overridable Sub BeforExecute()

    End Sub

    ''' <summary>
    ''' Runs only if FrmLg.Execute returns without throwing.
    ''' </summary>
    Public Overridable Sub AfterExecute()

    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 削除を行うか確認をする。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/23	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Function CheckDelete() As Boolean
        ' Returning False from an override cancels the delete before any hook or FrmLg.Delete
        ' runs.
        Return True
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 削除の前処理
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/23	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Sub BeforDelete()

    End Sub

    ''' <summary>
    ''' Runs only after FrmLg.Delete returns without throwing.
    ''' </summary>
    Public Overridable Sub AfterDelete()

    End Sub

#End Region

#Region " 画面クリア処理 "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 画面消去を実行するか確認をする。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/24	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Function CheckFormClear() As Boolean
        ' Returning False from an override stops the clear command before BeforeFormClear,
        ' FormClear and AfterFormClear.
        Return True
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 画面消去の前処理
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/24	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Sub BeforeFormClear()

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 画面消去
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/24	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Sub FormClear()

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 画面消去の後処理
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/24	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Sub AfterFormClear()

    End Sub

#End Region

#Region " 検索／一覧処理 "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 一覧表示を行うか確認をする。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/24	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Function CheckShowListData() As Boolean
        ' Gate for the list command; False skips the three list hooks.
        Return True
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''一覧表示の前処理
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/24	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Sub BeforeShowListData()

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 一覧表示
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/24	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Sub ShowListData()

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 一覧表示の後処理
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/24	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Sub AfterShowListData()

    End Sub

#End Region

#Region " 帳票出力処理 "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 帳票出力を行うか確認をする。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/24	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Function CheckOutPutData() As Boolean
        ' Gate for the output command. False skips BeforeOutPutData and the wait-dialog run of
        ' OutPutData.
        Return True
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 帳票出力前処理
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/24	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Sub BeforeOutPutData()

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 帳票出力
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/24	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Sub OutPutData()

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 帳票出力後処理
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/24	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Sub AfterOutPutData()

    End Sub

#End Region

#Region " Excel出力処理 "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Excel出力を行うかどうかの判定
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/24	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Function CheckToExcel() As Boolean
        ' Gate for the Excel command; False skips BeforeToExcel, ToExcel and AfterToExcel.
        Return True
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Excel出力前処理
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/24	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Sub BeforeToExcel()

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Excel出力
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/24	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Sub ToExcel()

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Excel出力後処理
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/24	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Sub AfterToExcel()

    End Sub


#End Region

#Region " 検索画面表示処理 "
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 検索画面登録
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/24	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Function CheckShowDialogWindow() As Boolean
        ' Gate for the search button (BT_SERCH); False skips the dialog hooks.
        Return True
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 検索画面登録前処理
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/24	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Sub BeforeShowDialogWindow()

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 検索画面表示処理
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/24	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Sub ShowDialogWindow()

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 検索画面表示後処理
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/24	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Sub AfterShowDialogWindow()

    End Sub

#End Region

#Region " 画面モード変更処理 "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' モード変更が可能か確認する。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/24	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Function CheckBeforeChangeMode() As Boolean
        ' Called by RB_Mode_Click before switching. False keeps the current mode and re-checks its
        ' radio button.
        Return True
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 新規モードに変更する。
    ''' </summary>
    ''' <param name="preMode">前のモード</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/24	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Sub ChangeNewMode(ByVal preMode As ST2FunctionMode)

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 修正モードへ変更する。
    ''' </summary>
    ''' <param name="preMode"></param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/24	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Sub ChangeModMode(ByVal preMode As ST2FunctionMode)

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 参照モードへ変更する。
    ''' </summary>
    ''' <param name="preMode"></param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/24	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Sub ChangeRefMode(ByVal preMode As ST2FunctionMode)

    End Sub

#End Region

#Region " データグリッドデザイン設定処理 "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' データグリッドのデザイン変更を行う（各帳票で独自定義する）
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub SetDataGridDesign()

    End Sub

#End Region

    ''' <summary>
    ''' フォームロード時に行う処理（各画面で独自定義する）
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub FormLoad()

    End Sub

#End Region

    ''' <summary>
    ''' 登録、削除などのコマンドックリック時の処理。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CommonButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_EXECUTE.Click, BT_DELETE.Click, BT_CLEAR.Click, BT_SERCH.Click, BT_LIST.Click, BT_OUTPUT.Click, BT_PRINTSET.Click, BT_END.Click, BT_TOEXCEL.Click, BT_HARDCOPY.Click
        ' 呼び出し元の特定
        Dim button As Windows.Forms.Button = CType(sender, Windows.Forms.Button)

        ' コマンドの実行
        ExecuteProcess(button.Name)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' ツールバーボタンのマウスオーバー処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/23	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' ボタン名に対応するコマンドを実行する。（チェック、前処理、処理、後処理の順）
    ''' </summary>
    ''' <param name="strName">ボタン名</param>
    Private Sub ExecuteProcess(ByVal strName As String)
        ' PFキーからの呼び出しでも、ボタンが使用不可なら何もしない
        Dim ctlButtons() As Control = Me.Controls.Find(strName, True)
        ' Find searches nested containers as well. A missing or disabled button ends the call, so
        ' F-keys cannot run commands that the current mode's toolbar has disabled.
        If ctlButtons.Length = 0 OrElse Not ctlButtons(0).Enabled Then Exit Sub

        ' Commands are chosen by the button's Name, so renaming a toolbar button in the designer
        ' silently disconnects it here.
        Select Case strName
            Case "BT_EXECUTE"
                If Not CheckExecute() Then Exit Sub
                BeforExecute()
                ' Register and delete are delegated to the logic object, which must already be
                ' assigned. Other commands run only overridable hooks on this form.
                FrmLg.Execute()
                AfterExecute()
            Case "BT_DELETE"
                If Not CheckDelete() Then Exit Sub
                BeforDelete()
                FrmLg.Delete()
                AfterDelete()
            Case "BT_CLEAR"
                If Not CheckFormClear() Then Exit Sub
                BeforeFormClear()
                FormClear()
                AfterFormClear()
            Case "BT_SERCH"
                If Not CheckShowDialogWindow() Then Exit Sub
                BeforeShowDialogWindow()
                ShowDialogWindow()
                AfterShowDialogWindow()
            Case "BT_LIST"
                If Not CheckShowListData() Then Exit Sub
                BeforeShowListData()
                ShowListData()
                AfterShowListData()
            Case "BT_OUTPUT"
                If Not CheckOutPutData() Then Exit Sub
                BeforeOutPutData()
                ' The message is shown in a wait dialog, and this form is disabled for the
                ' duration of OutPutData.
                InitOutPutDataParam("出力中です。しばらくお待ちください。", Me)
                OutPutDataProc()
                AfterOutPutData()
            Case "BT_TOEXCEL"
                If Not CheckToExcel() Then Exit Sub
                BeforeToExcel()
                ToExcel()
                AfterToExcel()
            Case "BT_PRINTSET"
                ' The printer setup, hardcopy and end commands have no Check or Before hooks and
                ' run directly.
                PD_PrinterSetting.ShowDialog()
            Case "BT_HARDCOPY"
                ' Captures and prints this form. This button has no MouseHover description and is
                ' not controlled by the toolbar mode digits.
                PrintScreen()
            Case "BT_END"
                ' Close raises the Closing event, so the exit confirmation in MAINForm_Closing
                ' still applies.
                Me.Close()
        End Select
    End Sub

    ''' <summary>
    ''' Runs for every close, whether from BT_END, F12 or the window's close box.
    ''' </summary>
    Private Sub MAINForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' 終了確認のメッセージを表示し、キャンセルされた場合は閉じない
        If bFormCloseMessage AndAlso ST2Message2.Show("SYS001") = DialogResult.Cancel Then
            ' Cancelling keeps the form open. With FormCloseMessage set to False, no message is
            ' shown and the close always proceeds.
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Shows the hovered button's accessible name and description in the first status panel; the
    ''' text stays until another button is hovered.
    ''' </summary>
    Private Sub CommonButton_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_EXECUTE.MouseHover, BT_DELETE.MouseHover, BT_CLEAR.MouseHover, BT_SERCH.MouseHover, BT_LIST.MouseHover, BT_OUTPUT.MouseHover, BT_PRINTSET.MouseHover, BT_END.MouseHover
        ' 呼び出し元の特定
        Dim button As Windows.Forms.Button = CType(sender, Windows.Forms.Button)

        ' ボタンの説明を出力します。
        SBP_S01.Text = button.AccessibleName + " : " + button.AccessibleDescription

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 画面ロード時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	2005/06/23	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Private Sub MainWindow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ロード時に初期処理に失敗した場合はフォームを閉じる。
        Dim bRes As Boolean = False
        ' Exceptions from the initialisation hooks are swallowed; bRes stays False, so the Finally
        ' block closes the form.
        Try

            ' 更新モードによって処理を分ける。
            If Me.GetReadMode Then
                ' 照会モードの初期処理
                bRes = Me.InitializeReadMode()
                ' The caption tag is appended only after InitializeReadMode returns, so it is
                ' skipped if that hook throws.
                Me.Text += " - [照会モード]"
            Else
                ' 更新モードの初期処理
                bRes = Me.InitializeWriteMode()
            End If

        Catch oExcept As System.Exception
        Finally
            ' False from either initialisation hook, or an exception, requests a close of the form
            ' being loaded.
            If Not bRes Then
                Me.Close()
            End If
        End Try

        ' 権限による制御
        Try
            ' In the designer there is no login, permission row or logic object, so permission and
            ' mode logic is skipped.
            If Not Me.DesignMode Then
                '------
                'UPD 05-09-03 DEBUG（権限チェック有効/無効対応）
                '------
                If m_bEnableAuthority Then
                    ' 権限によって選択できないコントロールを設定する
                    If ST2AuthorityManager.IsModifyAbleForm(m_drFormAuthority) And m_bNewModeAble Then
                        ' Both new and modify radio buttons depend on modify permission, each
                        ' combined with its own enable flag; reference needs reference permission.
                        Me.RB_NewMode.Enabled = True
                    Else
                        Me.RB_NewMode.Enabled = False
                    End If

                    If ST2AuthorityManager.IsModifyAbleForm(m_drFormAuthority) And m_bModModeAble Then
                        Me.RB_ModMode.Enabled = True
                    Else
                        Me.RB_ModMode.Enabled = False
                    End If

                    If ST2AuthorityManager.IsRefAbleForm(m_drFormAuthority) And m_bRefModeAble Then
                        Me.RB_RefMode.Enabled = True
                    Else
                        Me.RB_RefMode.Enabled = False
                    End If
                Else
                    ' With permission checks off, the caller's flags alone decide which mode
                    ' buttons can be chosen.
                    Me.RB_NewMode.Enabled = m_bNewModeAble
                    Me.RB_ModMode.Enabled = m_bModModeAble
                    Me.RB_RefMode.Enabled = m_bRefModeAble
                End If
            End If

            ' フォームロード時に行う処理
            Me.FormLoad()

            ' ツールバーの設定を行う。
            If Not Me.DesignMode Then
                ' Indexes ToolBarMode by FrmLg's current mode value. For the three known initial
                ' modes, the Select below replaces this with entry 0, 1 or 2.
                Me.SetToolBarButtonEnabled(Me.ToolBarMode(Me.FrmLg.GetMode))
            End If

            ' データグリッドのデザイン設定
            Me.SetDataGridDesign()

            ' m_iInitMode was resolved by CheckAuthority. If it is still OPT_MODE, no case
            ' matches, and FrmLg's mode and the radio buttons are left as they are.
            If Not Me.DesignMode Then
                ' モードによる設定
                ' 初期表示モードの設定
                Select Case m_iInitMode
                    Case ST2FunctionMode.NEW_MODE
                        Me.RB_NewMode.Checked = True
                        ' Order matters: the toolbar is set first, then FrmLg's mode, then the
                        ' hook. The hook receives the new mode itself as preMode, so an override
                        ' can tell the initial load from a later switch.
                        Me.SetToolBarButtonEnabled(Me.ToolBarMode(0))
                        Me.FrmLg.SetMode(ST2FunctionMode.NEW_MODE)
                        Me.SetMode(ST2FunctionMode.NEW_MODE)
                        Me.ChangeNewMode(ST2FunctionMode.NEW_MODE)
                    Case ST2FunctionMode.MOD_MODE
                        Me.RB_ModMode.Checked = True
                        Me.SetToolBarButtonEnabled(Me.ToolBarMode(1))
                        Me.FrmLg.SetMode(ST2FunctionMode.MOD_MODE)
                        Me.SetMode(ST2FunctionMode.MOD_MODE)
                        Me.ChangeModMode(ST2FunctionMode.MOD_MODE)
                    Case ST2FunctionMode.REF_MODE
                        Me.RB_RefMode.Checked = True
                        Me.SetToolBarButtonEnabled(Me.ToolBarMode(2))
                        Me.FrmLg.SetMode(ST2FunctionMode.REF_MODE)
                        Me.SetMode(ST2FunctionMode.REF_MODE)
                        Me.ChangeRefMode(ST2FunctionMode.REF_MODE)
                End Select
            End If

        Catch oExcept As System.Exception
            ' Failures after initialisation are logged and shown as message SYS012 with the error
            ' details, but the form stays open.
            ST2ErrorManager.WriteLog(oExcept)
            ST2Message2.Show("SYS012", "", ST2ErrorManager.GetErrorInfo(oExcept))
        End Try
    End Sub

    ''' <summary>
    ''' 照会画面、新規登録画面、修正画面、参照画面のモード切り替えを行う
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RB_Mode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_NewMode.Click, RB_ModMode.Click, RB_RefMode.Click
        ' The sender must be one of the three mode radio buttons; they are told apart by Name.
        Dim RB As RadioButton = CType(sender, RadioButton)
        ' The mode before the click is captured here. It is passed to the ChangeXMode hook as
        ' preMode, or restored if the switch is refused.
        Dim mode As ST2FunctionMode = Me.FrmLg.GetMode()
        Dim sName As String

        ' Clicking the button of the mode already active does nothing, so its hook does not run a
        ' second time.
        Select Case RB.Name.Trim()
            Case "RB_NewMode"
                If mode = ST2FunctionMode.NEW_MODE Then
                    Exit Sub
                End If
            Case "RB_ModMode"
                If mode = ST2FunctionMode.MOD_MODE Then
                    Exit Sub
                End If
            Case "RB_RefMode"
                If mode = ST2FunctionMode.REF_MODE Then
                    Exit Sub
                End If
        End Select

        ' 変更時の入力エラーチェック
        If CheckBeforeChangeMode() Then
            ' Only reached when CheckBeforeChangeMode allows the switch.
            sName = RB.Name.Trim()

            If sName = "RB_NewMode" Then
                ' FrmLg's mode is updated before the toolbar and hook, so overrides of
                ' ChangeNewMode already see the new mode in the logic object.
                FrmLg.SetMode(ST2FunctionMode.NEW_MODE)
                SetToolBarButtonEnabled(ToolBarMode(0))
                ChangeNewMode(mode)
            ElseIf sName = "RB_ModMode" Then
                FrmLg.SetMode(ST2FunctionMode.MOD_MODE)
                ' Entry 1 of ToolBarMode is the modify-mode toolbar.
                SetToolBarButtonEnabled(ToolBarMode(1))
                ChangeModMode(mode)
            ElseIf sName = "RB_RefMode" Then
                FrmLg.SetMode(ST2FunctionMode.REF_MODE)
                ' Entry 2 of ToolBarMode is the reference-mode toolbar.
                SetToolBarButtonEnabled(ToolBarMode(2))
                ChangeRefMode(mode)
            End If
        Else
            ' Refused switch: the radio button of the previous mode is re-checked. Example: in
            ' modify mode, clicking RB_NewMode with a failing check puts the check back on
            ' RB_ModMode.
            SetMode(mode)
        End If
    End Sub

    ''' <summary>
    ''' フォームのハードコピーを印刷します。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PD_PrintScreen_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PD_PrintScreen.PrintPage
        ' oCScreen is always set here, because PrintScreen creates it before calling Print.
        Try
            ' 描画する
            If Not IsNothing(oCScreen.GetFormImage()) Then
                ' The captured image is drawn unscaled at the page's top-left corner. HasMorePages
                ' is never set, so exactly one page prints.
                e.Graphics.DrawImage(oCScreen.GetFormImage(), 0, 0) '描画先とその位置
            End If
        Catch oExcept As System.Exception
            ' 処理は行わない
        Finally
            'Bitmapを内容をリセットする
            oCScreen.ResetBitmapImage()
        End Try
    End Sub

    ''' <summary>
    ''' Any F-key with Shift held is ignored. Ctrl and Alt combinations still reach SetPFKeyAction.
    ''' </summary>
    Private Sub MAINForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If Not e.Shift Then
            ' KeyValue is the Integer key code, implicitly converted to the Keys parameter.
            SetPFKeyAction(e.KeyValue)
        End If
    End Sub

    ''' <summary>
    ''' 画面リサイズ動作の変更
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MAINForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The lines and bars stretch with the form, leaving 20 pixels of margin for the lines.
        LA_Line1.Width = Me.Width - 20
        LA_LINE2.Width = Me.Width - 20
        SB_FUNCTION.Width = Me.Width
        SB_STATE.Width = Me.Width

        'BTの配置をフォーム幅に応じて変更する (画面の右寄せ)
        BT_EXECUTE.Left = Me.Width - 332
        ' Buttons are right-aligned at fixed offsets from the form width. Example: at width 1000,
        ' BT_EXECUTE sits at 668 and BT_END at 953; most gaps are 33 pixels, and a few are 27.
        BT_DELETE.Left = Me.Width - 299
        BT_CLEAR.Left = Me.Width - 266
        BT_SERCH.Left = Me.Width - 233
        BT_LIST.Left = Me.Width - 206
        BT_PRINTSET.Left = Me.Width - 173
        BT_OUTPUT.Left = Me.Width - 146
        BT_HARDCOPY.Left = Me.Width - 113
        BT_TOEXCEL.Left = Me.Width - 80
        BT_END.Left = Me.Width - 47

        'ステータスバーの大きさをフォーム幅に応じて変更する
        Dim nWidth As Integer
        ' The twelve F-key panels share the width equally. Example: 1000 / 12 = 83.33, which CType
        ' rounds to 83.
        nWidth = CType(Me.Width / 12, Integer)
        SBP_F01.Width = nWidth
        SBP_F02.Width = nWidth
        SBP_F03.Width = nWidth
        SBP_F04.Width = nWidth
        SBP_F05.Width = nWidth
        SBP_F06.Width = nWidth
        SBP_F07.Width = nWidth
        SBP_F08.Width = nWidth
        SBP_F09.Width = nWidth
        SBP_F10.Width = nWidth
        SBP_F11.Width = nWidth
        SBP_F12.Width = nWidth
        ' The state panels split the width 10:3:3. Example: at 1000, S01 is 625 and S02 and S03
        ' are 187.5 each, which CType rounds to even, giving 188 each.
        SBP_S01.Width = CType(Me.Width / 16 * 10, Integer)
        SBP_S02.Width = CType(Me.Width / 16 * 3, Integer)
        ' Rounding to even can make the three panels total one pixel more than the form width,
        ' 1001 in the example above.
        SBP_S03.Width = CType(Me.Width / 16 * 3, Integer)

        'フォームのタイトルが下敷きの後ろに隠れてしまう問題への対応
        LA_TITLE.SendToBack()
    End Sub

    ''' <summary>
    ''' タイトルのダブルクリックでフォームロジックのデータセットをビュアーに表示する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub LA_TITLE_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LA_TITLE.DoubleClick
        Dim frmDataViewer As DataSetViewer

        ' Opens a non-modal viewer on the logic object's dataset. The dataset is passed directly,
        ' and a new viewer opens on each double-click of the title.
        frmDataViewer = New DataSetViewer(FrmLg.GetDataSet())
        frmDataViewer.Show()
    End Sub

End Class
End Namespace
