Namespace DrawControls

    ''' <summary>
    ''' ControlPaint でボタンの外観を描き、テキスト（複数行はタブ区切りの列）を描画するコントロール
    ''' </summary>
    Public Class DrawButton
        Inherits Control

        Private mMultiLine As Boolean
        ''' <summary>
        ''' When MultiLine is True, OnPaint ignores Text and draws these strings as rows, each tab
        ''' starting a new column. The array starts empty, so multiline mode with nothing set draws
        ''' only the button face.
        ''' </summary>
        Private mMultiLineText As String() = New String() {}
        ''' <summary>
        ''' Passed straight to ControlPaint.DrawButton to pick the face that is drawn. Nothing in
        ''' this class changes it on mouse input.
        ''' </summary>
        Private mMyButtonState As ButtonState = ButtonState.Normal
        Private mTextAlign As ContentAlignment = ContentAlignment.MiddleCenter

        Public Property MultiLine() As Boolean
            Get
                Return mMultiLine
            End Get
            Set(ByVal Value As Boolean)
                mMultiLine = Value
                ' Each setter in these two controls calls Invalidate, so a change is repainted
                ' without the caller asking.
                Invalidate()
            End Set
        End Property

        Public Property MultiLineText() As String()
            Get
                Return mMultiLineText
            End Get
            Set(ByVal Value As String())
                mMultiLineText = Value
                Invalidate()
            End Set
        End Property

        Public Property MyButtonState() As ButtonState
            Get
                Return mMyButtonState
            End Get
            Set(ByVal Value As ButtonState)
                mMyButtonState = Value
                Invalidate()
            End Set
        End Property

        Public Property TextAlign() As ContentAlignment
            Get
                Return mTextAlign
            End Get
            Set(ByVal Value As ContentAlignment)
                mTextAlign = Value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            ControlPaint.DrawButton(e.Graphics, ClientRectangle, mMyButtonState)
            Using brText As New SolidBrush(ForeColor)
                If Not mMultiLine Then
                    Using sf As StringFormat = DrawText.CreateFormat(mTextAlign)
                        ' The layout rectangle is inset 2 pixels on every side, so a 100 by 30
                        ' control aligns its text within (2, 2, 96, 26).
                        e.Graphics.DrawString(Text, Font, brText, New RectangleF(2, 2, Width - 4, Height - 4), sf)
                    End Using
                    ' Exit Sub still passes through both Using blocks, so the StringFormat and the
                    ' brush are disposed.
                    Exit Sub
                End If
                ' 列幅はタブ区切りの各項目のうち最も広い幅
                Dim colWidth As Single = 0
                ' All columns share one width: the widest item in any row plus 4 pixels. Items
                ' measuring 30 and 50 give colWidth 54, so column 1 starts at x = 56.
                For Each strLine As String In mMultiLineText
                    For Each strPart As String In strLine.Split(ControlChars.Tab)
                        colWidth = Math.Max(colWidth, e.Graphics.MeasureString(strPart, Font).Width + 4)
                    Next
                Next
                For nLine As Integer = 0 To mMultiLineText.Length - 1
                    Dim strParts() As String = mMultiLineText(nLine).Split(ControlChars.Tab)
                    For nCol As Integer = 0 To strParts.Length - 1
                        ' The point overload takes no StringFormat, so TextAlign has no effect in
                        ' multiline mode. Row n sits at y = 2 + n * Font.Height, with no check
                        ' against the control's size.
                        e.Graphics.DrawString(strParts(nCol), Font, brText, 2 + nCol * colWidth, 2 + nLine * Font.Height)
                    Next
                Next
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' タブ位置と角度を指定してテキストを描画するコントロール
    ''' </summary>
    Public Class DrawText
        Inherits Control

        Private mAngle As Single
        Private mDrawPoint As Point
        ''' <summary>
        ''' Given in the translated and rotated coordinates. While it is all zeros (IsEmpty), each
        ''' line is drawn at a point instead of in a rectangle.
        ''' </summary>
        Private mMyRect As Rectangle
        Private mTabStopValue As Single = 40
        ''' <summary>
        ''' With no MyRect, the alignment is taken relative to the drawing point, so TopRight ends
        ''' each line at the origin.
        ''' </summary>
        Private mTextAlign As ContentAlignment = ContentAlignment.TopLeft

        Public Property Angle() As Single
            Get
                Return mAngle
            End Get
            Set(ByVal Value As Single)
                mAngle = Value
                Invalidate()
            End Set
        End Property

        Public Property DrawPoint() As Point
            Get
                Return mDrawPoint
            End Get
            Set(ByVal Value As Point)
                mDrawPoint = Value
                Invalidate()
            End Set
        End Property

        Public Property MyRect() As Rectangle
            Get
                Return mMyRect
            End Get
            Set(ByVal Value As Rectangle)
                mMyRect = Value
                Invalidate()
            End Set
        End Property

        Public Property TabStopValue() As Single
            Get
                Return mTabStopValue
            End Get
            Set(ByVal Value As Single)
                mTabStopValue = Value
                Invalidate()
            End Set
        End Property

        Public Property TextAlign() As ContentAlignment
            Get
                Return mTextAlign
            End Get
            Set(ByVal Value As ContentAlignment)
                mTextAlign = Value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Using brText As New SolidBrush(ForeColor), sf As StringFormat = CreateFormat(mTextAlign)
                sf.SetTabStops(0, New Single() {mTabStopValue})
                ' 描画位置を原点にして、指定角度だけ回転させる
                e.Graphics.TranslateTransform(mDrawPoint.X, mDrawPoint.Y)
                ' The translation comes first and the rotation second, so the text turns about
                ' DrawPoint rather than about the client origin.
                e.Graphics.RotateTransform(mAngle)
                ' Only CrLf splits lines, and a lone Lf stays inside its line. Empty Text gives
                ' one empty line.
                Dim strLines() As String = Text.Split(New String() {ControlChars.CrLf}, StringSplitOptions.None)
                For nLine As Integer = 0 To strLines.Length - 1
                    If mMyRect.IsEmpty Then
                        e.Graphics.DrawString(strLines(nLine), Font, brText, 0, nLine * Font.Height, sf)
                    Else
                        e.Graphics.DrawString(strLines(nLine), Font, brText, New RectangleF(mMyRect.X, mMyRect.Y + nLine * Font.Height, mMyRect.Width, mMyRect.Height - nLine * Font.Height), sf)
                    End If
                Next
                e.Graphics.ResetTransform()
            End Using
        End Sub

        ' ContentAlignment から StringFormat の横と縦の配置を作る
        Friend Shared Function CreateFormat(ByVal align As ContentAlignment) As StringFormat
            Dim sf As New StringFormat
            Dim nAlign As Integer = CInt(align)
            ' ContentAlignment sets one bit per cell: 1, 2, 4 in the top row, &H10, &H20, &H40 in
            ' the middle row, and &H100, &H200, &H400 in the bottom row. &H444 masks the right
            ' column and &H222 the centre column, so MiddleRight (&H40) gives Far.
            sf.Alignment = If((nAlign And &H444) <> 0, StringAlignment.Far, If((nAlign And &H222) <> 0, StringAlignment.Center, StringAlignment.Near))
            ' Only one bit is set, so its size gives the row. &H40 is at least &H10 but below
            ' &H100, so LineAlignment is Center.
            sf.LineAlignment = If(nAlign >= &H100, StringAlignment.Far, If(nAlign >= &H10, StringAlignment.Center, StringAlignment.Near))
            Return sf
        End Function
    End Class

End Namespace
