Imports DORTAZO.Common

Namespace Frame.Forms

    Partial Class MMTForm
        Inherits MAINForm

        'フォームは、コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Protected WithEvents CK_Del_Dat As System.Windows.Forms.CheckBox
        Protected WithEvents PL_Data As System.Windows.Forms.Panel
        Public WithEvents BT_ADD As System.Windows.Forms.Button
        Public WithEvents BT_DEL As System.Windows.Forms.Button
        Public WithEvents BT_GridCancel As System.Windows.Forms.Button

        'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
        'Windows フォーム デザイナを使用して変更できます。  
        'コード エディタを使って変更しないでください。
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.CK_Del_Dat = New System.Windows.Forms.CheckBox
            Me.BT_ADD = New System.Windows.Forms.Button
            Me.BT_DEL = New System.Windows.Forms.Button
            Me.PL_Data = New System.Windows.Forms.Panel
            Me.BT_GridCancel = New System.Windows.Forms.Button
            Me.PL_Data.SuspendLayout()
            Me.SuspendLayout()
            '
            'MAINForm
            '
            Me.RB_NewMode.Name = "RB_NewMode"
            Me.RB_NewMode.TabStop = False
            Me.RB_ModMode.Name = "RB_ModMode"
            Me.RB_RefMode.Name = "RB_RefMode"
            Me.TB_MENU.Name = "TB_MENU"
            Me.LA_TITLE.Name = "LA_TITLE"
            Me.GB_MODE.Name = "GB_MODE"
            '
            'CK_Del_Dat
            '
            Me.CK_Del_Dat.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
            Me.CK_Del_Dat.Location = New System.Drawing.Point(225, 111)
            Me.CK_Del_Dat.Name = "CK_Del_Dat"
            Me.CK_Del_Dat.Size = New System.Drawing.Size(136, 20)
            Me.CK_Del_Dat.TabIndex = 276
            Me.CK_Del_Dat.TabStop = False
            Me.CK_Del_Dat.Text = "削除済みデータ表示"
            '
            'BT_ADD
            '
            Me.BT_ADD.Location = New System.Drawing.Point(63, 24)
            Me.BT_ADD.Name = "BT_ADD"
            Me.BT_ADD.Size = New System.Drawing.Size(72, 21)
            Me.BT_ADD.TabIndex = 277
            Me.BT_ADD.TabStop = False
            Me.BT_ADD.Text = "仮登録"
            '
            'BT_DEL
            '
            Me.BT_DEL.Location = New System.Drawing.Point(138, 24)
            Me.BT_DEL.Name = "BT_DEL"
            Me.BT_DEL.Size = New System.Drawing.Size(72, 21)
            Me.BT_DEL.TabIndex = 278
            Me.BT_DEL.TabStop = False
            Me.BT_DEL.Text = "クリア"
            '
            'PL_Data
            '
            Me.PL_Data.Controls.Add(Me.BT_DEL)
            Me.PL_Data.Controls.Add(Me.BT_ADD)
            Me.PL_Data.Location = New System.Drawing.Point(213, 213)
            Me.PL_Data.Name = "PL_Data"
            Me.PL_Data.Size = New System.Drawing.Size(258, 84)
            Me.PL_Data.TabIndex = 279
            '
            'BT_GridCancel
            '
            Me.BT_GridCancel.Location = New System.Drawing.Point(330, 348)
            Me.BT_GridCancel.Name = "BT_GridCancel"
            Me.BT_GridCancel.Size = New System.Drawing.Size(72, 21)
            Me.BT_GridCancel.TabIndex = 280
            Me.BT_GridCancel.Text = "取消"
            '
            'MMTForm
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(6, 12)
            Me.ClientSize = New System.Drawing.Size(792, 573)
            Me.Controls.Add(Me.BT_GridCancel)
            Me.Controls.Add(Me.PL_Data)
            Me.Controls.Add(Me.CK_Del_Dat)
            Me.Name = "MMTForm"
            Me.Text = "MAINFrame[ - ]"
            Me.Controls.SetChildIndex(Me.TB_MENU, 0)
            Me.Controls.SetChildIndex(Me.GB_MODE, 0)
            Me.Controls.SetChildIndex(Me.LA_TITLE, 0)
            Me.Controls.SetChildIndex(Me.CK_Del_Dat, 0)
            Me.Controls.SetChildIndex(Me.PL_Data, 0)
            Me.Controls.SetChildIndex(Me.BT_GridCancel, 0)
            Me.PL_Data.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
