' Stand-in for ComponentOne's C1TrueDBGrid, which no registry here serves.
' A small working grid built on WinForms' DataGridView (in virtual mode), with only the
' members that DORTAZO calls. Column and field names match without regard to case.
Namespace C1.Win.C1TrueDBGrid

    Public Enum PresentationEnum
        Normal
        ComboBox
    End Enum

    Public Enum AlignHorzEnum
        General
        Near
        Center
        Far
    End Enum

    Public Enum RowTypeEnum
        DataRow
        AddNewRow
    End Enum

    Namespace BaseGrid
        Public Class ViewRow
            ''' <summary>
            ''' Always DataRow in this stub. C1TrueDBGrid reports AddNewRow for its row for new
            ''' records, and this view never shows such a row.
            ''' </summary>
            Public ReadOnly Property RowType As RowTypeEnum = RowTypeEnum.DataRow
        End Class
    End Namespace

    Public Class UnboundColumnFetchEventArgs
        Inherits EventArgs
        Public Property Col As Integer
        Public Property Row As Integer
        Public Property Value As Object
    End Class

    Public Class CellStyle
        Public Property BackColor As Color
        Public Property ForeColor As Color
    End Class

    Public Class FetchCellStyleEventArgs
        Inherits EventArgs
        Public Property Col As Integer
        Public Property Row As Integer
        Public Property CellStyle As New CellStyle
    End Class

    Public Delegate Sub UnboundColumnFetchEventHandler(ByVal sender As Object, ByVal e As UnboundColumnFetchEventArgs)
    Public Delegate Sub FetchCellStyleEventHandler(ByVal sender As Object, ByVal e As FetchCellStyleEventArgs)

    Public Class ValueItem
        Public Property Value As Object
        Public Property DisplayValue As Object

        ' A combo cell lists and pushes each item by its text, so that text is the name shown.
        Public Overrides Function ToString() As String
            Return CStr(DisplayValue)
        End Function
    End Class

    Public Class ValueItemCollection
        Inherits List(Of ValueItem)
    End Class

    Public Class ValueItems
        Friend Owner As C1DataColumn
        Private mPresentation As PresentationEnum
        Public ReadOnly Property Values As New ValueItemCollection
        Public Property Translate As Boolean
        Public Property Validate As Boolean
        Public Property MaxComboItems As Integer

        Public Property Presentation As PresentationEnum
            Get
                Return mPresentation
            End Get
            Set(ByVal value As PresentationEnum)
                mPresentation = value
                If Owner.Grid IsNot Nothing Then Owner.Grid.BuildView()
            End Set
        End Property

        ' The DisplayValue of the item that holds this value, or the value itself.
        Friend Function TranslateValue(ByVal value As Object) As Object
            If Not Translate Then Return value
            For Each item As ValueItem In Values
                If Object.Equals(CStr(item.Value), CStr(If(IsDBNull(value), Nothing, value))) Then Return item.DisplayValue
            Next
            Return value
        End Function

        ' The Value of the item shown as this display value, or the display value itself.
        Friend Function ValueOf(ByVal display As Object) As Object
            If Not Translate Then Return display
            For Each item As ValueItem In Values
                If Object.Equals(CStr(item.DisplayValue), CStr(If(IsDBNull(display), Nothing, display))) Then Return item.Value
            Next
            Return display
        End Function
    End Class

    Public Class C1DataColumn
        Friend Grid As C1TrueDBGrid
        Private mCaption As String = ""
        Public Property DataField As String = ""

        Public Property Caption As String
            Get
                Return mCaption
            End Get
            Set(ByVal value As String)
                mCaption = value
                If Grid IsNot Nothing Then Grid.BuildView()
            End Set
        End Property
        Public ReadOnly Property ValueItems As New ValueItems With {.Owner = Me}

        Public Sub New()
        End Sub

        Public Sub New(ByVal caption As String, ByVal dataField As String)
            Me.Caption = caption
            Me.DataField = dataField
        End Sub

        ' The value that the cell of this column holds in the given row.
        Public Function CellValue(ByVal row As Integer) As Object
            Return Grid.GetValue(row, Me)
        End Function

        ' The text shown in the current row; setting it writes the bound data.
        Public Property Text As String
            Get
                Dim v As Object = ValueItems.TranslateValue(CellValue(Grid.Row))
                Return If(v Is Nothing OrElse IsDBNull(v), "", v.ToString())
            End Get
            Set(ByVal value As String)
                Grid.SetValue(Grid.Row, Me, value)
            End Set
        End Property
    End Class

    Public Class C1DataColumnCollection
        Inherits List(Of C1DataColumn)
        Friend Grid As C1TrueDBGrid

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As C1DataColumn
            Get
                Dim col As C1DataColumn = Find(Function(c) String.Equals(c.Caption, name, StringComparison.OrdinalIgnoreCase))
                If col Is Nothing Then col = Find(Function(c) String.Equals(c.DataField, name, StringComparison.OrdinalIgnoreCase))
                If col Is Nothing Then Throw New ArgumentException("No such column: " & name)
                Return col
            End Get
        End Property

        Public Overloads Sub Add(ByVal col As C1DataColumn)
            col.Grid = Grid
            MyBase.Add(col)
            Grid.AddDisplayColumn(col)
        End Sub
    End Class

    Public Class HeadingStyle
        Friend Column As C1DisplayColumn
        Private mAlign As AlignHorzEnum
        Public Property HorizontalAlignment As AlignHorzEnum
            Get
                Return mAlign
            End Get
            Set(ByVal value As AlignHorzEnum)
                mAlign = value
                Column.Grid.BuildView()
            End Set
        End Property
    End Class

    Public Class C1DisplayColumn
        Friend Grid As C1TrueDBGrid
        Private mVisible As Boolean = True
        Public ReadOnly Property DataColumn As C1DataColumn
        Public ReadOnly Property HeadingStyle As HeadingStyle
        Public Property DropDownList As Boolean
        Public Property FetchStyle As Boolean

        Friend Sub New(ByVal grid As C1TrueDBGrid, ByVal col As C1DataColumn)
            Me.Grid = grid
            DataColumn = col
            HeadingStyle = New HeadingStyle With {.Column = Me}
        End Sub

        Public Property Visible As Boolean
            Get
                Return mVisible
            End Get
            Set(ByVal value As Boolean)
                mVisible = value
                Grid.BuildView()
            End Set
        End Property

        ' Top of the cell within its row, and the cell's height.
        Public ReadOnly Property CellTop As Integer
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property Height As Integer
            Get
                Return Grid.View.RowTemplate.Height
            End Get
        End Property
    End Class

    Public Class C1DisplayColumnCollection
        Inherits List(Of C1DisplayColumn)

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As C1DisplayColumn
            Get
                Dim col As C1DataColumn = Me(0).Grid.Columns(name)
                Return Find(Function(d) d.DataColumn Is col)
            End Get
        End Property
    End Class

    Public Class ViewRowCollection
        Friend Grid As C1TrueDBGrid

        Default Public ReadOnly Property Item(ByVal index As Integer) As BaseGrid.ViewRow
            Get
                If index < 0 OrElse index >= Count Then Throw New ArgumentOutOfRangeException("index")
                Return New BaseGrid.ViewRow
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Grid.RowCount
            End Get
        End Property
    End Class

    Public Class Split
        Public ReadOnly Property DisplayColumns As New C1DisplayColumnCollection
        Public ReadOnly Property Rows As ViewRowCollection

        Friend Sub New(ByVal grid As C1TrueDBGrid)
            Rows = New ViewRowCollection With {.Grid = grid}
        End Sub
    End Class

    Public Class C1TrueDBGrid
        Inherits Control

        Friend ReadOnly View As New DataGridView
        Private mDataSource As Object
        Private mDataMember As String = ""
        Private mList As DataView
        Private mRow As Integer
        Private mAutoColumns As Boolean = True
        Private mBuilding As Boolean

        Public ReadOnly Property Columns As New C1DataColumnCollection
        Public ReadOnly Property Splits As New List(Of Split)
        Public Property SplitIndex As Integer

        Public Event UnboundColumnFetch As UnboundColumnFetchEventHandler
        Public Event FetchCellStyle As FetchCellStyleEventHandler

        Public Sub New()
            Columns.Grid = Me
            ' This stub creates exactly one split and lays out only Splits(0). C1TrueDBGrid lets a
            ' program work with several splits.
            Splits.Add(New Split(Me))
            View.Dock = DockStyle.Fill
            View.VirtualMode = True
            View.AllowUserToAddRows = False
            View.AutoGenerateColumns = False
            View.RowHeadersWidth = 20
            Controls.Add(View)
            AddHandler View.CellValueNeeded, Sub(s, e) e.Value = GetValue(e.RowIndex, ColumnOf(e.ColumnIndex))
            AddHandler View.CellValuePushed, Sub(s, e) SetValue(e.RowIndex, ColumnOf(e.ColumnIndex), ColumnOf(e.ColumnIndex).ValueItems.ValueOf(e.Value))
            AddHandler View.CellFormatting, AddressOf View_CellFormatting
            AddHandler View.CurrentCellChanged, Sub(s, e) If View.CurrentCell IsNot Nothing Then mRow = View.CurrentCell.RowIndex
            AddHandler View.DataError, Sub(s, e) e.ThrowException = False
            ' The BindingContext is made with the handle: made by a combo cell's first edit under Mono, its rebind
            ' would end that edit on the first item.
            AddHandler View.HandleCreated, Sub(s, e) GC.KeepAlive(View.BindingContext)
            AddHandler View.EditingControlShowing, AddressOf View_EditingControlShowing
        End Sub

        ' A DataSet with DataMember, a DataTable or a DataView.
        Public Property DataSource As Object
            Get
                Return mDataSource
            End Get
            Set(ByVal value As Object)
                mDataSource = value
                Bind()
            End Set
        End Property

        Public Property DataMember As String
            Get
                Return mDataMember
            End Get
            Set(ByVal value As String)
                mDataMember = If(value, "")
                Bind()
            End Set
        End Property

        Public Property Row As Integer
            Get
                Return mRow
            End Get
            Set(ByVal value As Integer)
                mRow = value
                If value >= 0 AndAlso value < View.RowCount AndAlso View.FirstDisplayedCell IsNot Nothing Then
                    View.CurrentCell = View.Rows(value).Cells(View.FirstDisplayedCell.ColumnIndex)
                End If
            End Set
        End Property

        Default Public Property Item(ByVal row As Integer, ByVal colName As String) As Object
            Get
                Return GetValue(row, Columns(colName))
            End Get
            Set(ByVal value As Object)
                SetValue(row, Columns(colName), value)
            End Set
        End Property

        ' Y of the row's top within the grid.
        Public Function RowTop(ByVal row As Integer) As Integer
            Return View.Top + View.ColumnHeadersHeight + (row - Math.Max(0, View.FirstDisplayedScrollingRowIndex)) * View.RowTemplate.Height
        End Function

        Public Sub RefreshRow(ByVal row As Integer)
            If row >= 0 AndAlso row < View.RowCount Then View.InvalidateRow(row)
        End Sub

        Public Sub RefreshCol()
            View.Invalidate()
        End Sub

        Public Overrides Sub Refresh()
            View.Invalidate()
            MyBase.Refresh()
        End Sub

        Friend ReadOnly Property RowCount As Integer
            Get
                Return If(mList Is Nothing, 0, mList.Count)
            End Get
        End Property

        Friend Function GetValue(ByVal row As Integer, ByVal col As C1DataColumn) As Object
            If col.DataField = "" Then
                Dim e As New UnboundColumnFetchEventArgs With {.Col = Columns.IndexOf(col), .Row = row}
                RaiseEvent UnboundColumnFetch(Me, e)
                Return e.Value
            End If
            If mList Is Nothing OrElse row < 0 OrElse row >= mList.Count Then Return Nothing
            Return mList(row)(col.DataField)
        End Function

        Friend Sub SetValue(ByVal row As Integer, ByVal col As C1DataColumn, ByVal value As Object)
            If col.DataField = "" OrElse mList Is Nothing OrElse row < 0 OrElse row >= mList.Count Then Exit Sub
            Dim drv As DataRowView = mList(row)
            drv(col.DataField) = If(value Is Nothing OrElse (TypeOf value Is String AndAlso value = "" AndAlso drv.Row.Table.Columns(col.DataField).DataType IsNot GetType(String)), DBNull.Value, value)
            drv.EndEdit()
            RefreshRow(row)
        End Sub

        Private Function ColumnOf(ByVal viewIndex As Integer) As C1DataColumn
            Return CType(View.Columns(viewIndex).Tag, C1DisplayColumn).DataColumn
        End Function

        Friend Sub AddDisplayColumn(ByVal col As C1DataColumn)
            mAutoColumns = False
            Splits(0).DisplayColumns.Add(New C1DisplayColumn(Me, col))
            BuildView()
        End Sub

        Private Sub Bind()
            If mList IsNot Nothing Then RemoveHandler mList.ListChanged, AddressOf List_Changed
            mList = Nothing
            If TypeOf mDataSource Is DataView Then
                mList = mDataSource
            ElseIf TypeOf mDataSource Is DataTable Then
                mList = CType(mDataSource, DataTable).DefaultView
            ElseIf TypeOf mDataSource Is DataSet AndAlso CType(mDataSource, DataSet).Tables.Contains(mDataMember) Then
                mList = CType(mDataSource, DataSet).Tables(mDataMember).DefaultView
            End If
            If mList IsNot Nothing Then
                AddHandler mList.ListChanged, AddressOf List_Changed
                If mAutoColumns Then
                    mBuilding = True
                    Columns.Clear()
                    Splits(0).DisplayColumns.Clear()
                    For Each dc As DataColumn In mList.Table.Columns
                        Columns.Add(New C1DataColumn(dc.Caption, dc.ColumnName))
                    Next
                    mBuilding = False
                    mAutoColumns = True
                End If
            End If
            BuildView()
        End Sub

        Private Sub List_Changed(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs)
            If View.RowCount <> RowCount Then View.RowCount = RowCount
            View.Invalidate()
        End Sub

        ' Lays the DataGridView's columns out from the display columns.
        Friend Sub BuildView()
            If mBuilding Then Exit Sub
            mBuilding = True
            View.Rows.Clear()
            View.Columns.Clear()
            For Each dcol As C1DisplayColumn In Splits(0).DisplayColumns
                Dim col As C1DataColumn = dcol.DataColumn
                Dim vcol As DataGridViewColumn
                If col.ValueItems.Presentation = PresentationEnum.ComboBox Then
                    Dim combo As New DataGridViewComboBoxColumn With {.DisplayMember = "DisplayValue", .ValueMember = "Value"}
                    combo.DataSource = col.ValueItems.Values.ToArray()
                    combo.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
                    vcol = combo
                Else
                    vcol = New DataGridViewTextBoxColumn
                End If
                vcol.HeaderText = col.Caption
                vcol.Name = If(col.DataField <> "", col.DataField, col.Caption)
                vcol.Visible = dcol.Visible
                vcol.Tag = dcol
                vcol.SortMode = DataGridViewColumnSortMode.NotSortable
                Select Case dcol.HeadingStyle.HorizontalAlignment
                    Case AlignHorzEnum.Near : vcol.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                    Case AlignHorzEnum.Center : vcol.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Case AlignHorzEnum.Far : vcol.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                End Select
                View.Columns.Add(vcol)
            Next
            If View.Columns.Count > 0 Then View.RowCount = RowCount
            mBuilding = False
        End Sub

        ' A combo cell's edit starts on the name that the cell shows.
        Private Sub View_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs)
            Dim box As ComboBox = TryCast(e.Control, ComboBox)
            If box IsNot Nothing Then box.SelectedIndex = box.FindStringExact(CStr(View.CurrentCell.FormattedValue))
        End Sub

        Private Sub View_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Exit Sub
            Dim dcol As C1DisplayColumn = View.Columns(e.ColumnIndex).Tag
            Dim col As C1DataColumn = dcol.DataColumn
            If col.ValueItems.Translate Then
                e.Value = col.ValueItems.TranslateValue(e.Value)
                e.FormattingApplied = True
            End If
            If dcol.FetchStyle Then
                Dim args As New FetchCellStyleEventArgs With {.Col = Columns.IndexOf(col), .Row = e.RowIndex}
                args.CellStyle.BackColor = e.CellStyle.BackColor
                args.CellStyle.ForeColor = e.CellStyle.ForeColor
                RaiseEvent FetchCellStyle(Me, args)
                e.CellStyle.BackColor = args.CellStyle.BackColor
                e.CellStyle.ForeColor = args.CellStyle.ForeColor
            End If
        End Sub
    End Class

End Namespace
