' Shows a borderless month calendar beside a given control and reports the picked date through the
' OnSelectedDate event instead of writing it anywhere. The constructor and ShowCalender both lay
' the form out against the sender control through SetMyStyle, which also hooks the owner form's
' events through evOwnFrm. A date click closes the popup with a result. Escape, any key on the
' calendar, or moving, resizing, clicking, typing in or activating the owner form closes it as
' cancelled. CalenderFormClose hides rather than closes, so the same instance can be shown again.
Imports System.ComponentModel

Namespace Common.Controls.Util

    <ToolboxBitmap(GetType(MonthCalendar))> _
    Public Class ST2CalenderForm

        Private WithEvents evMonCal As MonthCalendar
        Private WithEvents evOwnFrm As Form

        ''' <summary>
        ''' Raised only on a non-cancelled close; SelectedDate is yyyy/MM/dd when WithSlash is True
        ''' and yyyyMMdd otherwise.
        ''' </summary>
        Public Event OnSelectedDate(ByVal sender As Object, ByVal SelectedDate As String)

        Private WithEvents evFrm As ST2PopupForm

        Private mSelfResizing As Boolean
        Private P As Point
        Private mFormatChar As String
        Private mSenderCtrl As System.Windows.Forms.Control

        Private MonthCal As New System.Windows.Forms.MonthCalendar
        Private mOldValue As String
        Private mHasError As Boolean = False
        Private mWithSlash As Boolean = False

        ''' <summary>
        ''' SetMyStyle already runs here, so the sender control's form and parent are read at
        ''' construction time.
        ''' </summary>
        Public Sub New(ByVal OwnerForm As Form, ByVal SenderControl As Control)
            MyBase.New()
            InitializeComponent()

            mSelfResizing = True
            Me.Visible = False
            evFrm = Me
            Me.Owner = OwnerForm
            mSenderCtrl = SenderControl

            MonthCal.Visible = False
            evMonCal = MonthCal
            MonthCal.Parent = Me
            MonthCal.MaxSelectionCount = 1
            Me.Width = 107
            Me.SetMyStyle(True)
        End Sub

        Public Function ToDateStr() As String
            ToDateStr = MonthCal.SelectionStart.ToString

        End Function

        Public Function TextWithSlash() As String
            TextWithSlash = Format(MonthCal.SelectionStart, "yyyy/MM/dd")

        End Function

        Public Function TextWithOutSlash() As String
            TextWithOutSlash = Format(MonthCal.SelectionStart, "yyyyMMdd")

        End Function

        Public Function ToDate() As Date
            ToDate = MonthCal.SelectionStart
        End Function

        Public Function ToInteger() As Integer
            ToInteger = Format(MonthCal.SelectionStart, "yyyyMMdd")

        End Function

        Public Property FormatChar() As String
            Get
                ' An unset or empty format reads back as yyyy/MM/dd, and that default is stored.
                If mFormatChar = "" Then mFormatChar = "yyyy/MM/dd"
                FormatChar = mFormatChar
            End Get
            Set(ByVal Value As String)
                mFormatChar = Value
            End Set
        End Property

        ''' <summary>
        ''' Chooses whether TextWithSlash or TextWithOutSlash supplies the OnSelectedDate text.
        ''' </summary>
        Public Property WithSlash() As Boolean
            Get
                WithSlash = mWithSlash

            End Get
            Set(ByVal Value As Boolean)
                mWithSlash = Value
            End Set
        End Property

        Public Overloads Sub ShowCalender(ByVal DefaultDate As String)
            Try

                Try
                    ' The string converts to Date implicitly; text that does not convert, or falls
                    ' outside the calendar's range, selects today instead.
                    MonthCal.SelectionStart = DefaultDate
                    MonthCal.SelectionEnd = DefaultDate

                Catch ex As System.Exception

                    MonthCal.SelectionStart = Today
                    MonthCal.SelectionEnd = Today
                End Try
                ' Layout is recomputed on every show, so the popup follows the sender even if its
                ' form has moved, and evOwnFrm is hooked again after the previous close cleared
                ' it.
                Me.SetMyStyle(True)

                MonthCal.Visible = True
                Me.Show()
            Catch ex As System.Exception
                MsgBox(ex.Message)
                CalenderFormClose(True)
            End Try
        End Sub

        Private Sub CalenderFormClose(ByVal IsCancel As Boolean)
            Me.SetMyStyle(False)
            Me.Hide()
            ' Hiding keeps the instance for the next ShowCalender; clearing evOwnFrm detaches the
            ' owner-form handlers, so later moves or clicks on the owner no longer reach this
            ' method.
            evOwnFrm = Nothing

            Me.Refresh()

            '取消の場合は日付を送らない
            If IsCancel Then Exit Sub
            If WithSlash = False Then
                RaiseEvent OnSelectedDate(Me, TextWithOutSlash())
            Else
                RaiseEvent OnSelectedDate(Me, TextWithSlash())


            End If
        End Sub

        Private Overloads Sub SetMyStyle(ByVal DoShowCalender As Boolean)
            ' The working area is taken from the screen that holds the sender, once P is known.
            Dim R As Rectangle
            mSelfResizing = True

            If DoShowCalender = True Then
                ' The owner is taken from the sender's form; a sender not yet on a form makes the
                ' method exit early with no layout.
                Me.Owner = mSenderCtrl.FindForm
                evOwnFrm = Me.Owner
                If Me.Owner Is Nothing Then
                    Exit Sub
                End If
                Me.StartPosition = FormStartPosition.Manual
                Me.ShowInTaskbar = False
                Me.FormBorderStyle = FormBorderStyle.None
                Me.MaximizeBox = False
                Me.MinimizeBox = False
                P.X = 0
                P.Y = 0
                ' P is the sender's parent client origin on screen, so adding the sender's Top and
                ' Left gives the sender's screen position.
                P = mSenderCtrl.Parent.PointToScreen(P)
                R = Screen.GetWorkingArea(P)

                Me.Width = MonthCal.Width
                Me.Height = MonthCal.Height
                ' The check compares the type name as a string, so only that exact class takes
                ' this branch, where the 166-wide popup ends at the button's left edge instead of
                ' starting there.
                If mSenderCtrl.GetType.Name = "ST2PopCalenderButton" Then
                    Me.Top = P.Y + mSenderCtrl.Top + mSenderCtrl.Height
                    Me.Width = 166
                    Me.Left = P.X + mSenderCtrl.Left - Me.Width
                    Me.Height = 147
                Else
                    Me.Top = P.Y + mSenderCtrl.Top + mSenderCtrl.Height
                    Me.Left = P.X + mSenderCtrl.Left
                    Me.Width = 166
                    Me.Height = 147

                End If

                ' Overflowing the working area's bottom flips the popup above the sender: with P.Y
                ' 200, Top 30 and Height 20 the top is 250 and the bottom 397, so if R.Bottom is
                ' 380 the top becomes 230 - 147 = 83.
                If Me.Top + Me.Height > R.Bottom Then Me.Top = P.Y + mSenderCtrl.Top - Me.Height

                ' Horizontal clamping then pulls the 166-wide form back inside the working area.
                If Me.Left < R.Left Then Me.Left = R.Left
                If Me.Left + Me.Width > R.Right Then Me.Left = R.Right - Me.Width

                MonthCal.Top = 0
                MonthCal.Left = 0
                MonthCal.Width = 164


            End If

            mSelfResizing = False
        End Sub

        Private Sub mMonCal_DateSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles evMonCal.DateSelected
            CalenderFormClose(False)
        End Sub

        ''' <summary>
        ''' Every key on the calendar, arrows included, closes it as cancelled; only a click on a
        ''' date sends a value.
        ''' </summary>
        Private Sub evMonCal_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles evMonCal.KeyDown

            CalenderFormClose(True)
        End Sub


        ''' <summary>
        ''' This handler and the owner-form handlers below cancel the popup on any move, click, key
        ''' press or resize of the owner, so it never stays detached from the sender.
        ''' </summary>
        Private Sub evOwnFrm_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles evOwnFrm.Move
            CalenderFormClose(True)


        End Sub

        Private Sub evOwnFrm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles evOwnFrm.MouseDown
            CalenderFormClose(True)
        End Sub


        Private Sub evOwnFrm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles evOwnFrm.KeyDown
            CalenderFormClose(True)
        End Sub

        ''' <summary>
        ''' On the popup itself, only Escape cancels.
        ''' </summary>
        Private Sub evFrm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles evFrm.KeyDown
            If e.KeyData = Keys.Escape Then
                CalenderFormClose(True)
            End If
        End Sub

        Private Sub evOwnFrm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles evOwnFrm.Resize
            CalenderFormClose(True)
        End Sub

        ''' <summary>
        ''' Clearing both WithEvents fields detaches the calendar and owner-form handlers when the
        ''' form really closes, not just when it hides.
        ''' </summary>
        Private Sub evFrm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles evFrm.Closing
            evMonCal = Nothing


            evOwnFrm = Nothing

        End Sub

        Private Sub ST2TextBoxCalender_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
        End Sub

        ''' <summary>
        ''' Handles the owner form's Activated event, not the popup's, so returning focus to the
        ''' owner cancels the popup.
        ''' </summary>
        Private Sub evFrm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles evOwnFrm.Activated
            CalenderFormClose(True)
        End Sub
    End Class
End Namespace
