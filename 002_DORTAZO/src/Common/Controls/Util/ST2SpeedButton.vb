' Draws a small owner-painted push button whose 3D frame, optional image and text caption are all
' painted in OnPaint, with the caption placed at a free pixel position. The Button property sets
' both the state that is painted and a default state. MouseDown switches the painted state to
' Pushed and MouseUp puts the default back, so the frame looks pressed only while the mouse button
' is held. The setters that change the caption, state or caption position, plus the Resize and
' Move handlers, call Refresh so the new look is painted at once.
Option Strict On
Option Explicit On 
Imports DORTAZO.Common.Controls.Base
Namespace Common.Controls.Util

    <System.Drawing.ToolboxBitmap(GetType(Button))> _
   Partial Public Class ST2SpeedButton

        Public Sub New()
            MyBase.New()
            InitializeComponent()
            Me.ResizeRedraw = True
            ' Size is set before CaptionTop and CaptionLeft because those setters refuse any value
            ' larger than the current Height or Width.
            Me.Width = 21
            Me.Height = 21
            mFont = New Font("MS UI Gothic", 10.0!)
            MyBase.Font = mFont
            ' Sets both the painted state and the default state that MouseUp returns to.
            Me.Button = BtnState.Normal
            If Me.Height > 0 Then
                Me.CaptionTop = 4
            End If
            Me.CaptionLeft = 4

        End Sub

        'Windows フォーム デザイナで必要です。
        Public Sub New(ByVal Container As System.ComponentModel.IContainer)
            Me.New()
            ' Adding the button to the designer's container lets the container dispose it together
            ' with its other components.
            Container.Add(Me)
        End Sub


        Private mCaption As String
        ''' <summary>
        ''' Caption brush, black unless replaced through Brush.
        ''' </summary>
        Private mBrush As SolidBrush = New SolidBrush(Color.Black)
        ''' <summary>
        ''' Each member takes the value of the matching ButtonState, so CType converts between the
        ''' two enums without any lookup.
        ''' </summary>
        Enum BtnState
            Normal = ButtonState.Normal
            Flat = ButtonState.Flat
            Checked = ButtonState.Checked
            Pushed = ButtonState.Pushed
        End Enum
        Private mButtonState As BtnState 'TYPE ボタン状態 列挙子
        ''' <summary>
        ''' Holds the state chosen through Button; MouseUp copies it back into mButtonState after a
        ''' press.
        ''' </summary>
        Private mDefButtonState As ButtonState
        Private mPos As Point       'キャプションの位置（ポイント）
        Private mFont As Font       'キャプション用のフォント
        Private mEnabled As Boolean    'ボタンの有効・無効

        '*************************************************
        'プロパティ区
        '*************************************************
        '----------------------
        'ボタンのキャプション
        '----------------------
        Public Property Caption() As String
            Get
                Return mCaption
            End Get
            Set(ByVal Value As String)
                mCaption = Value
                Me.Refresh()
            End Set
        End Property


        '----------------------
        'キャプションのブラシ
        '----------------------
        Public Property Brush() As Brush
            Get
                Return mBrush
            End Get
            Set(ByVal Value As Brush)
                ' Only a SolidBrush is accepted, and any other Brush makes DirectCast throw
                ' InvalidCastException. No Refresh is called, so the new brush shows from the next
                ' paint.
                mBrush = DirectCast(Value, SolidBrush)
            End Set
        End Property

        '----------------------
        'ボタンの状態
        '----------------------
        Public Property Button() As BtnState
            Get
                Return mButtonState
            End Get
            Set(ByVal Value As BtnState)
                mButtonState = Value
                mDefButtonState = CType(Value, ButtonState)
                Me.Refresh()
            End Set
        End Property

        '----------------------
        'キャプションの左端の位置
        '----------------------
        Public Property CaptionLeft() As Integer
            Get
                Return mPos.X
            End Get
            Set(ByVal Value As Integer)
                ' A value above Width shows a warning and keeps the old position, while zero and
                ' negative values pass. With Width 21, 21 is accepted and 22 is refused.
                If Value > Me.Width Then
                    MsgBox("表示領域を越えています", MsgBoxStyle.Exclamation)
                Else
                    mPos.X = Value
                    Me.Refresh()
                End If
            End Set
        End Property

        '----------------------
        'キャプションの上端の位置
        '----------------------
        Public Property CaptionTop() As Integer
            Get
                Return mPos.Y
            End Get
            Set(ByVal Value As Integer)
                ' Same check against Height: with Height 21, a top of 22 is refused and the
                ' caption stays where it was.
                If Value > Me.Height Then
                    MsgBox("表示領域を越えています", MsgBoxStyle.Exclamation)
                Else
                    mPos.Y = Value
                    Me.Refresh()
                End If
            End Set
        End Property

        '----------------------
        'キャプションのフォント
        '----------------------
        Public Property ButtonFont() As Font
            Get
                ' Falls back to a regular 10 pt font when mFont has been set to Nothing.
                If mFont Is Nothing Then
                    mFont = New Font("MS UI Gothic", 10.0!)
                End If
                Return mFont
            End Get
            Set(ByVal Value As Font)
                mFont = Value
                ' Unlike the Font property below, this also updates the base control's Font.
                MyBase.Font = mFont
            End Set
        End Property


        ''' <summary>
        ''' Overloads hides the inherited Font, so setting it changes only the caption font used by
        ''' OnPaint and leaves the base Font as it was.
        ''' </summary>
        Public Overloads Property Font() As Font
            Get
                If mFont Is Nothing Then
                    mFont = New Font("MS UI Gothic", 10.0!)
                End If
                Return mFont
            End Get
            Set(ByVal Value As Font)
                mFont = Value
            End Set
        End Property


        '*************************************************
        'メソッド
        '*************************************************
        '*******************************
        '描画命令（イベントハンドラ）
        '*******************************
        Private Sub ST2SpeedButton_Resize(ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles MyBase.Resize
            Me.Refresh()
        End Sub

        Private Sub ST2SpeedButton_Move(ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles MyBase.Move
            Me.Refresh()
        End Sub

        '押されていない状態
        Private Sub ST2SpeedButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
            ' Only the painted state changes; mDefButtonState keeps the state to return to on
            ' MouseUp.
            mButtonState = BtnState.Pushed
            Me.Refresh()
        End Sub

        '押されている状態
        Private Sub ST2SpeedButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
            mButtonState = CType(mDefButtonState, BtnState)
            Me.Refresh()
        End Sub

        Private Sub ST2SpeedButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        End Sub


        '*******************************
        '描画命令（実体）
        '*******************************
        Protected Overrides Sub OnPaint(ByVal pe As PaintEventArgs)
            Dim g As Graphics = pe.Graphics
            Dim disabledBrush As SolidBrush = New SolidBrush(SystemColors.GrayText)
            Dim r As Rectangle
            ' r keeps its default location 0,0, so the frame covers the whole control.
            r.Size = Me.Size
            ControlPaint.DrawButton(g, r, CType(mButtonState, ButtonState))
            If Not IsNothing(Image) Then
                ' The image is drawn at its own size from the top-left corner, over the frame and
                ' under the caption.
                r.Size = Image.Size
                g.DrawImage(Image, r)
            End If
            ' A disabled button paints its caption in the system gray text color instead of
            ' mBrush.
            If Me.Enabled Then
                g.DrawString(mCaption, ButtonFont, mBrush, mPos.X, mPos.Y)
            Else
                g.DrawString(mCaption, ButtonFont, disabledBrush, mPos.X, mPos.Y)
            End If
            ' The gray brush is made for each paint and disposed here, while mBrush lives as long
            ' as the control.
            disabledBrush.Dispose()
            MyBase.OnPaint(pe)
        End Sub


    End Class
End Namespace
