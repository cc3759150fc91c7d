' Windows Forms controls that each carry a SQL code string and announce it through the
' ChangeSQLCode event of IF_ST2CONTROL_SQLCODE. The picture box, panel, list view, label and
' button simply store the string given to SQLCode and return it. The list box, combo box, check
' box and ST2ControlBase work differently: they compute the value on each read from an overridable
' GetSQLCode and pass each write to SetSQLCode, so subclasses can fill these in. In every class,
' EditSQLCode raises ChangeSQLCode with the cached field, so the value sent is whatever SQLCode
' last stored or computed. Five of the classes also own a ToolTip created inside their components
' container.
Option Strict On

Imports DORTAZO.Common.Controls.Additional

Namespace Common.Controls.Base
    ''' <summary>
    ''' A picture box whose SQL code is a plain stored string. It also repaints itself whenever it
    ''' is resized or moved.
    ''' </summary>
    <ToolboxBitmap(GetType(PictureBox))> Public Class ST2PictureBox
        Inherits PictureBox
        Implements IF_ST2CONTROL_SQLCODE

        Public Event ChangeSQLCode(ByVal Sender As System.Object, ByVal SQLCode As String) Implements IF_ST2CONTROL_SQLCODE.ChangeSQLCode

        ''' <summary>
        ''' The last value given to SQLCode; EditSQLCode sends it unchanged.
        ''' </summary>
        Private SQLCodeValue As String
        'プロパティ設定用ツールチップとメッセージ
        Protected mToolTip As System.Windows.Forms.ToolTip
        Protected mToolTipMsg As String

        ''' <summary>
        ''' Disposing the container also disposes the ToolTip created with it in the constructor, so
        ''' Dispose(True) releases both before the base control.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            components = New System.ComponentModel.Container
        End Sub

        Public Sub New()
            MyBase.New()

            InitializeComponent()

            ' Passing components registers the ToolTip with the container, which ties its lifetime
            ' to this control's Dispose.
            mToolTip = New System.Windows.Forms.ToolTip(Me.components)
        End Sub

        Private Sub ST2PictureBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
            ' Invalidate marks the whole control for redraw, so the image is painted again at its
            ' new size.
            Invalidate()
        End Sub

        Private Sub ST2PictureBox_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
            Invalidate()
        End Sub
        Public Overridable ReadOnly Property ToolTipProperty() As System.Windows.Forms.ToolTip
            Get
                Return Me.mToolTip
            End Get
        End Property
        Public Overridable Property ToolTipMessage() As String
            Get
                ' The text is read back from the ToolTip rather than taken from mToolTipMsg. A
                ' message set directly through ToolTipProperty is therefore also returned, and the
                ' field is refreshed to match.
                Me.mToolTipMsg = Me.mToolTip.GetToolTip(Me)
                Return (Me.mToolTipMsg)
            End Get
            Set(ByVal Value As String)
                Me.mToolTipMsg = Value
                Me.mToolTip.SetToolTip(Me, Me.mToolTipMsg)
            End Set
        End Property

        'コントロールがクリックされたとき生成する
        Public Sub EditSQLCode() Implements IF_ST2CONTROL_SQLCODE.EditSQLCode
            ' Nothing is recomputed here. Calling this without first setting SQLCode repeats the
            ' previous value, or Nothing at the start.
            RaiseEvent ChangeSQLCode(Me, SQLCodeValue)
        End Sub

        Property SQLCode() As String Implements IF_ST2CONTROL_SQLCODE.SQLCode
            Get
                Return SQLCodeValue
            End Get
            Set(ByVal Value As String)
                ' The value is stored first and the event raised after, so handlers that read
                ' SQLCode inside ChangeSQLCode see the new value.
                SQLCodeValue = Value
                EditSQLCode()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A panel with the same stored-string SQL code and ToolTip members as ST2PictureBox, but
    ''' without the repaint handlers.
    ''' </summary>
    <ToolboxBitmap(GetType(Panel))> Public Class ST2Panel
        Inherits Panel
        Implements IF_ST2CONTROL_SQLCODE
        Public Event ChangeSQLCode(ByVal Sender As System.Object, ByVal SQLCode As String) Implements IF_ST2CONTROL_SQLCODE.ChangeSQLCode

        Private SQLCodeValue As String

        'プロパティ設定用ツールチップとメッセージ
        Protected mToolTip As System.Windows.Forms.ToolTip
        Protected mToolTipMsg As String

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            components = New System.ComponentModel.Container
        End Sub

        Public Sub New()
            MyBase.New()

            InitializeComponent()

            mToolTip = New System.Windows.Forms.ToolTip(Me.components)
        End Sub
        Public Overridable ReadOnly Property ToolTipProperty() As System.Windows.Forms.ToolTip
            Get
                Return Me.mToolTip
            End Get
        End Property
        Public Overridable Property ToolTipMessage() As String
            Get
                Me.mToolTipMsg = Me.mToolTip.GetToolTip(Me)
                Return (Me.mToolTipMsg)
            End Get
            Set(ByVal Value As String)
                Me.mToolTipMsg = Value
                Me.mToolTip.SetToolTip(Me, Me.mToolTipMsg)
            End Set
        End Property
        'コントロールがクリックされたとき生成する
        Public Sub EditSQLCode() Implements IF_ST2CONTROL_SQLCODE.EditSQLCode
            RaiseEvent ChangeSQLCode(Me, SQLCodeValue)
        End Sub

        Property SQLCode() As String Implements IF_ST2CONTROL_SQLCODE.SQLCode
            Get
                Return SQLCodeValue
            End Get
            Set(ByVal Value As String)
                ' There is no equality check, so assigning the current value again still raises
                ' ChangeSQLCode.
                SQLCodeValue = Value
                EditSQLCode()
            End Set
        End Property
    End Class
    ''' <summary>
    ''' A list view with a stored-string SQL code and no ToolTip.
    ''' </summary>
    <ToolboxBitmap(GetType(ListView))> Public Class ST2ListView
        Inherits ListView
        Implements IF_ST2CONTROL_SQLCODE
        Public Event ChangeSQLCode(ByVal Sender As System.Object, ByVal SQLCode As String) Implements IF_ST2CONTROL_SQLCODE.ChangeSQLCode

        Private SQLCodeValue As String

        Private components As System.ComponentModel.IContainer

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            components = New System.ComponentModel.Container
        End Sub

        'コントロールがクリックされたとき生成する
        Public Sub EditSQLCode() Implements IF_ST2CONTROL_SQLCODE.EditSQLCode
            RaiseEvent ChangeSQLCode(Me, SQLCodeValue)
        End Sub

        Property SQLCode() As String Implements IF_ST2CONTROL_SQLCODE.SQLCode
            Get
                Return SQLCodeValue
            End Get
            Set(ByVal Value As String)
                SQLCodeValue = Value
                EditSQLCode()
            End Set
        End Property
    End Class
    ''' <summary>
    ''' A list box whose SQLCode is computed on every read from GetSQLCode; each write is also
    ''' passed to SetSQLCode.
    ''' </summary>
    <ToolboxBitmap(GetType(ListBox))> Public Class ST2ListBox
        Inherits ListBox
        Implements IF_ST2CONTROL_SQLCODE
        Public Event ChangeSQLCode(ByVal Sender As System.Object, ByVal SQLCode As String) Implements IF_ST2CONTROL_SQLCODE.ChangeSQLCode

        Private SQLCodeValue As String

        Private components As System.ComponentModel.IContainer

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            components = New System.ComponentModel.Container
        End Sub

        ''' <summary>
        ''' With no Return this yields Nothing, so SQLCode reads as Nothing unless a subclass
        ''' overrides it, as ST2DlgList does.
        ''' </summary>
        Protected Overridable Function GetSQLCode() As String
        End Function

        ''' <summary>
        ''' An empty hook: unless a subclass reacts here, a write only updates the cache and raises
        ''' the event.
        ''' </summary>
        Protected Overridable Sub SetSQLCode(ByVal Value As String)
        End Sub

        'コントロールがクリックされたとき生成する
        Public Sub EditSQLCode() Implements IF_ST2CONTROL_SQLCODE.EditSQLCode
            ' Sends the field cached by the last SQLCode read or write. A listener that needs the
            ' value for the current selection should read SQLCode, which calls GetSQLCode.
            RaiseEvent ChangeSQLCode(Me, SQLCodeValue)
        End Sub

        Property SQLCode() As String Implements IF_ST2CONTROL_SQLCODE.SQLCode
            Get
                ' Every read overwrites the cache, so a value written through the setter is
                ' replaced by GetSQLCode's result at the next read.
                SQLCodeValue = Me.GetSQLCode()
                Return SQLCodeValue
            End Get
            Set(ByVal Value As String)
                SQLCodeValue = Value

                ' The hook runs before the event, so a subclass can apply the value to the control
                ' before listeners are told.
                Me.SetSQLCode(SQLCodeValue)
                EditSQLCode()
            End Set
        End Property
    End Class
    ''' <summary>
    ''' A label with a stored-string SQL code and no ToolTip.
    ''' </summary>
    <ToolboxBitmap(GetType(Label))> Public Class ST2Label
        Inherits Label
        Implements IF_ST2CONTROL_SQLCODE
        Public Event ChangeSQLCode(ByVal Sender As System.Object, ByVal SQLCode As String) Implements IF_ST2CONTROL_SQLCODE.ChangeSQLCode

        Private SQLCodeValue As String

        Private components As System.ComponentModel.IContainer

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            components = New System.ComponentModel.Container
        End Sub

        'コントロールがクリックされたとき生成する
        Public Sub EditSQLCode() Implements IF_ST2CONTROL_SQLCODE.EditSQLCode
            RaiseEvent ChangeSQLCode(Me, SQLCodeValue)
        End Sub

        Property SQLCode() As String Implements IF_ST2CONTROL_SQLCODE.SQLCode
            Get
                Return SQLCodeValue
            End Get
            Set(ByVal Value As String)
                SQLCodeValue = Value
                EditSQLCode()
            End Set
        End Property
    End Class


    ''' <summary>
    ''' A plain Control base that uses the same compute-on-read scheme as ST2ListBox and adds a
    ''' ToolTip. mSQLCodeValue is Protected, so subclasses may set it directly.
    ''' </summary>
    Public Class ST2ControlBase
        Inherits Control
        Implements IF_ST2CONTROL_SQLCODE

        Public Event ChangeSQLCode(ByVal Sender As System.Object, ByVal SQLCode As String) Implements IF_ST2CONTROL_SQLCODE.ChangeSQLCode

        'メソッドの基本宣言のみ
        '詳細な部分の処理はコントロールごとに記述する
        Protected mSQLCodeValue As String

        'プロパティ設定用ツールチップとメッセージ
        Protected mToolTip As System.Windows.Forms.ToolTip
        Protected mToolTipMsg As String

        Private components As System.ComponentModel.IContainer

        Public Sub New()
            MyBase.New()

            InitializeComponent()
            mToolTip = New System.Windows.Forms.ToolTip(Me.components)
        End Sub
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            components = New System.ComponentModel.Container
        End Sub

        ''' <summary>
        ''' With no body the result is Nothing, so SQLCode reads as Nothing until a subclass
        ''' overrides this.
        ''' </summary>
        Protected Overridable Function GetSQLCode() As String

        End Function

        Protected Overridable Sub SetSQLCode(ByVal Value As String)
        End Sub

        'コントロールがクリックされたとき生成する
        Public Sub EditSQLCode() Implements IF_ST2CONTROL_SQLCODE.EditSQLCode
            RaiseEvent ChangeSQLCode(Me, mSQLCodeValue)
        End Sub

        Property SQLCode() As String Implements IF_ST2CONTROL_SQLCODE.SQLCode
            Get
                ' Each read replaces mSQLCodeValue with GetSQLCode's result. For example, after
                ' SQLCode = "x", a read with the default hook returns Nothing, not "x".
                Me.mSQLCodeValue = Me.GetSQLCode
                Return Me.mSQLCodeValue
            End Get
            Set(ByVal Value As String)
                Me.mSQLCodeValue = Value
                ' The hook runs before the event, so listeners see the control after the subclass
                ' has applied the value.
                Me.SetSQLCode(Me.mSQLCodeValue)
                EditSQLCode()
            End Set
        End Property
        Public Overridable ReadOnly Property ToolTipProperty() As System.Windows.Forms.ToolTip
            Get
                Return Me.mToolTip
            End Get
        End Property
        Public Overridable Property ToolTipMessage() As String
            Get
                ' This read-back, the same as in the other classes, keeps the field equal to the
                ' text the ToolTip actually holds.
                Me.mToolTipMsg = Me.mToolTip.GetToolTip(Me)
                Return (Me.mToolTipMsg)
            End Get
            Set(ByVal Value As String)
                Me.mToolTipMsg = Value
                Me.mToolTip.SetToolTip(Me, Me.mToolTipMsg)
            End Set
        End Property

    End Class
    ''' <summary>
    ''' A combo box that computes SQLCode through GetSQLCode. It also records the selected position
    ''' when it gets focus and again at each value change.
    ''' </summary>
    <ToolboxBitmap(GetType(ComboBox))> Public Class ST2ComboBox
        Inherits ComboBox
        Implements IF_ST2CONTROL_SQLCODE

        Public Event ChangeSQLCode(ByVal Sender As System.Object, ByVal SQLCode As String) Implements IF_ST2CONTROL_SQLCODE.ChangeSQLCode

        Private SQLCodeValue As String
        ''' <summary>
        ''' The selection at the moment the box last got focus. Together with mNewIndex it lets a
        ''' subclass compare the position before and after an edit.
        ''' </summary>
        Private mOldIndex As Integer
        Private mNewIndex As Integer

        ''' <summary>
        ''' Points at this instance so the Handles clauses below receive the control's own GotFocus
        ''' and SelectedValueChanged events.
        ''' </summary>
        Private WithEvents evComboBox As ST2ComboBox

        Private components As System.ComponentModel.IContainer

        Public Sub New()
            MyBase.New()
            InitializeComponent()

            ' No handler is attached before this assignment, so events raised earlier in
            ' construction are not recorded.
            evComboBox = Me
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            components = New System.ComponentModel.Container
        End Sub

        Protected Overridable Function GetSQLCode() As String
            ' Returns "" where the list box and check box hooks return Nothing.
            Return ""
        End Function

        Protected Overridable Sub SetSQLCode(ByVal Value As String)
        End Sub

        'コントロールがクリックされたとき生成する
        Public Sub EditSQLCode() Implements IF_ST2CONTROL_SQLCODE.EditSQLCode
            RaiseEvent ChangeSQLCode(Me, SQLCodeValue)
        End Sub

        Property SQLCode() As String Implements IF_ST2CONTROL_SQLCODE.SQLCode
            Get
                Dim Code As String = Me.GetSQLCode

                ' Nothing from an override becomes "", so callers can compare or concatenate the
                ' result without a null check.
                If Code Is Nothing Then
                    Code = ""
                End If

                SQLCodeValue = Code
                Return SQLCodeValue
            End Get
            Set(ByVal Value As String)
                SQLCodeValue = Value
                SetSQLCode(SQLCodeValue)
                EditSQLCode()
            End Set
        End Property

        ''' <summary>
        ''' Only the private setter below changes this value, and only the focus handler calls that
        ''' setter.
        ''' </summary>
        Overridable ReadOnly Property OldIndex() As Integer
            Get
                Return mOldIndex
            End Get
        End Property
        Private Sub SetOldIndex(ByVal Value As Integer)
            mOldIndex = Value
        End Sub

        Overridable ReadOnly Property NewIndex() As Integer
            Get
                Return mNewIndex
            End Get
        End Property
        Private Sub SetNewIndex(ByVal Value As Integer)
            mNewIndex = Value
        End Sub

        Private Sub evComboBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles evComboBox.GotFocus
            ' For example, if focus arrives with item 2 selected, OldIndex becomes 2; with nothing
            ' selected it becomes -1.
            SetOldIndex(Me.SelectedIndex)
        End Sub

        Private Sub evComboBox_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles evComboBox.SelectedValueChanged
            ' NewIndex holds the position after the latest selection change reported by this
            ' event.
            SetNewIndex(Me.SelectedIndex)
        End Sub

    End Class
    ''' <summary>
    ''' A check box with the compute-on-read SQLCode of ST2ListBox, plus a ToolTip.
    ''' </summary>
    <ToolboxBitmap(GetType(CheckBox))> Public Class ST2CheckBox
        Inherits CheckBox
        Implements IF_ST2CONTROL_SQLCODE

        Public Event ChangeSQLCode(ByVal Sender As System.Object, ByVal SQLCode As String) Implements IF_ST2CONTROL_SQLCODE.ChangeSQLCode
        Private SQLCodeValue As String

        'プロパティ設定用ツールチップとメッセージ
        Protected mToolTip As System.Windows.Forms.ToolTip
        Protected mToolTipMsg As String

        Private components As System.ComponentModel.IContainer

        Public Sub New()
            MyBase.New()
            InitializeComponent()
            mToolTip = New System.Windows.Forms.ToolTip(Me.components)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            components = New System.ComponentModel.Container
        End Sub

        ''' <summary>
        ''' An empty body returns Nothing; a subclass has to supply the actual code.
        ''' </summary>
        Protected Overridable Function GetSQLCode() As String
        End Function

        Protected Overridable Sub SetSQLCode(ByVal Value As String)
        End Sub

        Public Overridable ReadOnly Property ToolTipProperty() As System.Windows.Forms.ToolTip
            Get
                Return Me.mToolTip
            End Get
        End Property
        Public Overridable Property ToolTipMessage() As String
            Get
                Me.mToolTipMsg = Me.mToolTip.GetToolTip(Me)
                Return (Me.mToolTipMsg)
            End Get
            Set(ByVal Value As String)
                Me.mToolTipMsg = Value
                Me.mToolTip.SetToolTip(Me, Me.mToolTipMsg)
            End Set
        End Property

        Public Sub EditSQLCode() Implements IF_ST2CONTROL_SQLCODE.EditSQLCode
            RaiseEvent ChangeSQLCode(Me, SQLCodeValue)
        End Sub

        Property SQLCode() As String Implements IF_ST2CONTROL_SQLCODE.SQLCode
            Get
                ' A read replaces the cache, so a later EditSQLCode sends this computed value.
                Me.SQLCodeValue = Me.GetSQLCode
                Return Me.SQLCodeValue
            End Get
            Set(ByVal Value As String)
                Me.SQLCodeValue = Value
                Me.SetSQLCode(Me.SQLCodeValue)
                EditSQLCode()
            End Set
        End Property
    End Class
    ''' <summary>
    ''' A button with a stored-string SQL code and a ToolTip, like ST2Panel.
    ''' </summary>
    <ToolboxBitmap(GetType(Button))> Public Class ST2Button
        Inherits Button
        Implements IF_ST2CONTROL_SQLCODE

        Public Event ChangeSQLCode(ByVal Sender As System.Object, ByVal SQLCode As String) Implements IF_ST2CONTROL_SQLCODE.ChangeSQLCode

        Private SQLCodeValue As String

        'プロパティ設定用ツールチップとメッセージ
        Protected mToolTip As System.Windows.Forms.ToolTip
        Protected mToolTipMsg As String

        Private components As System.ComponentModel.IContainer

        Public Sub New()
            MyBase.New()
            InitializeComponent()
            mToolTip = New System.Windows.Forms.ToolTip(Me.components)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            components = New System.ComponentModel.Container
        End Sub

        Public Overridable ReadOnly Property ToolTipProperty() As System.Windows.Forms.ToolTip
            Get
                Return Me.mToolTip
            End Get
        End Property
        Public Overridable Property ToolTipMessage() As String
            Get
                Me.mToolTipMsg = Me.mToolTip.GetToolTip(Me)
                Return (Me.mToolTipMsg)
            End Get
            Set(ByVal Value As String)
                Me.mToolTipMsg = Value
                Me.mToolTip.SetToolTip(Me, Me.mToolTipMsg)
            End Set
        End Property

        Public Sub EditSQLCode() Implements IF_ST2CONTROL_SQLCODE.EditSQLCode
            RaiseEvent ChangeSQLCode(Me, SQLCodeValue)
        End Sub

        Property SQLCode() As String Implements IF_ST2CONTROL_SQLCODE.SQLCode
            Get
                Return Me.SQLCodeValue
            End Get
            Set(ByVal Value As String)
                Me.SQLCodeValue = Value
                ' The event is raised on every assignment, even when the value has not changed.
                Me.EditSQLCode()
            End Set
        End Property
    End Class
End Namespace
