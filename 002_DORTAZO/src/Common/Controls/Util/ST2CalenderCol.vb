' Pops up a month calendar under a C1TrueDBGrid cell and writes the picked date back into that
' cell's column text. ShowCalender stores the grid, display column and slash flag in fields, seeds
' the selection from the given string, positions the form through SetMyStyle and shows it. A click
' or Enter then reaches mMonCal_DateSelected, which may consult DeleGateCheckLogic before
' CalenderFormClose formats the date, repaints the grid row and closes the form. ShowCalender must
' run before any close path, because those paths read the fields it sets.
Imports System.ComponentModel
Imports C1.Win.C1TrueDBGrid

Namespace Common.Controls.Util
    <ToolboxBitmap(GetType(MonthCalendar))> _
    Public Class ST2CalenderCol

        Private WithEvents evOwnFrm As Form
        Private WithEvents evFrm As ST2PopupForm
        Private WithEvents evMyST2CalenderCol As ST2CalenderCol
        ''' <summary>
        ''' Routes the calendar's DateSelected and KeyDown to the handlers below; after the
        ''' constructor it refers to the same control as MonthCal.
        ''' </summary>
        Private WithEvents evMonCal As MonthCalendar

        Private mSelfResizing As Boolean
        Private P As Point
        ''' <summary>
        ''' The formatting paths read this through FormatChar, whose getter also restores yyyyMMdd
        ''' when it is empty.
        ''' </summary>
        Private mFormatChar As String = "yyyyMMdd"
        Private mSenderGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
        ' カレンダーを表示したグリッド
        Public ParentGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid

        Private MonthCal As New System.Windows.Forms.MonthCalendar
        Private mCol As C1.Win.C1TrueDBGrid.C1DisplayColumn
        Private mOldValue As String
        Private mHasError As Boolean = False
        Private mWithSlash As Boolean
        Private mCancel As Boolean
        Private mSelectedDate As String
        ''' <summary>
        ''' Optional check run on the formatted date before anything is written; when left Nothing,
        ''' every selection is written.
        ''' </summary>
        Public DeleGateCheckLogic As CheckSelectedDate

        ''' <summary>
        ''' Builds the hidden calendar inside the form without placing it; the 107 width is replaced
        ''' by 164 once SetMyStyle runs from ShowCalender.
        ''' </summary>
        Public Sub New(ByVal OwnerForm As Form)
            MyBase.New()
            InitializeComponent()


            mSelfResizing = True
            Me.Visible = False
            evFrm = Me
            Me.Owner = OwnerForm
            ' Replaces the instance created by the field initializer, so MonthCal and evMonCal
            ' point at the same control.
            MonthCal = New MonthCalendar
            MonthCal.Visible = False
            evMonCal = MonthCal
            MonthCal.ShowToday = False
            MonthCal.Parent = Me
            ' A one-day selection keeps SelectionStart as the only date that the formatting paths
            ' read.
            MonthCal.MaxSelectionCount = 1
            Me.Width = 107
        End Sub

        Public Function ToDateStr() As String
            ToDateStr = MonthCal.SelectionStart.ToString

        End Function

        Public Function TextWithSlash() As String
            TextWithSlash = Format(MonthCal.SelectionStart, FormatChar)

        End Function

        Public Function TextWithOutSlash() As String
            TextWithOutSlash = Format(MonthCal.SelectionStart, FormatChar)

        End Function

        ''' <summary>
        ''' Always reads back as an empty string, and assigned values are ignored.
        ''' </summary>
        Public Overrides Property Text() As String
            Get
                Return ""
            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        Public Overrides Function ToString() As String

        End Function

        Public Function ToDate() As Date
            ToDate = MonthCal.SelectionStart
        End Function

        ''' <summary>
        ''' The eight-digit formatted string is converted to Integer implicitly, so the value reads
        ''' as year*10000 + month*100 + day.
        ''' </summary>
        Public Function ToInteger() As Integer
            ToInteger = Format(MonthCal.SelectionStart, "yyyyMMdd")
        End Function


        Public Property FormatChar() As String
            Get
                ' VB compares Nothing equal to "", so an unset or empty format falls back to
                ' yyyyMMdd, and that fallback is stored.
                If mFormatChar = "" Then mFormatChar = "yyyyMMdd"
                FormatChar = mFormatChar
            End Get
            Set(ByVal Value As String)
                mFormatChar = Value
            End Set
        End Property

        Overloads Sub ShowCalender(ByVal DefaultDate As String, ByRef Grid As C1TrueDBGrid, ByVal Col As C1DisplayColumn, Optional ByVal WithSlash As Boolean = True)
            Try
                Dim Ut As Common.Util.ST2DateUtil
                Grid.RefreshCol()
                Me.mCol = Col
                mSenderGrid = Grid
                mWithSlash = WithSlash

                ' The default string passes through both ST2DateUtil conversions and is then
                ' assigned to the calendar's Date property by implicit conversion.
                DefaultDate = Ut.ConvDateStringToRemoveSlash(DefaultDate)
                DefaultDate = Ut.ConvDateStringToWithSlash(DefaultDate)
                Try

                    ' If the string does not convert to a date, or lies outside the calendar's
                    ' range, the catch below selects today instead.
                    MonthCal.SelectionStart = DefaultDate
                    MonthCal.SelectionEnd = DefaultDate

                Catch ex As System.Exception
                    MonthCal.SelectionStart = Today
                    MonthCal.SelectionEnd = Today
                End Try
                Me.ParentGrid = mSenderGrid

                ' SetMyStyle reads mSenderGrid and mCol, so both must be assigned above before
                ' this call.
                Me.SetMyStyle(True)
                MonthCal.Visible = True
                Me.Show()
            Catch ex As System.Exception
                ' Any other failure is shown in a message box, and the form then closes as
                ' cancelled, leaving the cell unchanged.
                MsgBox(ex.Message)
                CalenderFormClose(True)

            End Try
        End Sub

        ''' <summary>
        ''' Writes the formatted date into the column only when the passed check returns True for
        ''' it; in either case the grid is refocused, its current row repainted and the form closed.
        ''' </summary>
        Private Sub CalenderFormClose(ByVal IsCancel As CheckSelectedDate)

            Dim tmpStr As String
            If mWithSlash Then
                tmpStr = Format(MonthCal.SelectionStart, FormatChar)
            Else
                tmpStr = Format(MonthCal.SelectionStart, "yyyyMMdd")
            End If
            If IsCancel(tmpStr) Then
                mCol.DataColumn.Text = tmpStr
            End If
            mSenderGrid.Focus()
            mSenderGrid.RefreshRow(mSenderGrid.Row)
            Me.Close()

        End Sub

        ''' <summary>
        ''' False writes SelectionStart to the column, using FormatChar when mWithSlash is set and
        ''' yyyyMMdd otherwise, then refocuses the grid; True closes without touching the grid.
        ''' </summary>
        Private Sub CalenderFormClose(ByVal IsCancel As Boolean)
            If IsCancel = False Then
                If mWithSlash Then
                    mCol.DataColumn.Text = Format(MonthCal.SelectionStart, FormatChar)
                Else
                    mCol.DataColumn.Text = Format(MonthCal.SelectionStart, "yyyyMMdd")
                End If

                mSenderGrid.Focus()
                mSenderGrid.RefreshRow(mSenderGrid.Row)
            End If

            Me.Close()

        End Sub

        Private Overloads Sub SetMyStyle(ByVal DoShowCalender As Boolean)

            Dim tmpP As Integer
            Dim R As Rectangle
            Dim tmpP1 As Integer
            Dim CurrentSplit As C1.Win.C1TrueDBGrid.Split = mSenderGrid.Splits(mSenderGrid.SplitIndex)

            ' Set for the duration of the layout; the early exit below for a missing owner leaves
            ' it True.
            mSelfResizing = True
            If DoShowCalender = True Then
                evOwnFrm = Me.Owner
                If Me.Owner Is Nothing Then Exit Sub

                P.X = 0
                P.Y = 0
                ' P becomes the owner form's client origin in screen coordinates, and R becomes
                ' the working area of the screen that contains it.
                P = Me.Owner.PointToScreen(P)
                R = Screen.GetWorkingArea(P)
                MonthCal.Top = 0
                MonthCal.Left = 0
                MonthCal.Width = 164
                MonthCal.Height = 145
                Me.Width = 164
                Me.Height = 145
                ' Places the form just under the current cell as owner origin + grid top + row top
                ' + cell top + column height; with values 100, 20, 40, 0 and 18 the top is 178.
                Me.Top = P.Y + mSenderGrid.Top + mSenderGrid.RowTop(mSenderGrid.Row) + (mCol.CellTop + mCol.Height)
                ' The right edge sits at the mouse pointer's X, so the calendar opens to the left
                ' of the click.
                Me.Left = Cursor.Position.X - Me.Width


                ' If the 145-high form would pass the working area's bottom, it moves above the
                ' cell by its own height plus one cell height: with the numbers above and R.Bottom
                ' 300, 178 + 145 = 323 overflows, so the top becomes 178 - 163 = 15.
                If Me.Top + Me.Height > R.Bottom Then Me.Top = P.Y + mSenderGrid.Top + mSenderGrid.RowTop(mSenderGrid.Row) + (mCol.CellTop + mCol.Height) - (Me.Height + mCol.Height)
                ' Left is clamped before right, so the whole form stays inside the working area
                ' horizontally.
                If Me.Left < R.Left Then Me.Left = R.Left
                If Me.Left + Me.Width > R.Right Then Me.Left = R.Right - Me.Width

            End If
            mSelfResizing = False
        End Sub

        Private Sub mMonCal_DateSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles evMonCal.DateSelected

            ' A True result from DeleGateCheckLogic is passed to the Boolean overload as IsCancel,
            ' so a check returning True leaves the cell unchanged and False writes the date; with
            ' no check, the date is always written.
            mCancel = False
            mSelectedDate = Format(MonthCal.SelectionStart, FormatChar)
            If DeleGateCheckLogic Is Nothing Then
                CalenderFormClose(mCancel)
            Else
                CalenderFormClose(DeleGateCheckLogic.Invoke(mSelectedDate))
            End If
        End Sub

        Private Sub evMonCal_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles evMonCal.KeyDown
            ' Only Enter commits from the keyboard, through the same check rule as a click; other
            ' keys leave the calendar open.
            If e.KeyCode = Keys.Enter Then
                mMonCal_DateSelected(sender, Nothing)

            End If
        End Sub


        Private Sub evFrm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles evFrm.Closing

        End Sub

        ' Delegate Functionを作成
        Public Delegate Function CheckSelectedDate(ByVal SelectedDate As String) As Boolean

    End Class

End Namespace
