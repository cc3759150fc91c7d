' A combo box that maps its selected position to one entry of a string array and reports that
' entry as its SQL code. Setting DefaultIndex checks the index against the array, moves the
' selection and raises AfterChangeField. A user's selection works the other way: it copies
' SelectedIndex into the stored index and calls EditSQLCode. DefaultIndex is ignored until
' SQLCodeValue has been set.
Option Strict On

Imports System.ComponentModel
Imports DORTAZO.Common.Controls.Base
Namespace Common.Controls.Additional
    <Serializable()> _
    <ToolboxBitmap(GetType(ComboBox)), DefaultProperty("FieldName")> Public Class ST2DlgCombo
        Inherits ST2ComboBox

        ''' <summary>
        ''' Starts at 0, so GetSQLCode gives the first code as soon as a non-empty array is set,
        ''' before any selection.
        ''' </summary>
        Private mDefaultIndex As Integer = 0
        Private mSQLCodeValue() As String
        <RefreshProperties(RefreshProperties.Repaint), Category("Additonal")> Property SQLCodeValue() As String()
            Get
                Return mSQLCodeValue
            End Get
            Set(ByVal Value() As String)
                If Value Is Nothing Then Return

                ' Cloning gives the control its own array, so later writes to the caller's array
                ' do not change the codes. Assigning Nothing is ignored and keeps the old array.
                mSQLCodeValue = CType(Value.Clone, String())

                For i As Integer = 0 To Value.Length - 1
                    mSQLCodeValue(i) = Value(i)
                Next
            End Set
        End Property
        ''' <summary>挿入クエリ文を作成する時に使用する添え字を設定します.</summary>
        ''' <value>Integer</value>
        ''' <returns>Integer</returns>
        ''' <remarks>指定する添え字は,SQLCodeValuePropertyで設定した配列の
        ''' 範囲を超えることは出来ません.</remarks>
        <Description("SQL実行時に使用するTargetFieldAndValueListの項目のｲﾝﾃﾞｯｸｽ番号を設定"), RefreshProperties(RefreshProperties.Repaint), Category("Additonal")> Property DefaultIndex() As Integer
            Get
                Return mDefaultIndex
            End Get
            Set(ByVal Value As Integer)
                ' Only the upper bound is checked, so a negative value is stored and GetSQLCode
                ' then returns "".
                If mSQLCodeValue Is Nothing Then Return

                If Value >= mSQLCodeValue.Length Then
                    Throw New System.Exception("配列の要素数を超えています")
                End If

                mDefaultIndex = Value

                OnAfterChangeField(Value)
            End Set
        End Property

        Protected Overrides Function GetSQLCode() As String
            If SQLCodeValue Is Nothing Then Return ""
            If DefaultIndex >= 0 AndAlso DefaultIndex < SQLCodeValue.Length Then
                ' For example, {"a","b","c"} with DefaultIndex 2 returns "c". No selection (-1)
                ' gives "".
                Return SQLCodeValue(DefaultIndex)
            End If
            Return ""
        End Function
        'DefaultIndexの変更に関して
        Protected Overridable Sub OnAfterChangeField(ByVal Index As Integer)
            ' A changed selection runs OnSelectedIndexChanged here, so ChangeSQLCode fires before
            ' AfterChangeField. An index inside the array but past the item list leaves the
            ' selection as it was.
            If Index < Me.Items.Count Then
                Me.SelectedIndex = Index
            End If
            RaiseEvent AfterChangeField(Me, Index)
        End Sub

        Public Event AfterChangeField(ByVal Sender As Object, ByVal Index As Integer)

        'イベント処理.項目が選択されるとSQLCodeValueへ出力
        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
            MyBase.OnSelectedIndexChanged(e)

            ' Assigning the field, not DefaultIndex, means a user selection skips the bounds check
            ' and does not raise AfterChangeField.
            mDefaultIndex = Me.SelectedIndex
            EditSQLCode()
        End Sub
    End Class
End Namespace
