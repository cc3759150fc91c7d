' Provides a base dialog window whose derived forms fill in InitForm, FormClear and InitGrid. The
' two-argument constructor marks the form as loading, builds its components and creates the
' DLGLogic instance kept in DlgLg. It also turns on key preview and writes the login ID and the
' formatted current date into two status bar panels. On Load the text boxes are cleared and
' InitForm runs; any exception is shown in a message box, and IsLoadingForm goes False afterwards
' whatever happens. The OK and Cancel speed buttons set DialogResult and close the form, and a
' close with no result set is reported as Cancel.
Namespace Frame.Forms

    '***************************************************************************************************************
    '　　機能：ダイアログベースフォーム
    '***************************************************************************************************************
    Public Class DLGForm

        '具部微変数定義
        Protected IsLoadingForm As Boolean      'フォームロード状態フラグ
        ''' <summary>
        ''' Created only by the two-argument constructor; it stays Nothing when the parameterless
        ''' one is used.
        ''' </summary>
        Protected DlgLg As DORTAZO.Frame.Logics.DLGLogic
        ''' <summary>
        ''' Set to an empty string by the two-argument constructor and left Nothing by the
        ''' parameterless one.
        ''' </summary>
        Protected TDG_SeqColName As String

        ''' <summary>
        ''' Both arguments go unchanged to the base constructor. The loading flag is raised before
        ''' InitializeComponent, so code that checks it while controls are being built sees True.
        ''' </summary>
        Public Sub New(ByVal strFormTypeID As String, ByVal strFormInstanceInfo As String)
            MyBase.New(strFormTypeID, strFormInstanceInfo)
            '************************************************************************************************
            '　初期処理
            '************************************************************************************************
            Me.IsLoadingForm = True

            '************************************************************************************************
            'コンポーネントの初期化
            '************************************************************************************************
            Me.InitializeComponent()
            '************************************************************************************************
            ' フォーム初期化フラグ設定
            '************************************************************************************************
            Me.IsLoadingForm = True

            '************************************************************************************************
            ' ビジネスロジック生成
            '************************************************************************************************
            Me.DlgLg = New DORTAZO.Frame.Logics.DLGLogic()

            '************************************************************************************************
            'その他初期化
            '************************************************************************************************
            Me.TDG_SeqColName = ""
            '************************************************************************************************
            '　キープレビュー設定
            '************************************************************************************************
            Me.KeyPreview = True

            '************************************************************************************************
            '　ステータスバー表示設定
            '************************************************************************************************
            SBP_S02.Text = DORTAZO.Common.App.ST2App.GetSystemInfo.GetLoginId
            ' The date string from the system info is reformatted with slashes by ST2DateUtil
            ' before display. Both panels exist only after InitializeComponent, so these
            ' assignments must stay after it.
            SBP_S03.Text = DORTAZO.Common.Util.ST2DateUtil.ConvDateStringToWithSlash(DORTAZO.Common.App.ST2App.GetSystemInfo.GetNowDate)
        End Sub
        ''' <summary>
        ''' Only the flag and the components are set up here, so DlgLg, TDG_SeqColName, KeyPreview
        ''' and the status bar panels keep their defaults.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            '************************************************************************************************
            '　初期処理
            '************************************************************************************************
            Me.IsLoadingForm = True

            '************************************************************************************************
            'コンポーネントの初期化
            '************************************************************************************************
            Me.InitializeComponent()
        End Sub

        '********************************************************************************
        '　　機能：フォームコントロール初期化処理
        '　　引数：なし
        '　　戻値：なし
        '********************************************************************************
        Protected Overridable Sub FormClear(Optional ByVal Cancel As Boolean = False)
            ' Load calls this with Cancel False. Only direct children of the second top-level
            ' control (index 1) are visited, and Item(1) throws if the form has fewer than two
            ' top-level controls.
            Dim ctrl As System.Windows.Forms.Control

            '************************************************************************************************
            '　機能：初期化キャンセルが選択された場合、全項目クリアしない
            '************************************************************************************************
            If Cancel = False Then
                '************************************************************************************************
                'テキストボックス系のテキストをクリアする。
                '************************************************************************************************
                For Each ctrl In Me.Controls.Item(1).Controls
                    ' The exact-type test skips classes derived from TextBox, so such boxes keep
                    ' their text.
                    If ctrl.GetType Is GetType(System.Windows.Forms.TextBox) Then
                        Dim tBox As System.Windows.Forms.TextBox
                        tBox = CType(ctrl, System.Windows.Forms.TextBox)
                        ' Setting Text here fires each box's TextChanged while IsLoadingForm is
                        ' still True.
                        tBox.Text = ""
                    End If
                Next
            End If
        End Sub

        '********************************************************************************
        '　機能：初期化処理
        '　引数：
        '　戻値：
        '　備考：
        '********************************************************************************
        Protected Overridable Sub InitForm()
        End Sub

        '********************************************************************************
        '　機能：グリット初期化処理
        '　引数：なし
        '　戻値：なし
        '　備考：フォームロード後、明細グリットの情報をデフォールト情報を設定する
        '　保留：
        '********************************************************************************
        Protected Overridable Sub InitGrid()
        End Sub

        '***************************************************************************************************************
        '　　機能：初期処理
        '　　引数：なし
        '　　戻値：なし
        '***************************************************************************************************************
        Private Sub DLGForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

            ' FormClear runs before InitForm, so values an override sets in InitForm are not wiped
            ' by the clearing.
            Try
                '************************************************************************************************
                'フォームコントロールの初期化処理
                '************************************************************************************************
                Me.FormClear()

                '********************************************************************************
                'フォーム毎の初期化の呼び出し
                '********************************************************************************
                Me.InitForm()
            Catch ex As System.Exception
                ' Errors are shown rather than rethrown, so the form still opens even when
                ' initialization stopped part way.
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            Finally
                '************************************************************************************************
                'ロード中（初期化中）フラグをOFFにする
                '************************************************************************************************
                Me.IsLoadingForm = False
            End Try
        End Sub

        '***************************************************************************************************************
        '　　機能：終了処理
        '　　引数：なし
        '　　戻値：なし
        '***************************************************************************************************************
        Private Sub DLGForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
            ' Closing from the title bar, or by Close without a button, leaves None; forcing
            ' Cancel gives the ShowDialog caller a definite result.
            If Me.DialogResult = System.Windows.Forms.DialogResult.None Then
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            End If
        End Sub


        '***********************************************************************************************************
        '　　機能：OK・戻るボタンクリック処理
        '　　引数：なし
        '　　戻値：なし
        '***********************************************************************************************************
        Private Sub ST2SB_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ST2SB_Cancel.Click, ST2SB_OK.Click
            ' One handler serves both buttons and tells them apart by control Name. Renaming
            ' either button makes its click fall to Case Else and do nothing, and the cast throws
            ' if the sender is not an ST2SpeedButton.
            Select Case CType(sender, DORTAZO.Common.Controls.Util.ST2SpeedButton).Name
                Case "ST2SB_Cancel"
                    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                    Me.Close()
                Case "ST2SB_OK"
                    ' DialogResult is set before Close, so the Closing handler sees a value other
                    ' than None and keeps OK.
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    Me.Close()
                Case Else
            End Select
        End Sub


    End Class

End Namespace
