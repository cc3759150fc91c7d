' A list box that turns its selected position into one entry of a string array and uses that entry
' as its SQL code. It handles its own events through evList, which the constructor points at
' itself. Setting DefaultIndex raises AfterChangeField, whose handler moves the selection. The
' resulting SelectedIndexChanged copies the position back and calls EditSQLCode. SQLCodeValue must
' be set first, because DefaultIndex is ignored while the array is Nothing.
Option Strict On
Imports System.ComponentModel
Imports DORTAZO.Common.Controls.Base

Namespace Common.Controls.Additional
    <Serializable()> _
    <ToolboxBitmap(GetType(ListBox)), DefaultProperty("DefaultIndex")> Public Class ST2DlgList
        Inherits ST2ListBox

        ''' <summary>
        ''' Holds this same instance so the Handles clauses below catch the control's own events. No
        ''' handler runs until the constructor assigns it.
        ''' </summary>
        Private WithEvents evList As ST2DlgList

        ''' <summary>
        ''' Defaults to 0, so the first code is reported once a non-empty array is set, even before
        ''' anything is selected.
        ''' </summary>
        Private mDefaultIndex As Integer = 0
        Private mSQLCodeValue() As String

        <RefreshProperties(RefreshProperties.Repaint)> Property SQLCodeValue() As String()
            Get
                Return mSQLCodeValue
            End Get
            Set(ByVal Value() As String)
                If Value Is Nothing Then Return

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
                ' Only the upper bound is checked; a negative index is accepted, and GetSQLCode
                ' gives "" for it.
                If mSQLCodeValue Is Nothing Then Return

                If Value >= mSQLCodeValue.Length Then
                    Throw New System.Exception("配列の要素数を超えています")
                End If

                mDefaultIndex = Value
                ' evList_AfterChangeField runs from this raise and sets SelectedIndex, which keeps
                ' the stored index and the visible selection together.
                RaiseEvent AfterChangeField(Me, Value)
            End Set
        End Property

        Protected Overrides Function GetSQLCode() As String
            If SQLCodeValue Is Nothing Then Return ""
            If DefaultIndex >= 0 AndAlso DefaultIndex < SQLCodeValue.Length Then
                ' For example, {"a","b","c"} with DefaultIndex 1 returns "b". An unset or empty
                ' array, no selection (-1) or an item past its end gives "".
                Return SQLCodeValue(DefaultIndex)
            End If
            Return ""
        End Function
        'DefaultIndexの変更に関して
        Private Sub evList_AfterChangeField(ByVal Sender As Object, ByVal Index As Integer) Handles evList.AfterChangeField
            If Sender Is Nothing Then Return

            ' When the position actually changes, this triggers evList_SelectedIndexChanged, which
            ' stores the same index again and calls EditSQLCode.
            Me.SelectedIndex = Index
        End Sub
        'イベント処理.項目が選択されるとSQLCodeValueへ出力
        Private Sub evList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles evList.SelectedIndexChanged
            ' Writing the field rather than DefaultIndex avoids raising AfterChangeField again
            ' from inside a selection change.
            mDefaultIndex = Me.SelectedIndex
            EditSQLCode()
        End Sub

        <Description("選択した項目のﾘﾚｰｼｮﾝ(DefaultIndex, TargetFieldAndValueListのﾌﾟﾛﾊﾟﾃｨを設定すると発生)")> _
        Public Event AfterChangeField(ByVal Sender As Object, ByVal Index As Integer)

        Public Sub New()
            evList = Me
        End Sub
    End Class
End Namespace
