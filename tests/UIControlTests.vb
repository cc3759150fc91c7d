Imports UI_ControlTest

' U1: Form1 opens with its DrawControls drawn
Public Class UIControlTests

    <Fact>
    Public Sub Form1ShowsTheMultiLineButtonAndTabbedText()
        Using frm As New Form1
            frm.Show()
            Application.DoEvents()
            ' Controls is indexed by name, and the result is converted to the DrawControls type
            ' implicitly.
            Dim button As DrawControls.DrawButton = frm.Controls("DrawButton1")
            Dim text As DrawControls.DrawText = frm.Controls("DrawText1")
            Assert.Equal(3, button.MultiLineText.Length)
            ' Something other than the background is drawn inside each control.
            Assert.True(HasInk(button, 4, 2))
            Assert.True(HasInk(text, 10, 10))
            ' Painting the second group box leaves the paint event's Graphics usable.
            Using bmp As New Bitmap(20, 20), g As Graphics = Graphics.FromImage(bmp)
                Dim box As Control = frm.Controls.Find("GroupBox2", True)(0)
                ' OnPaint is protected, so it is invoked through reflection with the bitmap's
                ' Graphics. The DrawLine after it would throw if painting had disposed that
                ' Graphics.
                GetType(Control).GetMethod("OnPaint", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, New Object() {New PaintEventArgs(g, New Rectangle(0, 0, 20, 20))})
                g.DrawLine(Pens.Black, 0, 0, 10, 10)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The scan covers at most 61 by 15 pixels from (x0, y0) and stops 2 pixels short of the right
    ''' and bottom edges. For a 100-pixel-wide control from x0 = 4, x runs 4..64. Any pixel darker
    ''' than brightness 0.3 counts as drawn.
    ''' </summary>
    Private Function HasInk(ByVal ctl As Control, ByVal x0 As Integer, ByVal y0 As Integer) As Boolean
        Using bmp As New Bitmap(ctl.Width, ctl.Height)
            ctl.DrawToBitmap(bmp, New Rectangle(0, 0, ctl.Width, ctl.Height))
            For x As Integer = x0 To Math.Min(ctl.Width - 2, x0 + 60)
                For y As Integer = y0 To Math.Min(ctl.Height - 2, y0 + 14)
                    If bmp.GetPixel(x, y).GetBrightness() < 0.3 Then Return True
                Next
            Next
        End Using
        Return False
    End Function

End Class
