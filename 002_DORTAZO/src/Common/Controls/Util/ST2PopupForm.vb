' A borderless popup window in the system tooltip colors, tied to an input control. Setting
' SenderControl makes the control's form the owner and hooks that form's Move, Resize, MouseDown,
' KeyDown and Activated events so each of them closes the popup. It can optionally hook the
' control's MouseLeave as well. It then places the popup at the cursor, kept inside the working
' area of the owner's screen. Escape also closes the popup, and on closing, focus returns to the
' owner and the owner and sender hooks are released.
Imports DORTAZO.Common.Controls.Base

Namespace Common.Controls.Util
    ''' <summary>
    ''' ﾎﾟｯﾌﾟｱｯﾌﾟFormｸﾗｽ
    ''' </summary>
    <System.Drawing.ToolboxBitmapAttribute(GetType(System.Windows.Forms.ContextMenu))> _
    Public Class ST2PopupForm


#Region " 変数宣言 "
        ''' <summary>
        ''' ﾌｫｰﾑｸﾛｰｽﾞのイベントを捕捉
        ''' </summary>
        Private WithEvents evFrm As ST2PopupForm
        ''' <summary>
        ''' 親フォームのイベントを捕捉して ﾎﾟｯﾌﾟｱｯﾌﾟﾌｫｰﾑをクローズする
        ''' </summary>
        Private WithEvents evOwnFrm As Form
        Private WithEvents evSenderCtrl As Windows.Forms.Control
        Private WithEvents mPicture As ST2PictureBox
        Private WithEvents mLBTitle As ST2Label
        Private WithEvents mLBMessage As ST2Label
        Private mSelfResizing As Boolean = True
        Private P As Point
        Private mFormatChar As String
        Private mSenderCtrl As Windows.Forms.Control
        Private mOldValue As String
        Private mHasError As Boolean = False
        '--- Const変数 ---
        Private Const WS_EX_TOOLWINDOW As Integer = &H80
        Private Const WS_POPUP As Integer = &H80000000
        Private Const WS_VISIBLE As Integer = &H10000000
        Private Const WS_SYSMENU As Integer = &H80000
        Private Const WS_MAXIMIZEBOX As Integer = &H10000
#End Region

#Region " New "
        Public Sub New()
            MyBase.New()
            Me.Visible = False

            'ポップアップ用に標準プロパティを指定し直し
            Me.StartPosition = FormStartPosition.Manual
            Me.ShowInTaskbar = False
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.BackColor = SystemColors.Info
            Me.ForeColor = SystemColors.InfoText

            ' Assigning itself to the WithEvents field attaches evFrm_KeyDown and evFrm_Closing to
            ' this form's own events.
            evFrm = Me

        End Sub
#End Region

#Region " CreateParams "
        'ポップアップの型を上書き
        Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
            Get
                Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams
                With cp
                    ' Assigning rather than OR-ing replaces every style bit the base would set, so
                    ' the window is created with the popup style alone.
                    .Style = WS_POPUP
                End With
                Return cp
            End Get
        End Property
#End Region

#Region " SenderControl "
        ''' <summary>
        ''' 入力ｺﾝﾄﾛｰﾙのｱｸｾｻ
        ''' </summary>
        ''' <param name="IsLinkEvent">ｲﾍﾞﾝﾄをﾘﾝｸする場合TRUE</param>
        ''' <value></value>
        ''' <remarks></remarks>
        Protected Overridable Property SenderControl(Optional ByVal IsLinkEvent As Boolean = False) As Windows.Forms.Control
            Get
                Return mSenderCtrl
            End Get
            Set(ByVal Value As System.Windows.Forms.Control)
                ' The setter needs a control that sits on a form. A control with no form raises an
                ' exception here, and passing Nothing fails on the FindForm call itself.
                If Value.FindForm Is Nothing Then Throw New System.Exception("このｺﾝﾄﾛｰﾙはﾌｫｰﾑがないため使用できません")
                mSenderCtrl = Value
                If IsLinkEvent Then
                    ' Only when IsLinkEvent is True does moving the mouse out of the control close
                    ' the popup.
                    evSenderCtrl = mSenderCtrl
                End If
                Me.Owner = mSenderCtrl.FindForm
                ' evOwnFrm must be assigned before SetPosition runs, because SetPosition converts
                ' coordinates through it.
                evOwnFrm = Me.Owner
                Call SetPosition()
            End Set
        End Property

        ''' <summary>
        ''' ポップアップの初期表示位置を設定
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overridable Sub SetPosition()
            Dim FullSize As System.Drawing.Rectangle
            mSelfResizing = True
            Me.Owner = mSenderCtrl.FindForm 'オーナーフォーム
            ' Without an owner form there is nothing to position against, so the popup keeps its
            ' current location.
            If Me.Owner Is Nothing Then
                Exit Sub
            End If

            P.X = 0
            P.Y = 0
            ' P becomes the screen position of the owner's client-area origin. It is used both to
            ' choose the screen and to flip the popup upward.
            P = evOwnFrm.PointToScreen(P)
            ' The working area of the screen that holds the owner.
            FullSize = System.Windows.Forms.Screen.GetWorkingArea(P)

            '表示位置

            '垂直

            Me.Top = Cursor.Position.Y + mSenderCtrl.Height
            '水平
            Me.Left = Cursor.Position.X  'マウス位置を左上にして表示
            ' Example: with a work-area bottom of 1040, cursor Y 1000, sender height 20 and popup
            ' height 100, Top is first 1020. Since 1120 > 1040, the popup moves above the sender:
            ' with P.Y 100 and sender Top 900, Top becomes 900.
            If Me.Top + Me.Height > FullSize.Bottom Then
                '下に余裕がないとき
                Me.Top = P.Y + mSenderCtrl.Top - Me.Height
            End If

            ' Left is kept between the working area's left edge and its right edge minus the popup
            ' width.
            If Me.Left < FullSize.Left Then Me.Left = FullSize.Left
            ' Example: with a right edge of 1920, width 300 and cursor X 1800, the right side
            ' would reach 2100, so Left becomes 1620. This right-edge check runs after the left
            ' clamp, so a popup wider than the work area ends up aligned to the right edge.
            If Me.Left + Me.Width > FullSize.Right Then
                '右に余裕がないとき
                Me.Left = FullSize.Right - Me.Width
            End If
            mSelfResizing = False
        End Sub

        ''' <summary>
        ''' ｵｰﾅｰﾌｫｰﾑがmoveした時
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub evOwnFrm_Move(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles evOwnFrm.Move
            ' The popup is not repositioned when the owner moves; it closes instead.
            Me.Close()
        End Sub

        ''' <summary>
        ''' ｵｰﾅｰﾌｫｰﾑﾏｳｽDownした時
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub evOwnFrm_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles evOwnFrm.MouseDown
            Me.Close()
        End Sub

        ''' <summary>
        ''' ｵｰﾅｰﾌｫｰﾑKeyDownした時
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub evOwnFrm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles evOwnFrm.KeyDown
            Me.Close()
        End Sub

        ''' <summary>
        ''' ESCでクローズさせる
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub evFrm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles evFrm.KeyDown
            ' KeyData includes modifier keys, so only a bare Escape closes the popup; Shift+Escape
            ' does not match.
            If e.KeyData = Keys.Escape Then
                Me.Close()
            End If
        End Sub

        ''' <summary>
        ''' ｵｰﾅｰﾌｫｰﾑがResizeした時
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub evOwnFrm_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles evOwnFrm.Resize
            Me.Close()
        End Sub

        ''' <summary>
        ''' クロージング時
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub evFrm_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles evFrm.Closing
            ' Focus returns to the owner before the hooks are dropped, so the user resumes on the
            ' form the popup belonged to.
            If Not evOwnFrm Is Nothing Then
                evOwnFrm.Focus()
            End If
            ' The closed popup no longer listens to its owner or sender.
            evOwnFrm = Nothing
            evSenderCtrl = Nothing
        End Sub


        ''' <summary>
        ''' ｵｰﾅｰﾌｫｰﾑがActivateした時
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub evFrm_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles evOwnFrm.Activated
            ' Despite its name, this handles the owner's Activated event: returning to the owner
            ' form closes the popup.
            Me.Close()
        End Sub

        ''' <summary>
        ''' 入力ｺﾝﾄﾛｰﾙからマウスがLeaveした時
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub evSenderCtrl_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles evSenderCtrl.MouseLeave
            ' Fires only when SenderControl was set with IsLinkEvent True; otherwise evSenderCtrl
            ' stays Nothing and this handler is never attached.
            Me.Close()
        End Sub


#End Region

    End Class

End Namespace
