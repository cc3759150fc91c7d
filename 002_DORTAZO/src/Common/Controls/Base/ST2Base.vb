' Declares a set of ST2 controls, and every class here except ST2TrueDBGrid implements
' IF_ST2CONTROL_SQLCODE. Setting their SQLCode stores the string and then announces it through the
' ChangeSQLCode event, with the control as sender. ST2TextBox also tracks edits. It captures the
' text as OldValue when focus enters. On Leave it runs an overridable formatting hook and captures
' NewValue. During Validating it offers both values to BeforeLostFocus handlers, and any of them
' can block the focus change. ST2RadioButton routes SQLCode through overridable get and set hooks.
' It and ST2TextBox each create a ToolTip in their constructor and expose its text through
' ToolTipMessage.
Imports System.ComponentModel.Design
Imports System.ComponentModel

Namespace Common.Controls.Base

#Region "TrueDBGrid"
    ''' <summary>
    ''' Unlike the other controls in this file, this one does not implement IF_ST2CONTROL_SQLCODE
    ''' and has no SQLCode or ChangeSQLCode members.
    ''' </summary>
    <System.ComponentModel.LicenseProvider(GetType(System.ComponentModel.LicenseProvider))> _
    Public Class ST2TrueDBGrid

#Region "コンポーネント デザイナで生成されたコード "

        Public Sub New()
            MyBase.New()

            'この呼び出しは、コンポーネント デザイナで必要です。
            InitializeComponent()

            '初期化を InitializeComponent() 呼び出しの後で追加します。

        End Sub

#End Region

    End Class
#End Region

#Region "TreeView"
    ''' <summary>
    ''' The SQLCode block below is repeated unchanged in ST2ToolBar, ST2TextBox, ST2StatusBar and
    ''' ST2RichTextBox, so a change to how SQLCode behaves has to be made in each copy.
    ''' </summary>
    <System.Drawing.ToolboxBitmapAttribute(GetType(System.Windows.Forms.TreeView))> _
    Public Class ST2TreeView
        Implements IF_ST2CONTROL_SQLCODE

#Region "コンポーネント デザイナで生成されたコード "

        Public Sub New()
            MyBase.New()

            'この呼び出しは、コンポーネント デザイナで必要です。
            InitializeComponent()

            '初期化を InitializeComponent() 呼び出しの後で追加します。

        End Sub

#End Region

#Region "ChangeSQLCode"
        ''' <summary>
        ''' コントロールのプロパティとSQL化する場合にデリゲートをインスタンス化
        ''' </summary>
        ''' <remarks></remarks>
        Public Event ChangeSQLCode As IF_ST2CONTROL_SQLCODE.ChangeSQLCodeEventHandler _
                                               Implements IF_ST2CONTROL_SQLCODE.ChangeSQLCode
        ''' <summary>
        ''' Backing store for SQLCode. It stays Nothing until the property is first set, and the
        ''' getter returns it without any conversion.
        ''' </summary>
        Private SQLCodeValue As String
        ''' <summary>
        ''' Raises ChangeSQLCode with this control and the stored code. It can be called directly to
        ''' re-announce the current value without changing it. With no handlers attached, RaiseEvent
        ''' does nothing.
        ''' </summary>
        Public Sub EditSQLCode() Implements IF_ST2CONTROL_SQLCODE.EditSQLCode
            RaiseEvent ChangeSQLCode(Me, SQLCodeValue)
        End Sub
        Public Property SQLCode() As String Implements IF_ST2CONTROL_SQLCODE.SQLCode
            Get
                Return SQLCodeValue
            End Get
            Set(ByVal Value As String)
                ' The value is stored before the event fires, so a handler that reads SQLCode sees
                ' the new code. Setting the same value twice still raises the event both times.
                SQLCodeValue = Value
                EditSQLCode()
            End Set
        End Property
#End Region

    End Class
#End Region

#Region "ToolBar"
    <System.Drawing.ToolboxBitmapAttribute(GetType(System.Windows.Forms.ToolBar))> _
    Public Class ST2ToolBar
        Implements IF_ST2CONTROL_SQLCODE

#Region "コンポーネント デザイナで生成されたコード "

        Public Sub New()
            MyBase.New()

            'この呼び出しは、コンポーネント デザイナで必要です。
            InitializeComponent()

            '初期化を InitializeComponent() 呼び出しの後で追加します。

        End Sub

#End Region

#Region "ChangeSQLCode"
        ''' <summary>
        ''' コントロールのプロパティとSQL化する場合にデリゲートをインスタンス化
        ''' </summary>
        ''' <remarks></remarks>
        Public Event ChangeSQLCode As IF_ST2CONTROL_SQLCODE.ChangeSQLCodeEventHandler _
                                               Implements IF_ST2CONTROL_SQLCODE.ChangeSQLCode
        Private SQLCodeValue As String
        ''' <summary>
        ''' Same behaviour as in ST2TreeView: it re-raises ChangeSQLCode with whatever value is
        ''' currently stored.
        ''' </summary>
        Public Sub EditSQLCode() Implements IF_ST2CONTROL_SQLCODE.EditSQLCode
            RaiseEvent ChangeSQLCode(Me, SQLCodeValue)
        End Sub
        Public Property SQLCode() As String Implements IF_ST2CONTROL_SQLCODE.SQLCode
            Get
                Return SQLCodeValue
            End Get
            Set(ByVal Value As String)
                ' Stored first, then announced, so listeners read the updated value.
                SQLCodeValue = Value
                EditSQLCode()
            End Set
        End Property
#End Region

    End Class
#End Region

#Region "TextBox"
    ''' <summary>
    ''' The focus-change order in WinForms is Enter, Leave, Validating, Validated. This class hooks
    ''' the first three in that order, so BeforeLostFocus handlers always receive an OldValue and a
    ''' NewValue from the same edit.
    ''' </summary>
    <System.Drawing.ToolboxBitmapAttribute(GetType(System.Windows.Forms.TextBox))> _
    Public Class ST2TextBox
        Implements IF_ST2CONTROL_SQLCODE

#Region "変数宣言"

        ''' <summary><c>evTextBox_BeforeLostFocus</c>のイベントを捕捉するWithEvents宣言用変数</summary>
        ''' <remarks></remarks>
        Private WithEvents evTextBox As ST2TextBox
#End Region

#Region "Event宣言"

        ''' <summary>
        ''' フォーカスを失う直前に発行するイベント
        ''' </summary>
        ''' <param name="sender">ST2Textboxを宣言しているフォーム</param>
        ''' <param name="OldVal">編集前の値</param>
        ''' <param name="NewVal">編集後の値</param>
        ''' <param name="HasError">Trueが設定された場合は、フォーカスを移動させない</param>
        ''' <remarks>このイベントを処理することで、Control.LostFocusとほぼ同様の動きをするが
        ''' Trueを設定された場合のフォーカスの移動が止められる点で異なる。</remarks>
        Public Event BeforeLostFocus(ByVal sender As Object, _
                                     ByVal OldVal As String, _
                                     ByVal NewVal As String, _
                                     ByRef HasError As Boolean)

        ''' <summary>ChangeSQLCodeイベントで使用するString</summary>
        Private SQLCodeValue As String

#End Region

#Region "Property"
        ''' <summary>
        ''' 編集前の値を返す
        ''' </summary>
        ''' <value></value>
        ''' <remarks>Enter（フォーカスが入ったとき）でセットされる</remarks>
        Public Overridable ReadOnly Property OldValue() As String
            Get
                ' An empty string until focus first enters the box. After that it holds the text
                ' as of the most recent Enter.
                Return mOldValue
            End Get
        End Property

        ''' <summary>
        ''' 編集後の値を返す
        ''' </summary>
        ''' <value></value>
        ''' <remarks>フォーマット後にセットされる</remarks>
        Public Overridable ReadOnly Property NewValue() As String
            Get
                ' Empty until the first Leave. It holds the text after SetFormatText has run, so
                ' it includes any formatting that an override applied.
                Return mNewValue
            End Get
        End Property

        ''' <summary>コントロールのToolTipプロパティを返す</summary>
        Public Overridable ReadOnly Property ToolTipProperty() As System.Windows.Forms.ToolTip
            Get
                Return mToolTip
            End Get
        End Property

        ''' <summary>コントロールのツールチップメッセージを取得または設定する</summary>
        ''' <remarks></remarks>
        Public Overridable Property ToolTipMessage() As String
            Get
                ' Reads back from the ToolTip component instead of returning the field. A message
                ' set directly through ToolTipProperty is therefore returned too, and the field is
                ' refreshed to match.
                mToolTipMsg = mToolTip.GetToolTip(Me)
                Return mToolTipMsg
            End Get
            Set(ByVal Value As String)
                mToolTipMsg = Value
                mToolTip.SetToolTip(Me, mToolTipMsg)
            End Set
        End Property

        ''' <summary>
        ''' 作成時の背景色を設定する
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property DefBackColor() As System.Drawing.Color
            Get
                ' Defaults to Color.White, set in the constructor. ErrorBackColor defaults to
                ' Color.Red in the same place.
                Return mDefBackColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                mDefBackColor = Value
            End Set
        End Property

        ''' <summary>
        ''' 異常時の背景色を設定する
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property ErrorBackColor() As System.Drawing.Color
            Get
                Return mErrorBackColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                mErrorBackColor = Value
            End Set
        End Property

#End Region

#Region "Method"
        Protected mToolTip As System.Windows.Forms.ToolTip
        Protected mToolTipMsg As String
        Private mOldValue As String
        Private mNewValue As String

        ''' <summary>
        ''' Called on Leave just before NewValue is captured. An override should rewrite Me.Text so
        ''' that NewValue and BeforeLostFocus handlers receive the formatted text. This version does
        ''' nothing, so the base control keeps the text as typed.
        ''' </summary>
        Protected Overridable Sub SetFormatText()
            'このプロシージャは継承先でオーバーライドされコントロールにフォーマットされた
            'テキストをセットします。
        End Sub

        Public Sub New()
            MyBase.New()

            'この呼び出しは、コンポーネント デザイナで必要です。
            InitializeComponent()

            '初期化を InitializeComponent() 呼び出しの後で追加します。
            mDefBackColor = System.Drawing.Color.White
            mErrorBackColor = System.Drawing.Color.Red

            ' Pointing the WithEvents field at itself attaches evTextBox_BeforeLostFocus to this
            ' instance's own event. Because this happens in the constructor, that handler is
            ' registered before any outside handler and runs first on every raise.
            evTextBox = Me

            '常にtoolTipオブジェクトをインスタンス化しておく
            mToolTip = New System.Windows.Forms.ToolTip(components)
            mToolTipMsg = ""

            ' Both values start as empty strings, so OldValue and NewValue never return Nothing
            ' before the first focus change.
            mOldValue = ""
            mNewValue = ""
        End Sub

        ''' <summary>強制的に数値として解釈した値をを返す</summary>
        ''' <remarks>例外が発生する環境では非常に遅い</remarks>
        Public Overridable ReadOnly Property ToDec() As Decimal
            Get
                'デザインモードの処理
                If Me.DesignMode Then
                    ' Exit Property in a getter returns the type's default value. Design mode,
                    ' non-numeric text and empty text therefore all yield 0.
                    Exit Property
                End If

                Dim ret As Decimal = Decimal.Zero
                '数値以外が入力されていた場合は処理をスキップ
                If Not IsNumeric(Me.Text) Then Exit Property

                Try
                    '正常時の処理
                    If "".Equals(Me.Text) Then Exit Property
                    ' For example, "1,234" passes IsNumeric, loses its comma in the Replace, and
                    ' converts to 1234.
                    ret = CType(Me.Text.Replace(",", ""), Decimal)
                Catch ex As System.Exception
                    '例外を握りつぶす
                    MsgBox(ex.Message)
                    ' A failed conversion shows the exception message and then returns zero, so
                    ' callers cannot tell a failure from a real 0.
                    ret = Decimal.Zero
                End Try
                Return ret
            End Get
        End Property

        ''' <summary>強制的に数値として解釈した値をを返す</summary>
        ''' <remarks>例外が発生する環境では非常に遅い</remarks>
        Public Overridable ReadOnly Property ToInteger() As Integer
            Get
                'デザインモードの処理
                If Me.DesignMode Then
                    Exit Property
                End If

                Dim ret As Integer = 0
                '数値以外が入力されていた場合は処理をスキップ
                If Not IsNumeric(Me.Text) Then Exit Property

                Try
                    '正常時の処理
                    If "".Equals(Me.Text) Then Exit Property
                    ' Text such as "3000000000" passes IsNumeric but is outside Integer's range.
                    ' The conversion throws, the message is shown, and 0 is returned.
                    ret = CType(Me.Text.Replace(",", ""), Integer)
                Catch ex As System.Exception
                    '例外を握りつぶす
                    MsgBox(ex.Message)
                    ret = 0
                End Try
                Return ret
            End Get
        End Property

        ''' <summary>強制的に数値として解釈した値をを返す</summary>
        ''' <remarks>例外が発生する環境では非常に遅い</remarks>
        Public Overridable ReadOnly Property ToLong() As Long
            Get
                'デザインモードの処理
                If Me.DesignMode Then
                    Exit Property
                End If

                Dim ret As Long = 0L
                '数値以外が入力されていた場合は処理をスキップ
                If Not IsNumeric(Me.Text) Then Exit Property

                Try
                    '正常時の処理
                    If "".Equals(Me.Text) Then Exit Property
                    ' Same steps as ToInteger but with Long's wider range, so "3000000000"
                    ' converts here while ToInteger falls back to 0.
                    ret = CType(Me.Text.Replace(",", ""), Long)
                Catch ex As System.Exception
                    '例外を握りつぶす
                    MsgBox(ex.Message)
                    ret = 0L
                End Try
                Return ret
            End Get
        End Property

        ''' <summary>ReadOnlyとTabStopを同じ値にする</summary>
        Public Sub SetReadOnlyAndTabStop(ByVal Value As Boolean)
            ' One call sets both at once: passing True gives ReadOnly=True and TabStop=False, so
            ' read-only boxes are skipped by Tab and editable ones can be reached.
            Me.ReadOnly = Value
            Me.TabStop = Not Value
        End Sub

        ''' <summary>編集後の値をセットする</summary>
        Private Sub SetNewValue(ByVal Value As String)
            mNewValue = Value
        End Sub

        ''' <summary>編集前の値をセットする</summary>
        Private Sub SetOldValue(ByVal Value As String)
            mOldValue = Value
        End Sub

        Private Sub ST2TextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
            ' OldValue is captured when focus enters the box, not again when its window is
            ' reactivated, so it holds the text as it was when editing began.
            Call SetOldValue(Me.Text)
        End Sub

        Private Sub ST2TextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
            ' Formatting runs before NewValue is captured; swapping these two steps would record
            ' the unformatted text. Leave fires before Validating, so NewValue is already current
            ' when BeforeLostFocus is raised.
            SetFormatText()
            SetNewValue(Me.Text)
        End Sub

        ''' <summary>
        ''' Shared with handlers through the ByRef HasError argument. It is False at the start of
        ''' each Validating because it is reset after use.
        ''' </summary>
        Private mHasError As Boolean = False
        ''' <summary>
        ''' Handlers run in subscription order. This control's own handler clears HasError first,
        ''' and any outside handler that runs later decides the final value. A True result sets
        ''' e.Cancel and keeps focus in the box.
        ''' </summary>
        Private Sub ST2TextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Validating
            '委譲時に評価を行わせるためBeforeLostForcusイベントを発行
            RaiseEvent BeforeLostFocus(sender, OldValue, NewValue, mHasError)

            'mHasError=trueの場合は、移動を許可しない。
            e.Cancel = mHasError

            ' The reset means a blocked move does not carry over: the next Validating starts from
            ' False, and a handler must set True again to block once more.
            If mHasError = True Then
                '一応DEFAULTに戻しておく。
                mHasError = False
            End If
        End Sub


        Private Sub ST2TextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Validated
        End Sub

        Private Sub ST2TextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        End Sub

        Private ErrorCounter As Integer = 0

        ''' <summary>
        ''' フォーカスを失う直前に発生するイベント(ST2Textbox内部処理)
        ''' </summary>
        ''' <param name="sender">ST2Textboxを宣言しているフォーム</param>
        ''' <param name="OldVal">編集前の値</param>
        ''' <param name="NewVal">編集後の値</param>
        ''' <param name="HasError">Trueが設定された場合は、フォーカスを移動させない</param>
        ''' <remarks>デフォルトの動作を上書きする場合は、このイベントを処理すること。</remarks>
        Private Sub evTextBox_BeforeLostFocus(ByVal sender As Object, _
                                              ByVal OldVal As String, _
                                              ByVal NewVal As String, _
                                              ByRef HasError As Boolean) Handles evTextBox.BeforeLostFocus
            ' Because this handler runs first, it only sets False as the default. It cannot
            ' override outside handlers that run after it.
            HasError = False  'デフォルトの動作を上書きしない場合は、HasErrorは初期化しておくこと。
        End Sub


        ''' <summary>エラーの場合の背景色プロパティ</summary>
        Private mErrorBackColor As System.Drawing.Color
        ''' <summary>通常の背景色プロパティ</summary>
        Private mDefBackColor As System.Drawing.Color

#End Region

#Region "ChangeSQLCode"

        ''' <summary>コントロールのプロパティとSQL化する場合にデリゲートをインスタンス化</summary>
        Public Event ChangeSQLCode As IF_ST2CONTROL_SQLCODE.ChangeSQLCodeEventHandler _
                                               Implements IF_ST2CONTROL_SQLCODE.ChangeSQLCode
        Public Sub EditSQLCode() Implements IF_ST2CONTROL_SQLCODE.EditSQLCode
            ' Identical to the other controls: ChangeSQLCode carries this control and the stored
            ' code.
            RaiseEvent ChangeSQLCode(Me, SQLCodeValue)
        End Sub
        Public Property SQLCode() As String Implements IF_ST2CONTROL_SQLCODE.SQLCode
            Get
                Return SQLCodeValue
            End Get
            Set(ByVal Value As String)
                SQLCodeValue = Value
                ' The value is stored before the event fires, so handlers see the new code even
                ' when it equals the old one.
                EditSQLCode()
            End Set
        End Property
#End Region

    End Class
#End Region

#Region "StatusBar"
    <System.Drawing.ToolboxBitmapAttribute(GetType(System.Windows.Forms.StatusBar))> _
    Public Class ST2StatusBar
        Implements IF_ST2CONTROL_SQLCODE

#Region "コンポーネント デザイナで生成されたコード "

        Public Sub New()
            MyBase.New()

            'この呼び出しは、コンポーネント デザイナで必要です。
            InitializeComponent()

            '初期化を InitializeComponent() 呼び出しの後で追加します。

        End Sub

#End Region

#Region "ChangeSQLCode"
        ''' <summary>
        ''' コントロールのプロパティとSQL化する場合にデリゲートをインスタンス化
        ''' </summary>
        ''' <remarks></remarks>
        Public Event ChangeSQLCode As IF_ST2CONTROL_SQLCODE.ChangeSQLCodeEventHandler _
                                               Implements IF_ST2CONTROL_SQLCODE.ChangeSQLCode
        Private SQLCodeValue As String
        Public Sub EditSQLCode() Implements IF_ST2CONTROL_SQLCODE.EditSQLCode
            ' Same as in ST2TreeView: the stored value is announced with this control as sender.
            RaiseEvent ChangeSQLCode(Me, SQLCodeValue)
        End Sub
        Public Property SQLCode() As String Implements IF_ST2CONTROL_SQLCODE.SQLCode
            Get
                Return SQLCodeValue
            End Get
            Set(ByVal Value As String)
                SQLCodeValue = Value
                EditSQLCode()
            End Set
        End Property
#End Region

    End Class
#End Region

#Region "RichTextBox"
    <System.Drawing.ToolboxBitmapAttribute(GetType(System.Windows.Forms.RichTextBox))> _
    Public Class ST2RichTextBox
        Implements IF_ST2CONTROL_SQLCODE

#Region "コンポーネント デザイナで生成されたコード "

        Public Sub New()
            MyBase.New()

            'この呼び出しは、コンポーネント デザイナで必要です。
            InitializeComponent()

            '初期化を InitializeComponent() 呼び出しの後で追加します。

        End Sub

#End Region

#Region "ChangeSQLCode"
        ''' <summary>
        ''' コントロールのプロパティとSQL化する場合にデリゲートをインスタンス化
        ''' </summary>
        ''' <remarks></remarks>
        Public Event ChangeSQLCode As IF_ST2CONTROL_SQLCODE.ChangeSQLCodeEventHandler _
                                               Implements IF_ST2CONTROL_SQLCODE.ChangeSQLCode
        Private SQLCodeValue As String
        Public Sub EditSQLCode() Implements IF_ST2CONTROL_SQLCODE.EditSQLCode
            ' Same pattern again: the current stored code is raised without being modified.
            RaiseEvent ChangeSQLCode(Me, SQLCodeValue)
        End Sub
        Public Property SQLCode() As String Implements IF_ST2CONTROL_SQLCODE.SQLCode
            Get
                Return SQLCodeValue
            End Get
            Set(ByVal Value As String)
                SQLCodeValue = Value
                EditSQLCode()
            End Set
        End Property
#End Region

    End Class
#End Region

#Region "RadioButton"
    <System.Drawing.ToolboxBitmapAttribute(GetType(System.Windows.Forms.RadioButton))> _
    Public Class ST2RadioButton
        Implements IF_ST2CONTROL_SQLCODE

#Region "コンポーネント デザイナで生成されたコード "

        Public Sub New()
            MyBase.New()

            'この呼び出しは、コンポーネント デザイナで必要です。
            InitializeComponent()

            '初期化を InitializeComponent() 呼び出しの後で追加します。
            '常にtoolTipオブジェクトをインスタンス化しておく
            mToolTip = New System.Windows.Forms.ToolTip(components)
        End Sub

#End Region

#Region "ChangeSQLCode"
        ''' <summary>
        ''' コントロールのプロパティとSQL化する場合にデリゲートをインスタンス化
        ''' </summary>
        ''' <remarks></remarks>
        Public Event ChangeSQLCode As IF_ST2CONTROL_SQLCODE.ChangeSQLCodeEventHandler _
                                               Implements IF_ST2CONTROL_SQLCODE.ChangeSQLCode
        Private SQLCodeValue As String
        Public Sub EditSQLCode() Implements IF_ST2CONTROL_SQLCODE.EditSQLCode
            RaiseEvent ChangeSQLCode(Me, SQLCodeValue)
        End Sub
        Public Property SQLCode() As String Implements IF_ST2CONTROL_SQLCODE.SQLCode
            Get
                ' The getter asks GetSQLCode each time and overwrites the cached field with the
                ' result. In this class that function has no body and returns Nothing, so SQLCode
                ' reads Nothing unless a subclass overrides it.
                SQLCodeValue = GetSQLCode()
                Return SQLCodeValue
            End Get
            Set(ByVal Value As String)
                SQLCodeValue = Value
                ' The subclass hook applies the value before ChangeSQLCode fires, so listeners see
                ' the control already updated.
                SetSQLCode(SQLCodeValue)
                EditSQLCode()
            End Set
        End Property
#End Region

#Region "変数"
        Protected mToolTip As System.Windows.Forms.ToolTip
        Protected mToolTipMsg As String
#End Region

#Region "メソッド："
        ''' <summary>SQL代入処理を行う場合、オーバーライドする</summary>
        Protected Overridable Function GetSQLCode() As String
        End Function
        ''' <summary>SQL代入処理を行う場合、オーバーライドする</summary>
        Protected Overridable Sub SetSQLCode(ByVal Value As String)
        End Sub

        ''' <summary>コントロールのToolTipプロパティを返す</summary>
        Public Overridable ReadOnly Property ToolTipProperty() As System.Windows.Forms.ToolTip
            Get
                Return mToolTip
            End Get
        End Property

        ''' <summary>コントロールのToolTip文字列を取得または設定する</summary>
        ''' <remarks></remarks>
        Public Overridable Property ToolTipMessage() As String
            Get
                ' As in ST2TextBox, the text is read back from the ToolTip component, and the
                ' field is refreshed from it.
                mToolTipMsg = mToolTip.GetToolTip(Me)
                Return mToolTipMsg
            End Get
            Set(ByVal Value As String)
                mToolTipMsg = Value
                mToolTip.SetToolTip(Me, mToolTipMsg)
            End Set
        End Property

#End Region

    End Class
#End Region

End Namespace
