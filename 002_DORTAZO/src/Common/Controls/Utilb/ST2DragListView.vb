' Lets the user reorder items in a list view by moving the selected item one place at a time or by
' dragging it onto another row. ItemDrag records the start index and a clone of the dragged item.
' MouseUp passes them and the drop point to DragToItem and then clears the clone. DragToItem
' reaches the drop row by calling MoveToDownItem or MoveToUpItem once per row, and each call swaps
' the selected item with its neighbour.
Imports DORTAZO.Common.Controls.Base

Namespace Common.Controls.Utilb

    ''' <summary>
    ''' ST2DragListView の概要の説明です。
    ''' </summary>
    Partial Public Class St2DragListView

        ''' <summary>
        ''' This holds a clone of the dragged item, set at drag start and cleared on mouse up; while
        ''' it is Nothing, a mouse up moves nothing.
        ''' </summary>
        Private mDragItem As System.Windows.Forms.ListViewItem
        ''' <summary>
        ''' This is the index where the drag started; if nothing was selected at drag start, it
        ''' keeps the previous drag's value.
        ''' </summary>
        Private mDragItemIndex As Integer

        Public Sub New()
            ' この呼び出しは、Windows フォーム デザイナで必要です。
            InitializeComponent()

        End Sub

        Private Sub MoveToUpItem()
            ' The move works only on a single selection, and an item already at the top has
            ' nowhere to go.
            If SelectedItems.Count <> 1 Then
                Return
            End If
            If SelectedItems(0).Index = 0 Then
                Return
            End If
            Dim Index As Integer

            Index = SelectedItems(0).Index
            Dim CopyItem As ListViewItem
            Dim ReCopyItem As ListViewItem

            ' Clones of the two items are written into each other's slots, which swaps them. The
            ' moved item is the clone, and it is then selected so that a following call finds it
            ' at its new index.
            CopyItem = CType(SelectedItems(0).Clone(), ListViewItem)
            ReCopyItem = CType(Items(Index - 1).Clone(), ListViewItem)
            '入れ替えるもんがなかったら抜ける
            If CopyItem Is ReCopyItem Then
                Return
            End If
            Items(Index - 1) = CopyItem
            Items(Index) = ReCopyItem
            CopyItem.Selected = True
            CopyItem.Focused = True
            Me.Focus()
        End Sub

        Private Sub MoveToDownItem()
            ' This mirrors MoveToUpItem: it needs exactly one selected item that is not already
            ' the last one.
            If SelectedItems.Count <> 1 Then
                Return
            End If
            If SelectedItems(0).Index = Items.Count - 1 Then
                Return
            End If
            Dim Index As Integer

            Index = SelectedItems(0).Index
            Dim CopyItem As ListViewItem
            Dim ReCopyItem As ListViewItem

            CopyItem = CType(SelectedItems(0).Clone(), ListViewItem)
            ReCopyItem = CType(Items(Index + 1).Clone(), ListViewItem)
            '入れ替えるもんがなかったら抜ける
            If CopyItem Is ReCopyItem Then
                Return
            End If
            ' The swap goes the other way here, and the clone one row lower becomes the selection.
            Items(Index + 1) = CopyItem
            Items(Index) = ReCopyItem
            CopyItem.Selected = True
            CopyItem.Focused = True
            Me.Focus()

        End Sub

        Private Sub DragToItem(ByVal FromIndex As Integer, ByVal FromItem As System.Windows.Forms.ListViewItem, ByRef CurListView As System.Windows.Forms.ListView, ByVal X As Integer, ByVal y As Integer)
            If FromItem Is Nothing Then
                Return

            End If

            With CurListView
                ' Exactly one item must be selected, because each step below moves whatever
                ' MoveToDownItem or MoveToUpItem finds selected.
                If .SelectedItems.Count <> 1 Then
                    Return
                End If

                Dim SelStart As Integer = .SelectedItems(0).Index
                Dim FromListItem As ListViewItem
                Dim ToListItem As ListViewItem
                FromListItem = FromItem
                ' The drop target is the row under the mouse; dropping on empty space gives
                ' Nothing, and nothing is moved.
                ToListItem = .GetItemAt(X, y)
                '入れ替えるもんがなかったら抜ける
                If FromListItem Is ToListItem Then
                    Return
                End If
                If FromListItem Is Nothing Or ToListItem Is Nothing Then
                    Return
                End If
                Dim Index As Integer
                ' Dragging down swaps once per row crossed. From index 1 to 4, the items at 1, 2
                ' and 3 are selected and moved down in turn, and because each swap leaves the
                ' moved clone selected at the next index, it ends at 4.
                If FromIndex < ToListItem.Index Then
                    For Index = FromIndex To ToListItem.Index - 1
                        ToListItem = .Items(Index)
                        ToListItem.Selected = True
                        MoveToDownItem()
                    Next
                Else
                    ' Dragging up walks the other way: from 4 to 1 the item moves up from 4, 3 and
                    ' 2. Dropping an item on its own row makes this loop run zero times.
                    For Index = FromIndex To ToListItem.Index + 1 Step -1
                        ToListItem = .Items(Index)
                        ToListItem.Selected = True
                        MoveToUpItem()
                    Next
                End If
                FromListItem.Selected = True
                FromListItem.Focused = True
                Me.Focus()
            End With

        End Sub

        Private Sub St2DragListView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles MyBase.ItemDrag
            If SelectedItems.Count > 0 Then
                ' This takes the first selected item's index, which is the dragged item's index
                ' when only one item is selected.
                mDragItemIndex = SelectedItems(0).Index
            End If
            mDragItem = CType(CType(e.Item, ListViewItem).Clone(), ListViewItem)
        End Sub

        ''' <summary>
        ''' Runs on every mouse up, not only after a drag. With mDragItem Nothing, DragToItem
        ''' returns at once, and clearing it keeps a later plain click from repeating the move.
        ''' The hand cursor of mouse down is put back either way.
        ''' </summary>
        Private Sub St2DragListView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
            DragToItem(mDragItemIndex, mDragItem, Me, e.X, e.Y)
            Me.Cursor = Cursors.Default
            mDragItem = Nothing
        End Sub

        Private Sub St2DragListView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
            ' The hand cursor is shown from the moment of the press, and MouseUp sets it back to
            ' the default.
            Me.Cursor = Cursors.Hand
            Me.Refresh()
        End Sub

    End Class

End Namespace
