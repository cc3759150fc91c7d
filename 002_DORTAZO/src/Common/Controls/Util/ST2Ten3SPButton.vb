' Draws a small bold "..." button with owner-drawn painting: a 3D frame from ControlPaint, an
' optional image at the top-left and a caption at a pixel position. Its brush, state, caption
' position and font properties are Protected, so after construction only derived classes can
' change them. Mouse down paints the Pushed state until mouse up restores the state that was set
' through Button. Resize, Move, mouse down, mouse up and MouseMove all call Invalidate, which
' queues a repaint instead of painting at once, so a burst of events gives a single paint.
Option Strict On
Option Explicit On 
Imports DORTAZO.Common.Controls.Base
Namespace Common.Controls.Util

    <System.Drawing.ToolboxBitmap(GetType(Button))> _
   Partial Public Class ST2Ten3SPButton

        Public Sub New()
            MyBase.New()
            InitializeComponent()
            Me.ResizeRedraw = True
            ' Width and Height come first because CaptionTop and CaptionLeft refuse values larger
            ' than them.
            Me.Width = 21
            Me.Height = 21
            ' Bold is set here only; the fallback in ButtonFont and Font is a regular, non-bold 10
            ' pt font.
            mFont = New Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Bold)
            MyBase.Font = mFont
            ' Sets the default state as well as the painted one, so each MouseUp returns to
            ' Normal.
            Me.Button = BtnState.Normal
            If Me.Height > 0 Then
                Me.CaptionTop = 4
            End If
            Me.CaptionLeft = 3
            ' The caption is set last, and its setter repaints with the layout already in place.
            Me.Caption = "..."

        End Sub

        'Windows フォーム デザイナで必要です。
        Public Sub New(ByVal Container As System.ComponentModel.IContainer)
            Me.New()
            ' Adding the button to the designer's container lets the container dispose it with its
            ' other components.
            Container.Add(Me)
        End Sub


        Private mCaption As String
        ''' <summary>
        ''' Members equal the matching ButtonState values, so CType converts between the two enums
        ''' directly.
        ''' </summary>
        Enum BtnState
            Normal = ButtonState.Normal
            Flat = ButtonState.Flat
            Checked = ButtonState.Checked
            Pushed = ButtonState.Pushed
        End Enum

        ''' <summary>
        ''' Caption brush, black unless a derived class replaces it.
        ''' </summary>
        Private mBrush As SolidBrush = New SolidBrush(Color.Black)
        Private mButtonState As BtnState 'TYPE ボタン状態 列挙子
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
        Protected Property Brush() As Brush
            Get
                Return mBrush
            End Get
            Set(ByVal Value As Brush)
                ' Only a SolidBrush is accepted, and any other Brush makes DirectCast throw
                ' InvalidCastException. Nothing is repainted until the next paint.
                mBrush = DirectCast(Value, SolidBrush)
            End Set
        End Property

        '----------------------
        'ボタンの状態
        '----------------------
        Protected Property Button() As BtnState
            Get
                Return mButtonState
            End Get
            Set(ByVal Value As BtnState)
                mButtonState = Value
                ' Kept so that MouseUp can restore this state after a press has switched
                ' mButtonState to Pushed.
                mDefButtonState = CType(Value, ButtonState)
                Me.Refresh()
            End Set
        End Property

        '----------------------
        'キャプションの左端の位置
        '----------------------
        Protected Property CaptionLeft() As Integer
            Get
                Return mPos.X
            End Get
            Set(ByVal Value As Integer)
                ' Values above Width show a warning and keep the old X; zero and negatives pass.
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
        Protected Property CaptionTop() As Integer
            Get
                Return mPos.Y
            End Get
            Set(ByVal Value As Integer)
                ' Values above Height show a warning and keep the old Y. With Height 21, 4 is
                ' taken and 22 is refused.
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
        Protected Property ButtonFont() As Font
            Get
                If mFont Is Nothing Then
                    mFont = New Font("MS UI Gothic", 10.0!)
                End If
                Return mFont
            End Get
            Set(ByVal Value As Font)
                mFont = Value
                ' This also updates the base Font, which the public Font setter below leaves
                ' unchanged.
                MyBase.Font = mFont
            End Set
        End Property


        Public Overloads Property Font() As Font
            Get
                If mFont Is Nothing Then
                    mFont = New Font("MS UI Gothic", 10.0!)
                End If
                Return mFont
            End Get
            Set(ByVal Value As Font)
                ' Only the caption font used by OnPaint changes.
                mFont = Value
            End Set
        End Property


        '*************************************************
        'メソッド
        '*************************************************
        '*******************************
        '描画命令（実体）
        '*******************************
        Protected Overrides Sub OnPaint(ByVal pe As PaintEventArgs)
            Dim g As Graphics = pe.Graphics
            Dim disabledBrush As SolidBrush = New SolidBrush(SystemColors.GrayText)

            Dim r As Rectangle
            ' r starts at 0,0, so the frame fills the whole control.
            r.Size = Me.Size
            ControlPaint.DrawButton(g, r, CType(mButtonState, ButtonState))
            If Not IsNothing(Image) Then
                ' The image keeps its own size and is drawn from the top-left corner under the
                ' caption.
                r.Size = Image.Size
                g.DrawImage(Image, r)
            End If
            ' A disabled button paints the caption in the system gray text color instead of
            ' mBrush.
            If Me.Enabled Then
                g.DrawString(mCaption, ButtonFont, mBrush, mPos.X, mPos.Y)
            Else
                g.DrawString(mCaption, ButtonFont, disabledBrush, mPos.X, mPos.Y)
            End If
            ' The gray brush is made for each paint and disposed here.
            disabledBrush.Dispose()

            MyBase.OnPaint(pe)
        End Sub
        '*******************************
        '描画命令（イベントハンドラ）
        '*******************************
        Private Sub ST2SpeedButton_Resize(ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles MyBase.Resize
            ' Invalidate marks the control for repainting on the next paint message instead of
            ' drawing immediately as Refresh does.
            Me.Invalidate()
        End Sub
        Private Sub ST2SpeedButton_Move(ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles MyBase.Move
            Me.Invalidate()
        End Sub

        '押されていない状態
        Private Sub ST2SpeedButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
            ' Only the painted state changes, so the saved default survives the press.
            mButtonState = BtnState.Pushed
            Me.Invalidate()
        End Sub

        '押されている状態
        Private Sub ST2SpeedButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
            ' Restores the state last set through Button.
            mButtonState = CType(mDefButtonState, BtnState)
            Me.Invalidate()
        End Sub

        Private Sub ST2Ten3SPButton_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
            ' Asks for a repaint on every mouse movement over the button.
            Me.Invalidate()
        End Sub
    End Class
End Namespace
