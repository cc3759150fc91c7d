' Lays out a label, a text box and a button in one row inside a single control, with the label on
' the left taking whatever width the text box and button leave. Each property that changes text,
' size, border or a gap stores its value and calls ResizeControls, which recomputes widths, left
' edges and the control's height. The Resize handler and the focus handlers call ResizeControls
' too. Clicks on the inner button are passed on as ButtonClick, and clicks on the label move focus
' into the text box.
Imports System.ComponentModel

Namespace Common.Controls.Util

    <DefaultEvent("ButtonClick"), _
     DefaultProperty("Text"), _
     ToolboxBitmap(GetType(ST2LabelTextBox))> _
    Partial Public Class ST2LabelTextBox

#Region "メンバー変数"
        ''' <summary>
        ''' Raised from the inner button's Click handler, with that button as Sender rather than
        ''' this control.
        ''' </summary>
        Public Event ButtonClick(ByVal Sender As Object, ByVal e As System.EventArgs)
        ''' <summary>
        ''' Gap in pixels between the label and the text box, used by ResizeControls; it defaults to
        ''' 10.
        ''' </summary>
        Private mLabelSplit As Integer
        ''' <summary>
        ''' Gap in pixels between the text box and the button, used by ResizeControls; it defaults
        ''' to 5.
        ''' </summary>
        Private mButtonSplit As Integer
        Private mLabelWidth As Integer
        ''' <summary>
        ''' When True, the label turns bold while the text box or the button has focus, and turns
        ''' back to regular when focus leaves.
        ''' </summary>
        Private mBoldFocus As Boolean
#End Region

#Region "初期化処理"

        Public Sub New()
            ' この呼び出しは、Windows フォーム デザイナで必要です。
            InitializeComponent()
            ' ResizeControls sets the text box top to 1 and the button top to 0 but never sets the
            ' label's top, so this offset stays until LabelTop changes it.
            InLabel.Top = 3

            'デフォルト値
            mLabelSplit = 10
            mButtonSplit = 5
            mLabelWidth = 50

            ' Layout runs once here so the default gaps take effect before the control is first
            ' shown.
            ResizeControls()

        End Sub

#End Region

#Region "プロパティ"

#Region "デフォルトプロパティ"
#End Region

#Region "コントロール更新処理"
#End Region

#Region "テキストボックス"

        <Browsable(True), _
         Description("ﾃｷｽﾄﾎﾞｯｸｽのﾃｷｽﾄを設定、取得します"), _
         Category("LabelTextBox")> _
        Public Overrides Property Text() As String
            Get
                ' This reads straight from the inner text box, so text the user types is returned
                ' here without any copying step.
                Return InTextBox.Text
            End Get
            Set(ByVal value As String)
                ' Both the base Text and the text box get the value, but the getter reads only the
                ' text box, so later typing is not copied back to the base.
                MyBase.Text = value
                InTextBox.Text = value
                Me.Invalidate()
            End Set
        End Property

        <Browsable(False), _
         Category("LabelTextBox"), _
         Description("ﾃｷｽﾄﾎﾞｯｸｽのﾃｷｽﾄを設定、取得します")> _
        Public Property InText() As String
            Get
                Return InTextBox.Text
            End Get
            Set(ByVal value As String)
                ' Unlike Text, this setter leaves MyBase.Text unchanged, and the property is
                ' hidden from the property grid.
                InTextBox.Text = value
                Me.Invalidate()
            End Set
        End Property

#End Region

#Region "ボタン"
        <Category("LabelTextBox"), _
         Description("ﾎﾞﾀﾝのﾃｷｽﾄを設定、取得します")> _
        Public Property ButtonText() As String
            Get
                Return InButton.Text
            End Get
            Set(ByVal value As String)
                InButton.Text = value
                ResizeControls()
                Me.Invalidate()

            End Set
        End Property

#End Region

#Region "ラベル"

        <Category("LabelTextBox"), _
         Description("ﾗﾍﾞﾙのﾃｷｽﾄを設定、取得します"), _
         RefreshProperties(RefreshProperties.Repaint)> _
        Public Property LabelText() As String
            Get
                Return InLabel.Text
            End Get
            Set(ByVal value As String)
                InLabel.Text = value
                ResizeControls()
                Me.Invalidate()

            End Set
        End Property

        <Category("LabelTextBox"), _
         Description("ﾗﾍﾞﾙの高さを設定、取得します")> _
        Public Property LabelTop() As String
            Get
                ' The label's Top is exposed as a string, and CInt in the setter throws
                ' InvalidCastException for text that is not a number.
                Return CStr(InLabel.Top)
            End Get
            Set(ByVal value As String)
                InLabel.Top = CInt(value)
                ResizeControls()
                Me.Invalidate()
            End Set
        End Property

        <Category("LabelTextBox"), _
         Description("ﾗﾍﾞﾙの高さを設定、取得します")> _
        Public Property LabelBorder() As BorderStyle
            Get
                Return InLabel.BorderStyle
            End Get
            Set(ByVal value As BorderStyle)
                InLabel.BorderStyle = value
                ResizeControls()
                Me.Invalidate()
            End Set
        End Property

        <Category("LabelTextBox"), _
         Description("ﾗﾍﾞﾙのﾌｫﾝﾄを設定します")> _
        Public Property BoldFocus() As Boolean
            Get
                Return mBoldFocus
            End Get
            Set(ByVal value As Boolean)
                ' The value is only stored here; the focus handlers read it on each focus change,
                ' so switching it while focused leaves the current font in place.
                mBoldFocus = value
            End Set
        End Property

#End Region

#Region "全コントロール"

        <Category("LabelTextBox"), _
         Description("ﾗﾍﾞﾙからﾃｷｽﾄﾎﾞｯｸｽまでの空幅を設定、取得します")> _
        Public Property LabelSplit() As Integer
            Get
                Return mLabelSplit
            End Get
            Set(ByVal value As Integer)
                mLabelSplit = value
                ResizeControls()
                Me.Invalidate()
            End Set
        End Property

        <Category("LabelTextBox"), _
         Description("ﾃｷｽﾄﾎﾞｯｸｽからﾎﾞﾀﾝまでの空幅を設定、取得します")> _
        Public Property ButtonSplit() As Integer
            Get
                Return mButtonSplit
            End Get
            Set(ByVal value As Integer)
                mButtonSplit = value
                ResizeControls()
                Me.Invalidate()
            End Set
        End Property

        <Category("LabelTextBox"), _
         Description("ﾃｷｽﾄﾎﾞｯｸｽからﾎﾞﾀﾝまでの空幅を設定、取得します")> _
        Public Property ButtonWidth() As Integer
            Get
                Return InButton.Width
            End Get
            Set(ByVal value As Integer)
                ' A wider button takes its extra pixels from the label, because ResizeControls
                ' sets the label's width to Width minus the text box and button widths.
                InButton.Width = value
                ResizeControls()
                Me.Invalidate()

            End Set
        End Property
#End Region

#End Region

#Region "コントロールイベント"
        Private Sub LabelTextBox_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
            ' This keeps the three parts spread across the new width whenever the control is
            ' resized.
            ResizeControls()
        End Sub

        Private Sub ResizeControls()
            Try
                ' SuspendLayout and ResizeRedraw = False stop the size and position changes below
                ' from each triggering layout or a full repaint. The Finally block undoes both
                ' even if a setter throws, so ResizeRedraw is True afterwards.
                SuspendLayout()
                ResizeRedraw = False

                InTextBox.Top = 1
                InButton.Top = 0

                '#無列度と幅と位置が重要冗長書式分はしょがない
                InLabel.Width = Width - (InTextBox.Width + InButton.Width)
                InTextBox.Width = Width - (InLabel.Width + InButton.Width + LabelSplit + ButtonSplit)
                InTextBox.Left = InLabel.Width + LabelSplit
                InLabel.Left = 0
                InButton.Left = InTextBox.Width + InLabel.Width + LabelSplit + ButtonSplit

                ' The control's height follows the taller of the text box and the button, so
                ' neither one is clipped.
                If InTextBox.Height > InButton.Height Then
                    Me.Height = InTextBox.Height
                Else
                    Height = InButton.Height
                End If

            Finally
                ResumeLayout()
                ResizeRedraw = True
            End Try
        End Sub


        Private Sub InButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InButton.Click
            ' Handlers of ButtonClick run first; afterwards focus goes back to the text box unless
            ' it is disabled.
            RaiseEvent ButtonClick(sender, e)
            If InTextBox.Enabled Then
                InTextBox.Focus()
            End If
        End Sub

        Private Sub InLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InLabel.Click
            If InTextBox.Enabled Then
                InTextBox.Focus()
                ' Selecting all the text lets the user type over the value after clicking the
                ' label; on empty text the length is 0 and nothing is selected.
                InTextBox.SelectionStart = 0
                InTextBox.SelectionLength = InTextBox.Text.Length
            End If
        End Sub

        ''' <summary>
        ''' This handles both the text box getting focus and the button being entered, so the label
        ''' is bold whichever of the two has focus.
        ''' </summary>
        Private Sub InTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles InTextBox.GotFocus, InButton.Enter
            If mBoldFocus Then
                ' The new font copies the label's current font with only the style changed, and
                ' then layout and repaint run again.
                Dim BoldFont As System.Drawing.Font = New System.Drawing.Font(InLabel.Font, FontStyle.Bold)
                InLabel.Font = BoldFont
                Me.ResizeControls()
                Me.Invalidate()
            End If
        End Sub

        Private Sub InTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles InTextBox.LostFocus, InButton.Leave
            If mBoldFocus Then
                ' This mirrors the got-focus handler and rebuilds the label's current font with a
                ' regular style.
                Dim RegularFont As System.Drawing.Font = New System.Drawing.Font(InLabel.Font, FontStyle.Regular)
                InLabel.Font = RegularFont
                Me.ResizeControls()
                Me.Invalidate()
            End If
        End Sub
#End Region

    End Class

End Namespace
