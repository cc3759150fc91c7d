' A radio button whose SQL code depends on its check state: GetSQLCode returns CheckValue while it
' is checked and UnCheckValue otherwise. Every CheckedChanged calls EditSQLCode, so listeners are
' told both when the button is checked and when it is cleared. CheckCurrentSQLCode passes the
' current SQLCode to one reused ST2HashToSQLCode, runs CheckValues and returns that object.
Option Strict On
Imports System.ComponentModel
Imports DORTAZO.Common.Controls.Base

Namespace Common.Controls.Additional
    <ToolboxBitmap(GetType(RadioButton)), DefaultProperty("CheckValue")> Public Class ST2DlgRadio
        Inherits ST2RadioButton
        Private components As System.ComponentModel.IContainer

        Private mCheckValue As String
        Private mUnCheckValue As String
        ''' <summary>
        ''' One instance is reused for every read, so all callers of CheckCurrentSQLCode get the
        ''' same object, refreshed with the latest SQLCode.
        ''' </summary>
        Private mCheckCurrentSQLCode As New ST2HashToSQLCode

        Public Sub New()
            MyBase.New()

            InitializeComponent()
        End Sub
        ''' <summary>
        ''' When disposing is True, the components container is released before the base control is
        ''' disposed.
        ''' </summary>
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

        <TypeConverter(GetType(ST2HashToSQLCodeConverter))> ReadOnly Property CheckCurrentSQLCode() As ST2HashToSQLCode
            Get
                ' VB string equality treats Nothing as "", so both an unset code and an empty code
                ' return Nothing here.
                If SQLCode = "" Then Return Nothing

                'SQLを解析する
                mCheckCurrentSQLCode.SQLSource = Me.SQLCode
                mCheckCurrentSQLCode.CheckValues()
                Return mCheckCurrentSQLCode
            End Get
        End Property
        ''' <summary>ラジオボタン選択時にSQLCodeに出します.</summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        ''' <remarks>ST2DlgRadio_CheckedChangedが発生したときに実行されます.</remarks>
        <Description("SQL実行時に使用する値を設定"), RefreshProperties(RefreshProperties.Repaint), Category("Additonal")> Property CheckValue() As String
            Get
                Return mCheckValue
            End Get
            Set(ByVal value As String)
                mCheckValue = value
            End Set
        End Property
        ''' <summary>ラジオボタンのチェックがはずされたときにSQLCodeに出します.</summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        ''' <remarks>ST2DlgRadio_CheckedChangedが発生したときに実行されます.</remarks>
        <Description("SQL実行時に使用する値を設定"), RefreshProperties(RefreshProperties.Repaint), Category("Additonal")> Property UnCheckValue() As String
            Get
                Return mUnCheckValue
            End Get
            Set(ByVal value As String)
                mUnCheckValue = value
            End Set
        End Property

        Protected Overrides Function GetSQLCode() As String
            ' For example, with CheckValue "1" and UnCheckValue "0", a checked button gives "1"
            ' and a cleared one gives "0". A value that was never set gives Nothing.
            If Me.Checked Then
                Return Me.CheckValue
            Else
                Return Me.UnCheckValue
            End If
        End Function

        ''' <summary>
        ''' In a group of buttons, a change of selection fires this on both the newly checked button
        ''' and the cleared one, so each reports its new code.
        ''' </summary>
        Private Sub ST2DlgRadio_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CheckedChanged
            EditSQLCode()
        End Sub
    End Class

End Namespace
