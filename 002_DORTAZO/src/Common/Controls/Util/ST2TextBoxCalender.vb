' Combines a date text box and a "..." speed button into one control that can open a month
' calendar in a borderless pop-up form placed below it, or above it when the screen has no room.
' Clicking the button seeds the calendar from the text, and picking a day writes it back as
' yyyyMMdd. Any key in the calendar, Escape on the pop-up, or a move, resize, click, key press or
' activation of the owning form closes it without change. The owner-form events are handled only
' while evOwnFrm is set, from SetMyStyle(True) until CalenderFormClose clears it. SetMyStyle also
' lays out the two inner controls, with mSelfResizing keeping the Resize handler from re-entering
' it.
Imports DORTAZO.Common.Controls.Base

Namespace Common.Controls.Util
    ''' <summary>
    ''' カレンダの表示スタイルや挙動は以下のようにしてほしい
    ''' １．カレンダはムガク布を解除するまでスタイルをセットして表示する
    ''' ２．カレンダをセットしたフォームにスタイルを変更しておく
    ''' ３．カレンダがセットされたフォームが動く（移動する、リサイズする、
    '''    最小化する）場合にはカレンダを消去する（スタイルを戻す）
    ''' ４．カレンダがセットされたフォームが他アプリケーションよりアクティブ
    '''    になった場合、カレンダを消去し、スタイルも戻す
    ''' ５．カレンダを開いている最中にカレンダがセットされたフォーム上で
    '''    クリックした場合にはカレンダを消去する（スタイルを戻す）
    '''    （ボタン１と同じ）
    ''' 
    ''' ============================
    ''' 
    ''' BEFORELOSTFOCUSイベントの実装　2004/3/28
    ''' 
    ''' </summary>
    ''' <remarks></remarks>
    <System.Drawing.ToolboxBitmap(GetType(DateTimePicker))> _
    Partial Public Class ST2TextBoxCalender

        ''' <summary>
        ''' mSelfResizing stays True until the final SetMyStyle(False), so the Resize raised by
        ''' setting Width to 107 only sizes the parts. The text gets 107 - 21 - 2 = 84 and the
        ''' button starts at 86. SetMyStyle then gives the text a height of 19 and makes the control
        ''' 84 + 2 + 21 = 107 wide and 21 high.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            InitializeComponent()
            '
            mSelfResizing = True
            mText = New ST2TextBoxDate
            mText.Parent = Me
            mText.Text = ""
            ' evText, evBtn, evFrm and evMonCal point at the same objects as mText, mBtn, mFrm and
            ' MonthCal. These WithEvents copies are what the Handles clauses below listen to.
            evText = mText
            '
            mBtn = New ST2SpeedButton()
            mBtn.Parent = Me
            mBtn.Caption = "..."
            mBtn.Width = 21
            mBtn.Height = 21
            ' The button's Overloads Font changes only its caption font, here to bold.
            mBtn.Font = New Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Bold)
            ' Also sets the default state that the button returns to after each press.
            mBtn.Button = ST2SpeedButton.BtnState.Normal
            mBtn.CaptionLeft = 3
            evBtn = mBtn
            '
            mFrm = Nothing
            ' One pop-up form is made per control and is shown and hidden, not recreated, each
            ' time the calendar opens.
            mFrm = New Form
            mFrm.Visible = False
            evFrm = mFrm
            '
            MonthCal = Nothing
            MonthCal = New MonthCalendar
            MonthCal.Visible = False
            evMonCal = MonthCal
            MonthCal.Parent = mFrm
            ' With one selectable day, SelectionStart is the picked date that CalenderFormClose
            ' writes back.
            MonthCal.MaxSelectionCount = 1
            '
            mNewValue = ""
            mOldValue = ""
            '
            Me.Width = 107
            SetMyStyle(False)
            '
        End Sub

        'Windows フォーム デザイナで必要です。
        Public Sub New(ByVal Container As System.ComponentModel.IContainer)
            Me.New()
            Container.Add(Me)
        End Sub

        Public Function ToDateStr() As String
            Return Me.InTextBox.ToDateText()
        End Function
        Public Function TextWithSlash() As String
            Return Me.InTextBox.TextWithSlash
        End Function
        Public Function TextWithOutSlash() As String
            Return Me.InTextBox.TextWithOutSlash
        End Function

        Public ReadOnly Property InTextBox() As ST2TextBoxDate
            Get
                Return mText
            End Get
        End Property

        Public ReadOnly Property InButton() As ST2SpeedButton
            Get
                Return mBtn
            End Get
        End Property


        Private Const BtnSpltr As Integer = 2
        Private mSelfResizing As Boolean
        Private mFrm As Form        'カレンダをホストするフォーム
        Private P As Point              'フォームの位置
        Private mFormatChar As String   '形式
        Private mText As ST2TextBoxDate 'コンポジット（テキストボックス）
        Private MonthCal As MonthCalendar     'カレンダ
        Private mBtn As ST2SpeedButton               'ボタン
        Private mEnabled As Boolean = True
        Private mOldValue As String
        Private mNewValue As String
        Private mHasError As Boolean = False '最後のチェックの結果
        Private ErrorCounter As Integer = 0
        Private mOutPutLastDay As Boolean
#Region "イベントハンドラ"
        '
        '=========================================================================
        '
        ' BEFORE LOST FOCUS PROPERTIES
        '
        '=========================================================================
        '
        Public Event BeforeLostFocus(ByVal sender As Object, ByVal OldVal As String, _
                                  ByVal NewVal As String, ByRef HasError As Boolean)


        Private WithEvents evText As ST2TextBoxDate
        Private WithEvents evMonCal As MonthCalendar
        ''' <summary>
        ''' Set only while the calendar is open; while it is Nothing, none of the evOwnFrm handlers
        ''' run.
        ''' </summary>
        Private WithEvents evOwnFrm As Form    'カレンダーがセットされているフォーム
        Private WithEvents evFrm As Form
        Private WithEvents evBtn As ST2SpeedButton

#End Region

        '*************************************************
        'プロパティ区
        '*************************************************
        '----------------------
        'Enabledプロパティ
        '----------------------
        Public Property Enabled() As Boolean
            Get
                Return mEnabled
            End Get
            Set(ByVal Value As Boolean)
                ' The flag is passed to the two inner controls; the container's own Enabled is not
                ' set here.
                mEnabled = Value
                Me.evBtn.Enabled = mEnabled
                Me.evText.Enabled = mEnabled
            End Set
        End Property

        '----------------------
        'コンポジットに渡す
        '----------------------
        Public Overrides Property Text() As String
            Get
                ' Reads and writes go straight to the inner date box, with no format check at this
                ' level.
                Return mText.Text
            End Get
            Set(ByVal Value As String)
                '{フォーマット形式をチェック}
                mText.Text = Value

            End Set
        End Property
        '----------------------
        'Stringへの変換(YYYY/MM/DD)
        '----------------------
        Public Overrides Function ToString() As String
            ' An empty box is first filled from the calendar's Text, so this call also changes the
            ' text box.
            If mText.Text = "" Then
                '{フォーマット形式をチェック}
                mText.Text = Me.MonthCal.Text
            End If
            Return mText.Text
        End Function
        '----------------------
        'Dateへの変換
        '----------------------
        Public Function ToDate() As DateTime
            ' Same fill from the calendar as ToString before converting, so an empty box changes
            ' here too.
            If mText.Text = "" Then
                '{フォーマット形式をチェック}
                mText.Text = Me.MonthCal.Text
            End If
            Return mText.ToDate()
        End Function
        '----------------------
        'Integerへの変換
        '----------------------
        Public Function ToInteger() As Integer
            If mText.Text = "" Then
                '{フォーマット形式をチェック}
                mText.Text = Me.MonthCal.Text
            End If

            Return mText.ToInteger
        End Function

        '----------------------
        '形式
        '----------------------
        Public Property FormatChar() As String
            Get
                ' In VB both Nothing and an empty string compare equal to "", so either one yields
                ' the default pattern, which is then stored.
                If mFormatChar = "" Then
                    mFormatChar = "yyyy/MM/dd"
                End If
                Return mFormatChar
            End Get
            Set(ByVal Value As String)
                mFormatChar = Value
            End Set
        End Property


        Public Property OutPutLastDay() As Boolean
            Get
                Return mOutPutLastDay
            End Get
            Set(ByVal Value As Boolean)
                mOutPutLastDay = Value
            End Set
        End Property
        '----------------------
        '読み取り専用とタブストップの状態を設定 TextBox および CommandButton
        '----------------------
        Public Sub SetReadOnlyAndTabStop(ByVal Value As Boolean)
            ' The box stays enabled when read-only so its text can still be read. The button is
            ' disabled instead, and both drop out of the tab order.
            Me.InTextBox.ReadOnly = Value
            Me.InTextBox.Enabled = True
            Me.InTextBox.TabStop = Not Value
            Me.InButton.TabStop = Not Value
            Me.InButton.Enabled = Not Value '全てがtrueでくること 2004/3/9
        End Sub
        '----------------------
        'カレンダーの作成
        '----------------------
        Private Sub ShowCalender(ByVal DefaultDate As String)
            Try
                Try
                    ' CDate throws on text it cannot parse, and the inner catch then opens the
                    ' calendar on today's date.
                    MonthCal.SelectionStart = CDate(DefaultDate)
                    MonthCal.SelectionEnd = CDate(DefaultDate)
                Catch ex As System.Exception
                    MonthCal.SelectionStart = Today
                    MonthCal.SelectionEnd = Today
                End Try

                ' SetMyStyle(True) runs before Show so the pop-up already has its owner, size and
                ' position when it appears.
                SetMyStyle(True)
                MonthCal.Visible = True
                mFrm.Show()
            Catch ex As System.Exception
                'カレンダーがセットされているフォームをカレンダーに関連する
                'オブジェクトのある状態までにもどしてやる必要あり
                MsgBox(ex.Message)
                ' CalenderFormClose(False) hides the pop-up and writes the calendar's
                ' SelectionStart into the box, the same path a picked date takes.
                CalenderFormClose(False)
            End Try
        End Sub

        ''' <summary>
        ''' Hides the pop-up, restores the compact layout and returns focus to the text box. With
        ''' IsCancel False the selected day is written as yyyyMMdd, so 28 March 2004 becomes
        ''' 20040328; with True the text is left alone. Clearing evOwnFrm stops the owning form's
        ''' events from closing a calendar that is no longer open.
        ''' </summary>
        Private Sub CalenderFormClose(ByVal IsCancel As Boolean)
            '1 増殖したイベント解除
            '2 カレンダーインスタンス破棄
            '3 カレンダーがセットされているフォームのメニュー・ステータスバー表示
            '4 Focus
            '========
            Me.SetMyStyle(False)
            ' Hide keeps the form for the next opening, and evFrm_Closing, which drops the event
            ' wiring, does not run.
            mFrm.Hide()
            If Not IsCancel Then
                mText.Text = Format(MonthCal.SelectionStart, "yyyyMMdd")
                mText.Focus()
            Else
                mText.Focus()
            End If

            '
            evOwnFrm = Nothing

            Me.Refresh()
        End Sub
        Private Sub SetMyStyle(ByVal DoShowCalender As Boolean)
            Dim area As Rectangle
            mSelfResizing = True '呼ばれ過ぎると困るので。
            mBtn.Top = 0
            mText.Left = 0
            mText.Top = 0
            mText.Height = 19
            ' The button sits 2 pixels to the right of the text box, and both are pinned to the
            ' top.
            mBtn.Left = mText.Width + 2
            '
            If DoShowCalender Then
                ' With Owner set, the pop-up stays above the form holding this control. Assigning
                ' evOwnFrm hooks that form's Move, Resize, MouseDown, KeyDown and Activated
                ' handlers.
                mFrm.Owner = Me.FindForm()
                mFrm.StartPosition = FormStartPosition.Manual
                mFrm.ShowInTaskbar = False
                mFrm.FormBorderStyle = FormBorderStyle.None
                evOwnFrm = mFrm.Owner
                P.X = 0
                P.Y = 0
                ' P becomes the screen position of the parent's client origin, so adding Me.Top
                ' and Me.Left gives this control's screen position; Parent must not be Nothing.
                P = Me.Parent.PointToScreen(P)
                ' The working area of the screen containing P, which excludes the taskbar, bounds
                ' the placement checks below.
                area = Screen.GetWorkingArea(P)
                mFrm.Width = Me.MonthCal.Width + 2
                mFrm.Height = Me.MonthCal.Height + mBtn.Height + 2
                mFrm.Top = P.Y + Me.Top + Me.Height
                mFrm.Left = P.X + Me.Left
                ' These fixed sizes replace the ones just computed from the calendar, and the edge
                ' checks below use them.
                mFrm.Width = 166
                mFrm.Height = 147
                ' Example: a working-area bottom of 1040, P.Y 900, Me.Top 50 and Height 21 give
                ' Top 971. Since 971 + 147 = 1118 passes the bottom, the pop-up moves above the
                ' control to 900 + 50 - 147 = 803.
                If mFrm.Top + mFrm.Height > area.Bottom Then mFrm.Top = P.Y + Me.Top - mFrm.Height
                ' Keeps the pop-up from starting left of the working area.
                If mFrm.Left < area.Left Then mFrm.Left = area.Left
                ' Shifts the popup left to keep its right edge inside the working area.
                If mFrm.Left + mFrm.Width > area.Right Then mFrm.Left = area.Right - mFrm.Width
                '
                MonthCal.Top = 0
                MonthCal.Left = 0
                ' The calendar fills the pop-up from its top-left corner within the 166-pixel
                ' width.
                MonthCal.Width = 164
                '
            Else
                ' Compact layout: the control becomes text + 2 + button wide and as tall as the
                ' button, 21 by default.
                mText.Width = mBtn.Left - 2
                Me.Width = mText.Width + 2 + mBtn.Width
                Me.Height = mBtn.Height
            End If
            mSelfResizing = False
        End Sub

        Private Sub mMonCal_DateSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles evMonCal.DateSelected
            '
            CalenderFormClose(False)
        End Sub

        Private Sub evMonCal_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles evMonCal.KeyDown
            ' Any key pressed in the calendar, arrows included, closes it without taking a date.
            CalenderFormClose(True)
        End Sub

        Private Sub evBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles evBtn.Click
            Dim DefaultTime As String
            DefaultTime = mText.ToDateText
            ShowCalender(DefaultTime)
        End Sub

        Private Sub ST2TextBoxCalender_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
            ' Keeps the button flush right: for a Width of 150 and a 21-pixel button, the text
            ' gets 127 and the button starts at 129.
            mText.Width = Me.Width - mBtn.Width - 2
            mBtn.Left = mText.Width + 2
            '
            If Not (mSelfResizing) Then
                ' For size changes that do not come from SetMyStyle itself, the compact layout is
                ' reapplied, which also resets the height to the button's.
                SetMyStyle(False)
            End If
            Me.Refresh()
        End Sub

        Private Sub evOwnFrm_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles evOwnFrm.Move
            CalenderFormClose(True)
        End Sub

        Private Sub evOwnFrm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles evOwnFrm.MouseDown
            CalenderFormClose(True)
        End Sub

        Private Sub evOwnFrm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles evOwnFrm.KeyDown
            CalenderFormClose(True)
        End Sub

        Private Sub evFrm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles evFrm.KeyDown
            ' Only Escape cancels here; other keys on the pop-up form are ignored.
            If e.KeyData = Keys.Escape Then
                CalenderFormClose(True)
            End If
        End Sub

        Private Sub evOwnFrm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles evOwnFrm.Resize
            CalenderFormClose(True)
        End Sub

        Private Sub evFrm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles evFrm.Closing
            ' Setting the WithEvents fields to Nothing detaches their handlers once the pop-up
            ' form actually closes.
            evMonCal = Nothing
            evOwnFrm = Nothing
            evFrm = Nothing
        End Sub

        Private Sub ST2TextBoxCalender_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
        End Sub

        ''' <summary>
        ''' This handles the owning form's Activated event, so reactivating that form closes the
        ''' calendar.
        ''' </summary>
        Private Sub evFrm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles evOwnFrm.Activated
            CalenderFormClose(True)
        End Sub

        Private Sub ST2TextBoxCalender_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
            ' The inner controls are repainted whenever the container paints.
            Me.evBtn.Invalidate()
            Me.evText.Invalidate()
        End Sub

        Private Sub evText_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles evText.Move
            ST2TextBoxCalender_Move(sender, e)
        End Sub

        Private Sub evBtn_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles evBtn.Move
            ST2TextBoxCalender_Move(sender, e)
        End Sub

        Private Sub evText_BeforeLostFocus(ByVal sender As Object, ByVal OldVal As String, ByVal NewVal As String, ByRef HasError As Boolean) Handles evText.BeforeLostFocus
            ' Re-raised with the inner box's OldValue and NewValue. A subscriber's HasError goes
            ' back to the inner box and is kept in mHasError.
            RaiseEvent BeforeLostFocus(sender, Me.evText.OldValue, Me.evText.NewValue, HasError)
            mHasError = HasError

        End Sub

        Private Sub evText_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles evText.Leave
            ' Any exception in the conversion is caught and dropped, so leaving the box does not
            ' fail from here.
            Try
                If OutPutLastDay = True Then
                    ' Length 10 matches the slashed form, such as 2004/02/99.
                    If evText.Text.Length = 10 Then
                        ' The first eight characters of TextWithSlash plus 01 must form a date.
                        ' For 2004/02/99 that is 2004/02/01, so the year and month are checked but
                        ' the day 99 is not.
                        If IsDate(TextWithSlash.Substring(0, 8) & "01") Then
                            ' A day part of 99 triggers the conversion, while text starting with
                            ' 99 is left alone. For 2004/02/99, Substring(8, 2) is 99 and
                            ' Substring(0, 2) is 20.
                            If evText.Text.Substring(8, 2) = "99" And evText.Text.Substring(0, 2) <> "99" Then
                                ' GetLastDay's result replaces the text, which the next line then
                                ' reformats with slashes through the box's TextWithSlash.
                                evText.Text = DORTAZO.Common.Util.ST2DateUtil.GetLastDay(evText.Text)
                                evText.Text = evText.TextWithSlash()
                            End If
                        End If
                    End If
                End If
            Catch ex As System.Exception

            End Try
        End Sub
    End Class
End Namespace
