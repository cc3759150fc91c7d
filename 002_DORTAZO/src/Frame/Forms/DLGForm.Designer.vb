Namespace Frame.Forms

    Partial Class DLGForm
        Inherits DORTAZO.Common.App.ST2Form

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)

            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)

        End Sub

#Region " コード ジェネレータで生成されたコード "

        '備考: 以下のプロシージャは Windows フォーム デザイナで必要です。
        'Windows フォーム デザイナを使用して変更できます。  
        'コード エディタを使って変更しないでください。

        '***********************************************
        'コンポーネントプロパティ定義
        '***********************************************
        Protected WithEvents SBP_S01 As System.Windows.Forms.StatusBarPanel '    メッセージ用パネル
        Protected WithEvents SBP_S02 As System.Windows.Forms.StatusBarPanel '    ログインユーザー名表示用パネル
        Protected WithEvents PL_TOP As System.Windows.Forms.Panel
        Protected WithEvents ST2SB_OK As DORTAZO.Common.Controls.Util.ST2SpeedButton
        Protected WithEvents ST2SB_Cancel As DORTAZO.Common.Controls.Util.ST2SpeedButton
        Protected WithEvents SBP_S03 As System.Windows.Forms.StatusBarPanel '    年月日表示用パネル
        Protected WithEvents SBP_S04 As System.Windows.Forms.StatusBarPanel '    時間表示用パネル
        Friend WithEvents SB_STATE As System.Windows.Forms.StatusBar

        Private components As System.ComponentModel.IContainer

        '************************************************************
        'コンポーネントの初期化
        '************************************************************
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Me.SB_STATE = New System.Windows.Forms.StatusBar
            Me.SBP_S01 = New System.Windows.Forms.StatusBarPanel
            Me.SBP_S02 = New System.Windows.Forms.StatusBarPanel
            Me.SBP_S03 = New System.Windows.Forms.StatusBarPanel
            Me.SBP_S04 = New System.Windows.Forms.StatusBarPanel
            Me.PL_TOP = New System.Windows.Forms.Panel
            Me.ST2SB_OK = New DORTAZO.Common.Controls.Util.ST2SpeedButton(Me.components)
            Me.ST2SB_Cancel = New DORTAZO.Common.Controls.Util.ST2SpeedButton(Me.components)
            CType(Me.SBP_S01, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.SBP_S02, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.SBP_S03, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.SBP_S04, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.PL_TOP.SuspendLayout()
            Me.SuspendLayout()
            '
            'SB_STATE
            '
            Me.SB_STATE.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
            Me.SB_STATE.Location = New System.Drawing.Point(0, 353)
            Me.SB_STATE.Name = "SB_STATE"
            Me.SB_STATE.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.SBP_S01, Me.SBP_S02, Me.SBP_S03, Me.SBP_S04})
            Me.SB_STATE.ShowPanels = True
            Me.SB_STATE.Size = New System.Drawing.Size(544, 22)
            Me.SB_STATE.SizingGrip = False
            Me.SB_STATE.TabIndex = 38
            Me.SB_STATE.Text = "StatusBar1"
            '
            'SBP_S01
            '
            Me.SBP_S01.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
            Me.SBP_S01.Text = "ｽﾃｰﾀｽ"
            Me.SBP_S01.Width = 344
            '
            'SBP_S02
            '
            Me.SBP_S02.Alignment = System.Windows.Forms.HorizontalAlignment.Center
            Me.SBP_S02.Text = "LoginUser"
            '
            'SBP_S03
            '
            Me.SBP_S03.Alignment = System.Windows.Forms.HorizontalAlignment.Center
            Me.SBP_S03.Text = "YYYY/MM/DD"
            '
            'SBP_S04
            '
            Me.SBP_S04.Alignment = System.Windows.Forms.HorizontalAlignment.Center
            Me.SBP_S04.MinWidth = 0
            Me.SBP_S04.Text = "00:00:00"
            Me.SBP_S04.Width = 0
            '
            'PL_TOP
            '
            Me.PL_TOP.Controls.Add(Me.ST2SB_OK)
            Me.PL_TOP.Controls.Add(Me.ST2SB_Cancel)
            Me.PL_TOP.Dock = System.Windows.Forms.DockStyle.Top
            Me.PL_TOP.Location = New System.Drawing.Point(0, 0)
            Me.PL_TOP.Name = "PL_TOP"
            Me.PL_TOP.Size = New System.Drawing.Size(544, 60)
            Me.PL_TOP.TabIndex = 37
            '
            'ST2SB_OK
            '
            Me.ST2SB_OK.Button = DORTAZO.Common.Controls.Util.ST2SpeedButton.BtnState.Normal
            Me.ST2SB_OK.ButtonFont = New System.Drawing.Font("MS UI Gothic", 10.0!)
            Me.ST2SB_OK.Caption = "OK"
            Me.ST2SB_OK.CaptionLeft = 8
            Me.ST2SB_OK.CaptionTop = 8
            Me.ST2SB_OK.Font = New System.Drawing.Font("MS UI Gothic", 10.0!)
            Me.ST2SB_OK.Location = New System.Drawing.Point(60, 12)
            Me.ST2SB_OK.Name = "ST2SB_OK"
            Me.ST2SB_OK.Size = New System.Drawing.Size(44, 28)
            Me.ST2SB_OK.SQLCode = Nothing
            Me.ST2SB_OK.TabIndex = 52
            Me.ST2SB_OK.TabStop = False
            Me.ST2SB_OK.ToolTipMessage = ""
            '
            'ST2SB_Cancel
            '
            Me.ST2SB_Cancel.Button = DORTAZO.Common.Controls.Util.ST2SpeedButton.BtnState.Normal
            Me.ST2SB_Cancel.ButtonFont = New System.Drawing.Font("MS UI Gothic", 10.0!)
            Me.ST2SB_Cancel.Caption = "戻る"
            Me.ST2SB_Cancel.CaptionLeft = 8
            Me.ST2SB_Cancel.CaptionTop = 8
            Me.ST2SB_Cancel.Font = New System.Drawing.Font("MS UI Gothic", 10.0!)
            Me.ST2SB_Cancel.Location = New System.Drawing.Point(12, 12)
            Me.ST2SB_Cancel.Name = "ST2SB_Cancel"
            Me.ST2SB_Cancel.Size = New System.Drawing.Size(44, 28)
            Me.ST2SB_Cancel.SQLCode = Nothing
            Me.ST2SB_Cancel.TabIndex = 51
            Me.ST2SB_Cancel.TabStop = False
            Me.ST2SB_Cancel.ToolTipMessage = ""
            '
            'DLGForm
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(6, 12)
            Me.ClientSize = New System.Drawing.Size(544, 375)
            Me.Controls.Add(Me.SB_STATE)
            Me.Controls.Add(Me.PL_TOP)
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "DLGForm"
            Me.Text = "ST2Form[ - ]"
            CType(Me.SBP_S01, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.SBP_S02, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.SBP_S03, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.SBP_S04, System.ComponentModel.ISupportInitialize).EndInit()
            Me.PL_TOP.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

#End Region

    End Class

End Namespace
