''' <summary>
''' Form1 is a window that shows owner drawing through three Paint handlers: the form draws an
''' ellipse over its client area, GroupBox1 draws a fixed gallery of ControlPaint primitives, and
''' GroupBox2 draws six strings with different layout options. Main starts the message loop with a
''' new Form1, whose constructor runs InitializeComponent so both group boxes exist before any Paint
''' event fires. The handlers share no state, so every repaint redraws everything from fixed
''' coordinates and the current control sizes.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' Windows Forms needs the UI thread in a single-threaded apartment, so Main keeps STAThread.
    ''' </summary>
    <STAThread()> Public Shared Sub Main()
        ' Application.Run blocks until this form closes, so the program ends when the window does.
        Application.Run(New Form1())
    End Sub

    Public Sub New()
        ' In Visual Basic the base constructor call must be the constructor's first statement.
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Private Sub GroupBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles GroupBox1.Paint
        'チェックボックスの描画  
        ControlPaint.DrawCheckBox(e.Graphics, New Rectangle(20, 20, 15, 15), ButtonState.Normal)
        ' Checkbox columns sit at x=20, 50, 80 and 110, 30 px apart, so each 15 px box leaves a 15
        ' px gap.
        ControlPaint.DrawCheckBox(e.Graphics, New Rectangle(50, 20, 15, 15), ButtonState.Pushed)
        ControlPaint.DrawCheckBox(e.Graphics, New Rectangle(80, 20, 15, 15), ButtonState.Checked)
        ' ButtonState values are flags and combine with Or.
        ControlPaint.DrawCheckBox(e.Graphics, New Rectangle(110, 20, 15, 15), ButtonState.Checked Or ButtonState.Pushed)

        'ラジオボタンの描画  
        ControlPaint.DrawRadioButton(e.Graphics, New Rectangle(20, 50, 13, 13), ButtonState.Normal)
        ' Radio buttons reuse the checkbox columns one row lower at y=50, with a 13 px glyph.
        ControlPaint.DrawRadioButton(e.Graphics, New Rectangle(50, 50, 13, 13), ButtonState.Pushed)
        ControlPaint.DrawRadioButton(e.Graphics, New Rectangle(80, 50, 13, 13), ButtonState.Checked)
        ControlPaint.DrawRadioButton(e.Graphics, New Rectangle(110, 50, 13, 13), ButtonState.Checked Or ButtonState.Pushed)

        '枠およびグリッドの描画  
        ControlPaint.DrawBorder(e.Graphics, New Rectangle(20, 80, 50, 25), Color.Blue, ButtonBorderStyle.Outset)
        ControlPaint.DrawBorder3D(e.Graphics, New Rectangle(80, 80, 50, 25))
        ControlPaint.DrawBorder(e.Graphics, New Rectangle(140, 80, 50, 25), SystemColors.Control, ButtonBorderStyle.Inset)
        ' The grid sits 2 px inside the inset border at (140,80,50,25): 142=140+2, 46=50-4,
        ' 21=25-4.
        ControlPaint.DrawGrid(e.Graphics, New Rectangle(142, 82, 46, 21), New Size(4, 4), SystemColors.Control)

        'キャプションボタンの描画  
        ControlPaint.DrawCaptionButton(e.Graphics, New Rectangle(20, 110, 16, 16), CaptionButton.Minimize, ButtonState.Normal)
        ' Caption buttons are 16 px wide and 20 px apart, leaving 4 px gaps from x=20 to x=100.
        ControlPaint.DrawCaptionButton(e.Graphics, New Rectangle(40, 110, 16, 16), CaptionButton.Restore, ButtonState.Normal)
        ControlPaint.DrawCaptionButton(e.Graphics, New Rectangle(60, 110, 16, 16), CaptionButton.Maximize, ButtonState.Normal)
        ControlPaint.DrawCaptionButton(e.Graphics, New Rectangle(80, 110, 16, 16), CaptionButton.Help, ButtonState.Normal)
        ControlPaint.DrawCaptionButton(e.Graphics, New Rectangle(100, 110, 16, 16), CaptionButton.Close, ButtonState.Normal)

        'フォーカス・長方形の描画  
        ControlPaint.DrawLockedFrame(e.Graphics, New Rectangle(20, 130, 50, 21), True)
        ' This focus rectangle matches the locked frame's 50x21 size, so the two outlines can be
        ' compared side by side.
        ControlPaint.DrawFocusRectangle(e.Graphics, New Rectangle(80, 130, 50, 21))

        'ボタンの描画  
        ControlPaint.DrawButton(e.Graphics, New Rectangle(140, 130, 50, 21), ButtonState.Normal)
        ' The focus frame starts 3 px inside the button at (140,130): 143=140+3, 133=130+3.
        ControlPaint.DrawFocusRectangle(e.Graphics, New Rectangle(143, 133, 43, 14))

        'サイズ・グリップの描画  
        ControlPaint.DrawSizeGrip(e.Graphics, SystemColors.Control, New Rectangle((GroupBox1.Width() - 16), (GroupBox1.Height() - 16), 15, 15))
    End Sub

    ''' <summary>
    ''' The ellipse is inscribed in ClientRectangle, so on each paint its size follows the form's
    ''' current client area.
    ''' </summary>
    Private Sub Form1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        'フォーム上に円を描く　ペイントイベント
        e.Graphics.DrawEllipse(System.Drawing.Pens.Blue, Me.ClientRectangle)
    End Sub

    ''' <summary>
    ''' The strings are stacked one offset apart, and the Using blocks dispose the brush and the
    ''' format even if a draw throws.
    ''' </summary>
    Private Sub GroupBox2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles GroupBox2.Paint
        Dim offset As Int32 = 20
        Using myBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Red)
            Dim pointF1 As System.Drawing.PointF = New PointF(0.0F, offset)
            ' The layout rectangle starts as the whole group box, so rectangle-based strings wrap
            ' and clip within that area.
            Dim rectF1 As System.Drawing.RectangleF = New RectangleF(0.0F, 0.0F, GroupBox2.Width(), GroupBox2.Height())
            Using aStringFormat As New System.Drawing.StringFormat()
                ' Each string moves down by offset: 20, 40, 60, 80, 100, 120.
                Dim posY As Int32 = offset
                Try
                    'Stringの描画
                    e.Graphics.DrawString("Drawing DrawString！1", Me.Font, myBrush, pointF1)
                    posY += offset
                    ' Only Y moves to 40; the height stays the full group box height, so this box
                    ' extends past the bottom edge.
                    rectF1.Y = posY
                    e.Graphics.DrawString("Drawing DrawString！2", Me.Font, myBrush, rectF1)
                    posY += offset
                    pointF1.Y = posY
                    ' With a point, Far alignment makes the text end at X, so this line is
                    ' right-aligned to the group box width.
                    pointF1.X = GroupBox2.Width()
                    aStringFormat.Alignment = StringAlignment.Far
                    e.Graphics.DrawString("Drawing DrawString！3", Me.Font, myBrush, pointF1, aStringFormat)
                    posY += offset
                    rectF1.Y = posY
                    ' A 50 px wide box ending 5 px from the right edge; for width 256 it spans
                    ' 201 to 251.
                    rectF1.X = (GroupBox2.Width() - 55)
                    rectF1.Width = 50.0F
                    ' The box is taller than the 20 px line step, so at y=80 it reaches down to
                    ' y=180.
                    rectF1.Height = 100.0F
                    ' aStringFormat is reused, so LineAlignment Center set here also applies
                    ' to string 6.
                    aStringFormat.Alignment = StringAlignment.Center
                    ' LineAlignment Center centers text vertically in the 100 px box, so string 4
                    ' sits near y=130 (80+50) rather than at posY.
                    aStringFormat.LineAlignment = StringAlignment.Center
                    e.Graphics.DrawString("Drawing DrawString！4", Me.Font, myBrush, rectF1, aStringFormat)
                    ' CType rounds the float coordinates to Int32; they are whole numbers here, so
                    ' the outline matches the text box exactly.
                    e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(CType(rectF1.X, Int32), CType(rectF1.Y, Int32), CType(rectF1.Width, Int32), CType(rectF1.Height, Int32)))
                    posY += offset
                    ' This overload takes no StringFormat, so string 5 uses default alignment at
                    ' (0,100).
                    e.Graphics.DrawString("Drawing DrawString！5", Me.Font, myBrush, 0.0F, posY)
                    posY += offset
                    aStringFormat.Alignment = StringAlignment.Near
                    ' Assigning FormatFlags replaces every flag rather than adding one, and
                    ' DirectionVertical runs string 6 top to bottom from (10,120).
                    aStringFormat.FormatFlags = StringFormatFlags.DirectionVertical
                    e.Graphics.DrawString("Drawing DrawString！6", Me.Font, myBrush, 10, posY, aStringFormat)

                Finally
                    ' PointF and RectangleF are structures, so this replaces the local copies with
                    ' all-zero values.
                    pointF1 = New System.Drawing.PointF()
                    rectF1 = New System.Drawing.RectangleF()

                End Try

            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Load does nothing, so all setup happens in the constructor and all drawing in the Paint
    ''' handlers.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
