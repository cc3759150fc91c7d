Namespace Frame.Forms
Partial Class MAINForm

    'Form は、コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents IL_Form As System.Windows.Forms.ImageList
    Friend WithEvents SB_STATE As System.Windows.Forms.StatusBar
    Protected WithEvents GB_MODE As System.Windows.Forms.GroupBox
    Friend WithEvents LA_Line1 As System.Windows.Forms.Label
    Friend WithEvents LA_LINE2 As System.Windows.Forms.Label
    Friend WithEvents PL_FOOT As System.Windows.Forms.Panel
    Friend WithEvents SB_FUNCTION As System.Windows.Forms.StatusBar
    Friend WithEvents SBP_F01 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SBP_F02 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SBP_F03 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SBP_F04 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SBP_F05 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SBP_F06 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SBP_F07 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SBP_F08 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SBP_F09 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SBP_F10 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SBP_F11 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SBP_F12 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SBP_S01 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SBP_S02 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SBP_S03 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents TBB_EXECUTE As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBB_DELETE As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBB_CLEAR As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBB_SEP1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBB_SERCH As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBB_VIEW As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBB_SEP2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBB_OUTPUT As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBB_SEP3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBB_END As System.Windows.Forms.ToolBarButton
    Protected WithEvents RB_NewMode As System.Windows.Forms.RadioButton
    Protected WithEvents RB_ModMode As System.Windows.Forms.RadioButton
    Protected WithEvents RB_RefMode As System.Windows.Forms.RadioButton
    Protected WithEvents TB_MENU As System.Windows.Forms.ToolBar
    Friend WithEvents BT_EXECUTE As DORTAZO.Common.Controls.Base.ST2Button
    Friend WithEvents BT_DELETE As DORTAZO.Common.Controls.Base.ST2Button
    Friend WithEvents BT_CLEAR As DORTAZO.Common.Controls.Base.ST2Button
    Friend WithEvents BT_SERCH As DORTAZO.Common.Controls.Base.ST2Button
    Friend WithEvents BT_LIST As DORTAZO.Common.Controls.Base.ST2Button
    Friend WithEvents BT_OUTPUT As DORTAZO.Common.Controls.Base.ST2Button
    Friend WithEvents PD_PrinterSetting As System.Windows.Forms.PrintDialog
    Friend WithEvents BT_PRINTSET As DORTAZO.Common.Controls.Base.ST2Button
    Friend WithEvents PD_PrintScreen As System.Drawing.Printing.PrintDocument
    Public WithEvents LA_TITLE As System.Windows.Forms.Label
    Friend WithEvents BT_END As DORTAZO.Common.Controls.Base.ST2Button
    Friend WithEvents BT_TOEXCEL As DORTAZO.Common.Controls.Base.ST2Button
    Friend WithEvents BT_HARDCOPY As DORTAZO.Common.Controls.Base.ST2Button

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MAINForm))
        Me.LA_Line1 = New System.Windows.Forms.Label
        Me.LA_LINE2 = New System.Windows.Forms.Label
        Me.PL_FOOT = New System.Windows.Forms.Panel
        Me.SB_FUNCTION = New System.Windows.Forms.StatusBar
        Me.SBP_F01 = New System.Windows.Forms.StatusBarPanel
        Me.SBP_F02 = New System.Windows.Forms.StatusBarPanel
        Me.SBP_F03 = New System.Windows.Forms.StatusBarPanel
        Me.SBP_F04 = New System.Windows.Forms.StatusBarPanel
        Me.SBP_F05 = New System.Windows.Forms.StatusBarPanel
        Me.SBP_F06 = New System.Windows.Forms.StatusBarPanel
        Me.SBP_F07 = New System.Windows.Forms.StatusBarPanel
        Me.SBP_F08 = New System.Windows.Forms.StatusBarPanel
        Me.SBP_F09 = New System.Windows.Forms.StatusBarPanel
        Me.SBP_F10 = New System.Windows.Forms.StatusBarPanel
        Me.SBP_F11 = New System.Windows.Forms.StatusBarPanel
        Me.SBP_F12 = New System.Windows.Forms.StatusBarPanel
        Me.SB_STATE = New System.Windows.Forms.StatusBar
        Me.SBP_S01 = New System.Windows.Forms.StatusBarPanel
        Me.SBP_S02 = New System.Windows.Forms.StatusBarPanel
        Me.SBP_S03 = New System.Windows.Forms.StatusBarPanel
        Me.GB_MODE = New System.Windows.Forms.GroupBox
        Me.RB_NewMode = New System.Windows.Forms.RadioButton
        Me.RB_ModMode = New System.Windows.Forms.RadioButton
        Me.RB_RefMode = New System.Windows.Forms.RadioButton
        Me.TB_MENU = New System.Windows.Forms.ToolBar
        Me.TBB_EXECUTE = New System.Windows.Forms.ToolBarButton
        Me.TBB_DELETE = New System.Windows.Forms.ToolBarButton
        Me.TBB_CLEAR = New System.Windows.Forms.ToolBarButton
        Me.TBB_SEP1 = New System.Windows.Forms.ToolBarButton
        Me.TBB_SERCH = New System.Windows.Forms.ToolBarButton
        Me.TBB_VIEW = New System.Windows.Forms.ToolBarButton
        Me.TBB_SEP2 = New System.Windows.Forms.ToolBarButton
        Me.TBB_OUTPUT = New System.Windows.Forms.ToolBarButton
        Me.TBB_SEP3 = New System.Windows.Forms.ToolBarButton
        Me.TBB_END = New System.Windows.Forms.ToolBarButton
        Me.IL_Form = New System.Windows.Forms.ImageList(Me.components)
        Me.LA_TITLE = New System.Windows.Forms.Label
        Me.BT_END = New DORTAZO.Common.Controls.Base.ST2Button
        Me.BT_EXECUTE = New DORTAZO.Common.Controls.Base.ST2Button
        Me.BT_DELETE = New DORTAZO.Common.Controls.Base.ST2Button
        Me.BT_CLEAR = New DORTAZO.Common.Controls.Base.ST2Button
        Me.BT_SERCH = New DORTAZO.Common.Controls.Base.ST2Button
        Me.BT_LIST = New DORTAZO.Common.Controls.Base.ST2Button
        Me.BT_OUTPUT = New DORTAZO.Common.Controls.Base.ST2Button
        Me.BT_PRINTSET = New DORTAZO.Common.Controls.Base.ST2Button
        Me.PD_PrinterSetting = New System.Windows.Forms.PrintDialog
        Me.PD_PrintScreen = New System.Drawing.Printing.PrintDocument
        Me.BT_TOEXCEL = New DORTAZO.Common.Controls.Base.ST2Button
        Me.BT_HARDCOPY = New DORTAZO.Common.Controls.Base.ST2Button
        Me.PL_FOOT.SuspendLayout()
        CType(Me.SBP_F01, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBP_F02, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBP_F03, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBP_F04, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBP_F05, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBP_F06, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBP_F07, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBP_F08, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBP_F09, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBP_F10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBP_F11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBP_F12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBP_S01, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBP_S02, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBP_S03, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GB_MODE.SuspendLayout()
        Me.SuspendLayout()
        '
        'LA_Line1
        '
        Me.LA_Line1.BackColor = System.Drawing.SystemColors.ControlText
        Me.LA_Line1.Location = New System.Drawing.Point(6, 45)
        Me.LA_Line1.Name = "LA_Line1"
        Me.LA_Line1.Size = New System.Drawing.Size(774, 3)
        Me.LA_Line1.TabIndex = 27
        '
        'LA_LINE2
        '
        Me.LA_LINE2.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LA_LINE2.Location = New System.Drawing.Point(9, 48)
        Me.LA_LINE2.Name = "LA_LINE2"
        Me.LA_LINE2.Size = New System.Drawing.Size(774, 3)
        Me.LA_LINE2.TabIndex = 26
        '
        'PL_FOOT
        '
        Me.PL_FOOT.Controls.Add(Me.SB_FUNCTION)
        Me.PL_FOOT.Controls.Add(Me.SB_STATE)
        Me.PL_FOOT.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PL_FOOT.Location = New System.Drawing.Point(0, 531)
        Me.PL_FOOT.Name = "PL_FOOT"
        Me.PL_FOOT.Size = New System.Drawing.Size(792, 42)
        Me.PL_FOOT.TabIndex = 32
        '
        'SB_FUNCTION
        '
        Me.SB_FUNCTION.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SB_FUNCTION.Location = New System.Drawing.Point(0, 0)
        Me.SB_FUNCTION.Name = "SB_FUNCTION"
        Me.SB_FUNCTION.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.SBP_F01, Me.SBP_F02, Me.SBP_F03, Me.SBP_F04, Me.SBP_F05, Me.SBP_F06, Me.SBP_F07, Me.SBP_F08, Me.SBP_F09, Me.SBP_F10, Me.SBP_F11, Me.SBP_F12})
        Me.SB_FUNCTION.ShowPanels = True
        Me.SB_FUNCTION.Size = New System.Drawing.Size(792, 20)
        Me.SB_FUNCTION.SizingGrip = False
        Me.SB_FUNCTION.TabIndex = 33
        Me.SB_FUNCTION.Text = "StatusBar2"
        '
        'SBP_F01
        '
        Me.SBP_F01.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.SBP_F01.Text = "F1:登録"
        Me.SBP_F01.Width = 65
        '
        'SBP_F02
        '
        Me.SBP_F02.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.SBP_F02.Text = "F2:削除"
        Me.SBP_F02.Width = 65
        '
        'SBP_F03
        '
        Me.SBP_F03.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.SBP_F03.Text = "F3:ｸﾘｱ"
        Me.SBP_F03.Width = 65
        '
        'SBP_F04
        '
        Me.SBP_F04.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.SBP_F04.Text = "F4"
        Me.SBP_F04.Width = 65
        '
        'SBP_F05
        '
        Me.SBP_F05.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.SBP_F05.Text = "F5"
        Me.SBP_F05.Width = 65
        '
        'SBP_F06
        '
        Me.SBP_F06.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.SBP_F06.Text = "F6"
        Me.SBP_F06.Width = 65
        '
        'SBP_F07
        '
        Me.SBP_F07.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.SBP_F07.Text = "F7"
        Me.SBP_F07.Width = 65
        '
        'SBP_F08
        '
        Me.SBP_F08.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.SBP_F08.Text = "F8"
        Me.SBP_F08.Width = 65
        '
        'SBP_F09
        '
        Me.SBP_F09.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.SBP_F09.Text = "F9"
        Me.SBP_F09.Width = 65
        '
        'SBP_F10
        '
        Me.SBP_F10.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.SBP_F10.Text = "F10"
        Me.SBP_F10.Width = 65
        '
        'SBP_F11
        '
        Me.SBP_F11.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.SBP_F11.Text = "F11"
        Me.SBP_F11.Width = 65
        '
        'SBP_F12
        '
        Me.SBP_F12.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.SBP_F12.Text = "F12:終了"
        Me.SBP_F12.Width = 65
        '
        'SB_STATE
        '
        Me.SB_STATE.Location = New System.Drawing.Point(0, 20)
        Me.SB_STATE.Name = "SB_STATE"
        Me.SB_STATE.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.SBP_S01, Me.SBP_S02, Me.SBP_S03})
        Me.SB_STATE.ShowPanels = True
        Me.SB_STATE.Size = New System.Drawing.Size(792, 22)
        Me.SB_STATE.SizingGrip = False
        Me.SB_STATE.TabIndex = 32
        Me.SB_STATE.Text = "StatusBar1"
        '
        'SBP_S01
        '
        Me.SBP_S01.Text = "ｽﾃｰﾀｽ"
        Me.SBP_S01.ToolTipText = "dddd"
        Me.SBP_S01.Width = 500
        '
        'SBP_S02
        '
        Me.SBP_S02.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.SBP_S02.Text = "LoginUser"
        Me.SBP_S02.Width = 150
        '
        'SBP_S03
        '
        Me.SBP_S03.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.SBP_S03.Text = "YYYY/MM/DD"
        Me.SBP_S03.Width = 150
        '
        'GB_MODE
        '
        Me.GB_MODE.Controls.Add(Me.RB_NewMode)
        Me.GB_MODE.Controls.Add(Me.RB_ModMode)
        Me.GB_MODE.Controls.Add(Me.RB_RefMode)
        Me.GB_MODE.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GB_MODE.Location = New System.Drawing.Point(21, 63)
        Me.GB_MODE.Name = "GB_MODE"
        Me.GB_MODE.Size = New System.Drawing.Size(152, 37)
        Me.GB_MODE.TabIndex = 76
        Me.GB_MODE.TabStop = False
        '
        'RB_NewMode
        '
        Me.RB_NewMode.Appearance = System.Windows.Forms.Appearance.Button
        Me.RB_NewMode.Checked = True
        Me.RB_NewMode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RB_NewMode.Location = New System.Drawing.Point(4, 10)
        Me.RB_NewMode.Name = "RB_NewMode"
        Me.RB_NewMode.Size = New System.Drawing.Size(48, 24)
        Me.RB_NewMode.TabIndex = 0
        Me.RB_NewMode.TabStop = True
        Me.RB_NewMode.Text = "新規"
        Me.RB_NewMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RB_ModMode
        '
        Me.RB_ModMode.Appearance = System.Windows.Forms.Appearance.Button
        Me.RB_ModMode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RB_ModMode.Location = New System.Drawing.Point(52, 10)
        Me.RB_ModMode.Name = "RB_ModMode"
        Me.RB_ModMode.Size = New System.Drawing.Size(48, 24)
        Me.RB_ModMode.TabIndex = 0
        Me.RB_ModMode.Text = "修正"
        Me.RB_ModMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RB_RefMode
        '
        Me.RB_RefMode.Appearance = System.Windows.Forms.Appearance.Button
        Me.RB_RefMode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RB_RefMode.Location = New System.Drawing.Point(100, 10)
        Me.RB_RefMode.Name = "RB_RefMode"
        Me.RB_RefMode.Size = New System.Drawing.Size(48, 24)
        Me.RB_RefMode.TabIndex = 0
        Me.RB_RefMode.Text = "参照"
        Me.RB_RefMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TB_MENU
        '
        Me.TB_MENU.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.TBB_EXECUTE, Me.TBB_DELETE, Me.TBB_CLEAR, Me.TBB_SEP1, Me.TBB_SERCH, Me.TBB_VIEW, Me.TBB_SEP2, Me.TBB_OUTPUT, Me.TBB_SEP3, Me.TBB_END})
        Me.TB_MENU.ButtonSize = New System.Drawing.Size(37, 35)
        Me.TB_MENU.Divider = False
        Me.TB_MENU.Dock = System.Windows.Forms.DockStyle.None
        Me.TB_MENU.DropDownArrows = True
        Me.TB_MENU.Enabled = False
        Me.TB_MENU.ImageList = Me.IL_Form
        Me.TB_MENU.Location = New System.Drawing.Point(1000, 100)
        Me.TB_MENU.Name = "TB_MENU"
        Me.TB_MENU.ShowToolTips = True
        Me.TB_MENU.Size = New System.Drawing.Size(300, 39)
        Me.TB_MENU.TabIndex = 75
        Me.TB_MENU.Visible = False
        '
        'TBB_EXECUTE
        '
        Me.TBB_EXECUTE.ImageIndex = 1
        Me.TBB_EXECUTE.Text = "登録"
        '
        'TBB_DELETE
        '
        Me.TBB_DELETE.ImageIndex = 14
        Me.TBB_DELETE.Text = "削除"
        '
        'TBB_CLEAR
        '
        Me.TBB_CLEAR.ImageIndex = 13
        Me.TBB_CLEAR.Text = "ｸﾘｱ"
        '
        'TBB_SEP1
        '
        Me.TBB_SEP1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'TBB_SERCH
        '
        Me.TBB_SERCH.ImageIndex = 3
        Me.TBB_SERCH.Text = "検索"
        '
        'TBB_VIEW
        '
        Me.TBB_VIEW.ImageIndex = 4
        Me.TBB_VIEW.Text = "一覧"
        '
        'TBB_SEP2
        '
        Me.TBB_SEP2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'TBB_OUTPUT
        '
        Me.TBB_OUTPUT.ImageIndex = 2
        Me.TBB_OUTPUT.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.TBB_OUTPUT.Text = "出力"
        '
        'TBB_SEP3
        '
        Me.TBB_SEP3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'TBB_END
        '
        Me.TBB_END.ImageIndex = 0
        Me.TBB_END.Text = "終了"
        '
        'IL_Form
        '
        Me.IL_Form.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.IL_Form.ImageSize = New System.Drawing.Size(16, 16)
        Me.IL_Form.ImageStream = CType(resources.GetObject("IL_Form.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IL_Form.TransparentColor = System.Drawing.Color.Transparent
        '
        'LA_TITLE
        '
        Me.LA_TITLE.BackColor = System.Drawing.SystemColors.Control
        Me.LA_TITLE.Font = New System.Drawing.Font("ＭＳ ゴシック", 24.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LA_TITLE.Location = New System.Drawing.Point(6, 6)
        Me.LA_TITLE.Name = "LA_TITLE"
        Me.LA_TITLE.Size = New System.Drawing.Size(447, 36)
        Me.LA_TITLE.TabIndex = 74
        Me.LA_TITLE.Text = "画面タイトル"
        Me.LA_TITLE.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'BT_END
        '
        Me.BT_END.AccessibleDescription = "処理を終了します"
        Me.BT_END.AccessibleName = "終了"
        Me.BT_END.ImageIndex = 0
        Me.BT_END.ImageList = Me.IL_Form
        Me.BT_END.Location = New System.Drawing.Point(753, 15)
        Me.BT_END.Name = "BT_END"
        Me.BT_END.Size = New System.Drawing.Size(27, 27)
        Me.BT_END.SQLCode = Nothing
        Me.BT_END.TabIndex = 77
        Me.BT_END.TabStop = False
        Me.BT_END.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BT_END.ToolTipMessage = "処理を終了します"
        '
        'BT_EXECUTE
        '
        Me.BT_EXECUTE.AccessibleDescription = "画面に入力されているデータを登録します"
        Me.BT_EXECUTE.AccessibleName = "登録"
        Me.BT_EXECUTE.ImageIndex = 1
        Me.BT_EXECUTE.ImageList = Me.IL_Form
        Me.BT_EXECUTE.Location = New System.Drawing.Point(468, 15)
        Me.BT_EXECUTE.Name = "BT_EXECUTE"
        Me.BT_EXECUTE.Size = New System.Drawing.Size(27, 27)
        Me.BT_EXECUTE.SQLCode = Nothing
        Me.BT_EXECUTE.TabIndex = 78
        Me.BT_EXECUTE.TabStop = False
        Me.BT_EXECUTE.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BT_EXECUTE.ToolTipMessage = "画面に入力されているデータを登録します"
        '
        'BT_DELETE
        '
        Me.BT_DELETE.AccessibleDescription = "画面に入力されているデータを削除します"
        Me.BT_DELETE.AccessibleName = "削除"
        Me.BT_DELETE.ImageIndex = 7
        Me.BT_DELETE.ImageList = Me.IL_Form
        Me.BT_DELETE.Location = New System.Drawing.Point(501, 15)
        Me.BT_DELETE.Name = "BT_DELETE"
        Me.BT_DELETE.Size = New System.Drawing.Size(27, 27)
        Me.BT_DELETE.SQLCode = Nothing
        Me.BT_DELETE.TabIndex = 79
        Me.BT_DELETE.TabStop = False
        Me.BT_DELETE.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BT_DELETE.ToolTipMessage = "画面に入力されているデータを削除します"
        '
        'BT_CLEAR
        '
        Me.BT_CLEAR.AccessibleDescription = "画面に入力されている情報をクリアします"
        Me.BT_CLEAR.AccessibleName = "画面初期化"
        Me.BT_CLEAR.ImageIndex = 6
        Me.BT_CLEAR.ImageList = Me.IL_Form
        Me.BT_CLEAR.Location = New System.Drawing.Point(534, 15)
        Me.BT_CLEAR.Name = "BT_CLEAR"
        Me.BT_CLEAR.Size = New System.Drawing.Size(27, 27)
        Me.BT_CLEAR.SQLCode = Nothing
        Me.BT_CLEAR.TabIndex = 80
        Me.BT_CLEAR.TabStop = False
        Me.BT_CLEAR.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BT_CLEAR.ToolTipMessage = "画面に入力されている情報をクリアします"
        '
        'BT_SERCH
        '
        Me.BT_SERCH.AccessibleDescription = "検索ウィンドウを表示します"
        Me.BT_SERCH.AccessibleName = "検索"
        Me.BT_SERCH.ImageIndex = 3
        Me.BT_SERCH.ImageList = Me.IL_Form
        Me.BT_SERCH.Location = New System.Drawing.Point(567, 15)
        Me.BT_SERCH.Name = "BT_SERCH"
        Me.BT_SERCH.Size = New System.Drawing.Size(27, 27)
        Me.BT_SERCH.SQLCode = Nothing
        Me.BT_SERCH.TabIndex = 81
        Me.BT_SERCH.TabStop = False
        Me.BT_SERCH.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BT_SERCH.ToolTipMessage = "検索ウィンドウを表示します"
        '
        'BT_LIST
        '
        Me.BT_LIST.AccessibleDescription = "抽出条件に合致した情報を検索表示します"
        Me.BT_LIST.AccessibleName = "一覧表示"
        Me.BT_LIST.ImageIndex = 4
        Me.BT_LIST.ImageList = Me.IL_Form
        Me.BT_LIST.Location = New System.Drawing.Point(594, 15)
        Me.BT_LIST.Name = "BT_LIST"
        Me.BT_LIST.Size = New System.Drawing.Size(27, 27)
        Me.BT_LIST.SQLCode = Nothing
        Me.BT_LIST.TabIndex = 82
        Me.BT_LIST.TabStop = False
        Me.BT_LIST.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BT_LIST.ToolTipMessage = "抽出条件に合致した情報を検索表示します"
        '
        'BT_OUTPUT
        '
        Me.BT_OUTPUT.AccessibleDescription = "指定された帳票を出力します"
        Me.BT_OUTPUT.AccessibleName = "印刷"
        Me.BT_OUTPUT.ImageIndex = 2
        Me.BT_OUTPUT.ImageList = Me.IL_Form
        Me.BT_OUTPUT.Location = New System.Drawing.Point(654, 15)
        Me.BT_OUTPUT.Name = "BT_OUTPUT"
        Me.BT_OUTPUT.Size = New System.Drawing.Size(27, 27)
        Me.BT_OUTPUT.SQLCode = Nothing
        Me.BT_OUTPUT.TabIndex = 83
        Me.BT_OUTPUT.TabStop = False
        Me.BT_OUTPUT.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BT_OUTPUT.ToolTipMessage = "指定された帳票を出力します"
        '
        'BT_PRINTSET
        '
        Me.BT_PRINTSET.AccessibleDescription = "プリンタの設定を行います"
        Me.BT_PRINTSET.AccessibleName = "印刷設定"
        Me.BT_PRINTSET.ImageIndex = 8
        Me.BT_PRINTSET.ImageList = Me.IL_Form
        Me.BT_PRINTSET.Location = New System.Drawing.Point(627, 15)
        Me.BT_PRINTSET.Name = "BT_PRINTSET"
        Me.BT_PRINTSET.Size = New System.Drawing.Size(27, 27)
        Me.BT_PRINTSET.SQLCode = Nothing
        Me.BT_PRINTSET.TabIndex = 84
        Me.BT_PRINTSET.TabStop = False
        Me.BT_PRINTSET.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BT_PRINTSET.ToolTipMessage = "プリンタの設定を行います"
        '
        'PD_PrinterSetting
        '
        Me.PD_PrinterSetting.AllowPrintToFile = False
        Me.PD_PrinterSetting.AllowSelection = True
        Me.PD_PrinterSetting.AllowSomePages = True
        '
        'BT_TOEXCEL
        '
        Me.BT_TOEXCEL.ImageIndex = 9
        Me.BT_TOEXCEL.ImageList = Me.IL_Form
        Me.BT_TOEXCEL.Location = New System.Drawing.Point(720, 15)
        Me.BT_TOEXCEL.Name = "BT_TOEXCEL"
        Me.BT_TOEXCEL.Size = New System.Drawing.Size(27, 27)
        Me.BT_TOEXCEL.SQLCode = Nothing
        Me.BT_TOEXCEL.TabIndex = 85
        Me.BT_TOEXCEL.ToolTipMessage = "エクセル出力します"
        '
        'BT_HARDCOPY
        '
        Me.BT_HARDCOPY.ImageIndex = 10
        Me.BT_HARDCOPY.ImageList = Me.IL_Form
        Me.BT_HARDCOPY.Location = New System.Drawing.Point(687, 15)
        Me.BT_HARDCOPY.Name = "BT_HARDCOPY"
        Me.BT_HARDCOPY.Size = New System.Drawing.Size(27, 27)
        Me.BT_HARDCOPY.SQLCode = Nothing
        Me.BT_HARDCOPY.TabIndex = 86
        Me.BT_HARDCOPY.ToolTipMessage = "画面のハードコピーを印刷します"
        '
        'MAINForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 12)
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.Controls.Add(Me.BT_HARDCOPY)
        Me.Controls.Add(Me.BT_TOEXCEL)
        Me.Controls.Add(Me.BT_PRINTSET)
        Me.Controls.Add(Me.BT_OUTPUT)
        Me.Controls.Add(Me.BT_LIST)
        Me.Controls.Add(Me.BT_SERCH)
        Me.Controls.Add(Me.BT_CLEAR)
        Me.Controls.Add(Me.BT_DELETE)
        Me.Controls.Add(Me.BT_EXECUTE)
        Me.Controls.Add(Me.BT_END)
        Me.Controls.Add(Me.TB_MENU)
        Me.Controls.Add(Me.PL_FOOT)
        Me.Controls.Add(Me.LA_Line1)
        Me.Controls.Add(Me.LA_LINE2)
        Me.Controls.Add(Me.GB_MODE)
        Me.Controls.Add(Me.LA_TITLE)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "MAINForm"
        Me.Text = "MAINFrame"
        Me.PL_FOOT.ResumeLayout(False)
        CType(Me.SBP_F01, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBP_F02, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBP_F03, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBP_F04, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBP_F05, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBP_F06, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBP_F07, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBP_F08, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBP_F09, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBP_F10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBP_F11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBP_F12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBP_S01, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBP_S02, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBP_S03, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GB_MODE.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
