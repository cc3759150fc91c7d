' Holds an ordered list of DataColumn objects for Excel output, filled from a data source or by
' Add. Assigning DataSource records the source and, for a DataTable, DataView or DataRow array,
' appends each column of the underlying table. A C1TrueDBGrid is kept for callers to read through
' GetGrid, and adds no columns. The list then serves the indexer and the comma-text builders,
' which join table and column names or captions.
Imports C1.Win.C1TrueDBGrid

Namespace Common.Util
    ''' <summary>
    ''' Excel出力指定項目コレクション
    ''' </summary>
    Public Class XlsDataColumns
        ''' <summary>
        ''' Holds DataColumn objects in the order they were added; the indexer casts each item back
        ''' to DataColumn.
        ''' </summary>
        Protected Items As ArrayList

        ''' <summary>元データ</summary>
        Private mDataSource As Object                                       ' DataSource元マスタ(Originalの型) 

        Private mDataSourceTable As DataTable                               ' DataSource(DataTable)
        Private mDataSourceView As DataView                                 ' DataSource(DataView)
        Private mDataSourceRows As DataRow()                                ' DataSource(DataRowArry)
        Private mDataSourceTDBG As C1.Win.C1TrueDBGrid.C1TrueDBGrid         ' DataSource(C1TrueDBGrid)

        Public Sub New()
            Items = New ArrayList
        End Sub

        ''' <summary>
        ''' データソース(Dataset or MDI or View )
        ''' </summary>
        ''' <value>ST2TrueDBGride ,ST2Dataset,DataView</value>
        Public Overridable Property DataSource() As Object
            Get

                Dim oSource As Object
                oSource = Nothing

                ' Types are matched exactly with Is, so the getter returns the field that matches
                ' the stored source's own type, and Nothing for any other type.
                If mDataSource Is Nothing Then Return Nothing
                If mDataSource.GetType Is GetType(DataTable) Then
                    oSource = mDataSourceTable
                ElseIf mDataSource.GetType Is GetType(DataView) Then
                    oSource = mDataSourceView
                ElseIf mDataSource.GetType Is GetType(DataRow()) Then
                    oSource = mDataSourceRows
                ElseIf mDataSource.GetType Is GetType(C1TrueDBGrid) Then
                    oSource = mDataSourceTDBG
                Else
                End If


                Return oSource
            End Get
            Set(ByVal Value As Object)
                Try

                    Dim oSource As Object
                    '   ｿｰｽが設定されなかったら何もしない。
                    If Value Is Nothing Then Return
                    ' Stored before the type check, so a rejected value still replaces the earlier
                    ' source.
                    mDataSource = Value
                    If Value.GetType Is GetType(DataTable) Then
                        mDataSourceTable = (CType(Value, DataTable))
                        ' Columns are appended to the existing list, not put in its place, so
                        ' assigning twice adds each column twice.
                        For Each oSource In mDataSourceTable.Columns
                            Add(CType(oSource, DataColumn))
                        Next
                    ElseIf Value.GetType Is GetType(DataView) Then
                        mDataSourceView = (CType(Value, DataView))
                        For Each oSource In mDataSourceView.Table.Columns
                            Add(CType(oSource, DataColumn))
                        Next
                    ElseIf Value.GetType Is GetType(DataRow()) Then
                        mDataSourceRows = (CType(Value, DataRow()))
                        ' Reads columns from the last row's table; an empty array fails the index,
                        ' and the Catch handles that.
                        For Each oSource In mDataSourceRows(mDataSourceRows.Length - 1).Table.Columns
                            Add(CType(oSource, DataColumn))
                        Next
                    ElseIf Value.GetType Is GetType(C1TrueDBGrid) Then
                        mDataSourceTDBG = CType(Value, C1.Win.C1TrueDBGrid.C1TrueDBGrid)
                    Else

                        ' Any other type, including a subclass of those above, lands here. The
                        ' Catch shows it in a message box and does not pass it to the caller.
                        Throw New System.Exception("対象の引数の型が存在しません")
                    End If
                Catch ex As System.Exception
                    MessageBox.Show(ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)


                End Try
            End Set
        End Property

        Public Function SourceIsGrid() As Boolean
            ' Turns true once a grid is assigned and stays true, since assigning another source
            ' does not clear mDataSourceTDBG.
            Return Not IsNothing(mDataSourceTDBG)
        End Function

        Public Function GetGrid() As C1.Win.C1TrueDBGrid.C1TrueDBGrid
            Return mDataSourceTDBG
        End Function

        Default Public Property Columns(ByVal Index As Integer) As DataColumn
            Get
                Columns = CType(Items(Index), DataColumn)
                Return CType(Items(Index), DataColumn)
            End Get
            Set(ByVal Value As DataColumn)
                Items(Index) = CType(Value, DataColumn)
            End Set
        End Property

        '   項目数を返す
        Public Function Count() As Integer
            Count = Items.Count
            Return Items.Count
        End Function

        '   すべてのデータ項目を削除する
        Public Sub Clear()
            Items.Clear()
        End Sub

        '   指定項目を削除する
        Public Sub Remove(ByVal Obj As Object)

            ' ArrayList.Remove deletes only the first matching item and does nothing if the object
            ' is absent.
            Items.Remove(Obj)

        End Sub


        ''' <summary>
        ''' Joins "TableName.ColumnName" for each column with commas, then cuts the trailing comma.
        ''' With no columns sText stays Nothing and Substring throws.
        ''' </summary>
        Public Function CommaTextFromXlsDataColumns() As String


            Dim nIndex As Integer
            Dim sText As String
            With Me
                For nIndex = 0 To .Items.Count - 1
                    sText &= .Columns(nIndex).Table.TableName & "." & .Columns(nIndex).ColumnName & ","
                Next
            End With
            Return sText.Substring(0, sText.Length - 1)
        End Function

        ''' <summary>
        ''' Same as above but joins each column's Caption. It needs at least one column for the same
        ''' reason.
        ''' </summary>
        Public Function CommaTextFromCaptions() As String

            Dim nIndex As Integer
            Dim sText As String
            With Me
                For nIndex = 0 To .Items.Count - 1
                    sText &= .Columns(nIndex).Caption & ","
                Next
            End With
            Return sText.Substring(0, sText.Length - 1)

        End Function

        '   アイテム追加
        Public Sub Add(ByVal oItem As DataColumn)
            Items.Add(oItem)
        End Sub

        Public Sub Free()
            Finalize()
        End Sub

    End Class

End Namespace
