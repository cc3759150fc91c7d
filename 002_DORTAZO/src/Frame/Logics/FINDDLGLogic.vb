Imports DORTAZO.Database
Imports DORTAZO.IO
Imports DORTAZO.IO.IODef
Imports DORTAZO.Frame.Forms
Imports DORTAZO.Database.DatabaseDef


Namespace Frame.Logics
    Partial Public Class FINDDLGLogic
        Inherits DLGLogic

#Region "定数"
        ''' <summary>
        ''' SELECT_Str is searched for in BaseSQL, case-insensitively through ToUpper, to find where
        ''' the rank column goes; SELECT_DMY_Str is the exact prefix that BuildSQL gives every
        ''' executed query, and SQL_ExecutedWhere swaps it for SELECT COUNT(*).
        ''' </summary>
        Protected Const SELECT_Str As String = "SELECT"
        Protected Const SELECT_DMY_Str As String = "SELECT *"
        Protected Const N_COL_ROWNUMBER As Integer = 0
        ''' <summary>
        ''' Alias of the ROW_NUMBER column that ReplaceRankOrder adds; SetPageKeys reads it by this
        ''' name and the paging conditions filter on it.
        ''' </summary>
        Protected Const RANK_COL As String = "Rank"
        ''' <summary>
        ''' Page size copied into PagingRowCount by the constructor, so each query returns at most
        ''' 30 ranked rows.
        ''' </summary>
        Protected Const PAGING_ROWCOUTN As Integer = 30
#End Region

#Region "内部変数"
        ''' <summary>
        ''' Owning form; SpecialQuery, GroupingColumns and the loading check in ChangeToValue all
        ''' read through it.
        ''' </summary>
        Private mFrmLg As FINDDLGForm
        ''' <summary>
        ''' Cache written by the RowCount getter; it is recalculated on every read and never read
        ''' directly elsewhere.
        ''' </summary>
        Private mQueryRowCount As Long
        Private mTotalRowCount As Long
        Private mPagingRowCount As Integer
        Private mCurrentRow As Long
        Private mCurrentPage As Boolean             '現在のページ
        Private mSQL As String
        Private mBaseSQL As String '抽象クラスで実装するBaseSQL(実装クラス側で指定する)
        Private mSelectedRows As String
        Private mMoveToNext As Boolean
        Private mMoveToPrev As Boolean
        Private mMoveClickedCnt As Long      '次へ、前へ ボタンがクリックされた回数
        ''' <summary>
        ''' When true, FindLikeQuery builds the filter from the filled-in search fields; when false,
        ''' only from fields marked for every search.
        ''' </summary>
        Private mChangeToValue As Boolean
        Private mTableName As String

        ''' <summary>
        ''' Rank of the last row (Next) and the first row (Prev) of the page now shown, filled by
        ''' SetPageKeys and turned into Rank windows by MoveToNextQuery and MoveToPrevQuery.
        ''' </summary>
        Private mNextRankValue As Integer
        Private mPrevRankValue As Integer
        ''' <summary>
        ''' Extra condition text that BuildSQL appends after the Rank conditions; it is edited
        ''' through AdditionalQuery, AdditionalQueryRemoveTo and ClearAdditionalQuery.
        ''' </summary>
        Private mAddSQLBdr As New SQLBuilder


        Private mPrevKeyData As String      'EOFの場合前ページのレコードへアクセスするためのキー
        Private mNextKeyData As String
        ''' <summary>
        ''' View bound to the grid; ReturnValue indexes it with the grid's row number, so its order
        ''' is the order the grid shows.
        ''' </summary>
        Private mDtView As DataView
        ''' <summary>
        ''' Holds the value returned by getDataSet, which is the same DataSet object as dsObj.
        ''' </summary>
        Dim dsTmp As New DataSet
        Private dsTbl As DataTable
#End Region

#Region "変数"
        ''' <summary>
        ''' Adapter recreated for each query; SetPageKeys and GetFieldType execute its SelectCommand
        ''' again to read rows or schema.
        ''' </summary>
        Protected daObj As ST2DataAdapter
        Protected dsObj As DataSet
        ''' <summary>
        ''' Builds the paging SQL; it reads the search lists, paging flags and Rank values back
        ''' through its Owner reference.
        ''' </summary>
        Protected BuildSQL As BuildSQLLogic
        Public TDBGrid As New C1.Win.C1TrueDBGrid.C1TrueDBGrid          '検索結果
        Public oFieldList As FieldList
        Public oSortList As SortFieldList
        Public oFindList As FindFieldList
        Public oCtrlList As DisplayCtrlList

#End Region


#Region "コンストラクタ"
        Public Sub New(ByVal Owner As FINDDLGForm)
            MyBase.New()

            ' Set before anything else, because BuildSQL and the paging arithmetic all divide the
            ' data into pages of this size.
            PagingRowCount = PAGING_ROWCOUTN
            mFrmLg = Owner

            ' The four list references are taken once here; later code reads these fields, so
            ' replacing a list afterwards is not seen by the queries.
            oFieldList = Me.Fields              ' DBGridのFields
            oSortList = Me.SortFields           ' ソートフィールドリスト
            oFindList = Me.FindFields           ' 検索時のフィールド
            oCtrlList = Me.CtrlList             ' 検索フォームに表示するコントロールリスト
            ' Created last because it keeps Me; the BaseSQL setter dereferences BuildSQL, so
            ' BaseSQL cannot be assigned before this line runs.
            BuildSQL = New BuildSQLLogic(Me)
        End Sub

#End Region

#Region "プロパティー"
        '前へ、次へ移動で使用
        Protected Property NextRankValue() As Integer
            Get
                ' Rank of the last row on the current page; MoveToNextQuery starts the next window
                ' just above it.
                Return mNextRankValue
            End Get
            Set(ByVal Value As Integer)
                mNextRankValue = Value
            End Set
        End Property
        Protected Property PrevRankValue() As Integer
            Get
                ' Rank of the first row on the current page; MoveToPrevQuery ends the previous
                ' window just below it.
                Return mPrevRankValue
            End Get
            Set(ByVal Value As Integer)
                mPrevRankValue = Value
            End Set
        End Property

        'View上のデータを取得するためのクエリー
        Public Property BaseSQL() As String
            Get
                ' Query for the view's data; it must contain SELECT, because ReplaceRankOrder
                ' inserts the Rank column right after that word.
                Return mBaseSQL
            End Get
            Set(ByVal Value As String)
                ' Also copied into BuildSQL, which is the copy that queries are actually built
                ' from.
                mBaseSQL = Value
                BuildSQL.BaseSQL = mBaseSQL
            End Set
        End Property

        'ページング中の現在レコード
        Public Property CurrentRow() As Long
            Get
                ' Absolute row number across pages, not the position inside the page.
                Return mCurrentRow
            End Get
            Set(ByVal Value As Long)
                ' Adds the offset of the pages already passed, e.g. with MoveClickedCnt 2 and 30
                ' rows per page, setting 1 stores 61.
                mCurrentRow = (MoveClickedCnt * PagingRowCount) + Value
            End Set
        End Property

        '表示されたレコードの数
        Public ReadOnly Property RowCount() As Long
            Get
                ' Counted from dsObj's first table each time; 0 before any query has run.
                If dsObj Is Nothing Then
                    mQueryRowCount = 0
                Else
                    mQueryRowCount = dsObj.Tables(0).Rows.Count
                End If

                Return mQueryRowCount
            End Get
        End Property

        'チェックされたレコード
        Public ReadOnly Property SelectedRows() As String
            Get
                ' Nothing in this class assigns the backing field, so it stays Nothing unless set
                ' elsewhere.
                Return mSelectedRows
            End Get
        End Property

        '検索結果のページングを使うのかを設定
        Public Property ChangeToValue() As Boolean
            Get
                ' While the form reports it is loading, this is true whatever was stored, so the
                ' first search uses the filled-in fields.
                If mFrmLg.CheckLoadingForm() Then
                    Return True
                Else
                    Return mChangeToValue
                End If
            End Get
            Set(ByVal value As Boolean)
                ' Any assignment restarts paging: the move count, both Rank keys and the current
                ' row go back to zero.
                mChangeToValue = value
                mMoveClickedCnt = 0
                NextRankValue = 0
                PrevRankValue = 0
                ResetCurrentRow()
                ' True clears both move flags, so BuildSQL adds "Rank <= PagingRowCount"; false
                ' sets MoveToNext with NextRankValue 0, giving "Rank > 0 AND Rank <=30", which
                ' selects the same first page.
                If mChangeToValue Then
                    mMoveToNext = False
                    mMoveToPrev = False
                Else
                    mMoveToNext = True
                    mMoveToPrev = False
                End If
            End Set
        End Property
        '次へ移動するのかを設定
        Public Property MoveToNext() As Boolean
            Get
                ' When true, BuildSQL selects the page after NextRankValue.
                Return mMoveToNext
            End Get
            Set(ByVal value As Boolean)
                ' The two move flags are always set as opposites, so setting either one leaves
                ' exactly one of them true; CurrentPage records the direction.
                mMoveToNext = value
                mMoveToPrev = Not value
                CurrentPage = True
            End Set
        End Property

        '前へ移動するのかを設定
        Public Property MoveToPrev() As Boolean
            Get
                ' When true, BuildSQL selects the page before PrevRankValue.
                Return mMoveToPrev
            End Get
            Set(ByVal value As Boolean)
                ' Mirrors the MoveToNext setter, with CurrentPage set False.
                mMoveToPrev = value
                mMoveToNext = Not value
                CurrentPage = False
            End Set
        End Property

        Public Property TargetDBGrid() As C1.Win.C1TrueDBGrid.C1TrueDBGrid
            Get
                ' Returns the TDBGrid field itself; ExecSQL binds results to whichever grid this
                ' field holds at that moment.
                Return TDBGrid
            End Get
            Set(ByVal value As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
                TDBGrid = value
            End Set
        End Property

        '検索クエリーを実施するテーブル
        Public Property TableName() As String
            Get
                ' Table counted by TotalRowCount; it is separate from BaseSQL, so both must
                ' describe the same rows for the page counter to make sense.
                Return mTableName
            End Get
            Set(ByVal value As String)
                mTableName = value
            End Set
        End Property

        'EOF時に前ページを呼び出すための条件
        Public Property PrevKeyData() As String
            Get
                ' Stored only; the paging SQL in this class uses the Rank values instead.
                Return mPrevKeyData
            End Get
            Set(ByVal Value As String)
                mPrevKeyData = Value
            End Set
        End Property

        '次ページを呼ぶための条件
        Public Property NextKeyData() As String
            Get
                Return mNextKeyData
            End Get
            Set(ByVal Value As String)
                mNextKeyData = Value
            End Set
        End Property

        '特別な条件
        Public Property SpecialQuery() As String
            Get
                ' Kept on the form; FindLikeQuery puts it at the very start of the filter in both
                ' of its branches.
                Return mFrmLg.SpecialQuery
            End Get
            Set(ByVal value As String)
                mFrmLg.SpecialQuery = value
            End Set
        End Property

        Public Property GroupingColumns() As String
            Get
                ' Kept on the form; when not blank, BuildSQL appends it as GROUP BY at the end of
                ' the outer query.
                Return mFrmLg.GroupingColumns
            End Get
            Set(ByVal value As String)
                mFrmLg.GroupingColumns = value
            End Set
        End Property

#End Region


#Region "メソッド"
#Region "プライベートメソッド"
        Private Function CreateDataTable(ByRef Tbl As DataTable, ByRef ds As DataSet) As Boolean
            ' Returns False and leaves Tbl unchanged when ds has no tables; otherwise Tbl ends up
            ' as ds's first table itself.
            CreateDataTable = False

            If ds.Tables.Count <= 0 Then
                Exit Function
            End If
            Tbl = Nothing

            Tbl = New DataTable
            Tbl = ds.Tables(0)
            CreateDataTable = True
            Exit Function
        End Function

        Private Sub ClearGridTitleCaption(ByRef TDBG As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
            ' Blanks every caption so that columns hidden later keep no old title;
            ' SetGridColName_JP then titles only the visible ones.
            With TDBG
                For nI As Integer = 0 To .Columns.Count - 1
                    .Columns(nI).Caption = ""
                Next nI
            End With
        End Sub

        Private Function IsFindMode() As Boolean
            ' True as soon as one find-key field has non-empty Data; false when there are no key
            ' fields or all of them are empty.
            Dim nI As Integer
            Dim sTmp As String
            Dim bRet As Boolean
            For nI = 0 To oFieldList.Items.Count - 1
                If oFieldList.IsFindKeys(nI) Then
                    sTmp = oFieldList.Fields(nI).Data
                    If sTmp = "" Then
                        bRet = False
                    Else
                        bRet = True
                        Exit For
                    End If
                End If
            Next nI

            Return bRet
        End Function

        Private Function getDataSet(ByVal sSQL As String) As DataSet
            ' Opens the connection if needed, then rebuilds the adapter and the dataset; each
            ' helper shows its own message box, so a failure returns only Nothing here.
            If IsDBConnected(DB) = False Then
                DB.CnOpen()
            End If

            If Me.InitializeDataAdapter(sSQL) = False Then
                Return Nothing
            End If
            If Me.InitializeDataset(daObj) = False Then
                Return Nothing
            End If

            If dsObj Is Nothing Then
                Return Nothing
            End If
            ' The caller receives dsObj itself, so the field and the result are one object.
            getDataSet = dsObj
        End Function

        Private Function IsDBConnected(ByVal oDB As ST2DBAccess) As Boolean
            ' A Nothing connection counts as not connected; only the Open state counts as
            ' connected.
            If oDB.Conn Is Nothing Then
                Return False
            Else
                If oDB.Conn.State = ConnectionState.Open Then
                    Return True
                Else
                    Return False
                End If
            End If
        End Function

        Private Function InitializeDataAdapter(ByVal sSQL As String) As Boolean
            Dim ex As System.Exception

            Try
                ' The previous adapter is disposed before it is replaced, so at most one adapter
                ' is held at a time.
                If daObj IsNot Nothing Then
                    daObj.Dispose()
                End If
                daObj = DB.CreateDataAdapter(sSQL)
            Catch ex
                MsgBox(ex.Message, vbCritical, "データ処理例外")
                Return False
            End Try

            Return True
        End Function

        Private Function InitializeDataset(ByRef da As ST2DataAdapter) As Boolean
            Dim ex As System.Exception

            Try
                ' A fresh DataSet for every fill, so rows from earlier queries are never merged
                ' into the new result.
                dsObj = Nothing
                dsObj = New DataSet()
                DB.Fill(dsObj, da)
            Catch ex
                MsgBox(ex.Message)
                Return False
            End Try

            Return True
        End Function

        Private Function GetGridSortString() As String
            Dim sOut As String
            sOut = ""
            Dim nI As Integer

            ' Joins each sort field's Data with ", " and then cuts the last separator, e.g. "CODE,
            ' NAME, " becomes "CODE, NAME"; with no sort fields the result is "".
            For nI = 0 To oSortList.Count - 1
                ' カラム名にカンマを付加
                sOut &= oSortList(nI).Data & ", "
            Next nI

            If sOut.Length > 0 Then
                sOut = sOut.Substring(0, sOut.Length - 2)
            End If

            Return sOut
        End Function

        Private Sub LinkDBGridInDataSet(ByRef TDBG As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal oTbl As DataTable)
            ' The view is built over dsTbl and sorted by the same columns that GetOrderQuery uses
            ' for Rank, so the grid order follows the rank order.
            mDtView = Nothing
            mDtView = New DataView(dsTbl)
            mDtView.Sort = GetGridSortString()

            TDBG.DataSource = mDtView

            ' Order matters: captions are cleared, SetDisplayFields then decides which columns are
            ' visible, and SetGridColName_JP titles only the visible ones, so reordering these
            ' calls mislabels the columns.
            ClearGridTitleCaption(TDBG)

            SetDisplayFields(TDBGrid)

            'DBGrid上のフィールド名を設定できないため、グリッドのキャプションを利用する。
            SetGridColName_JP(TDBGrid)
        End Sub

        Private Function RecordCount(ByVal bMoveToNext As Boolean) As Long
            Dim sSQL, sColValue As String
            Dim Dr As System.Data.IDataReader
            Dim nCnt As Long

            ' Counts the rows that the last executed paging query returns, i.e. the rows on the
            ' current page, by running the COUNT(*) form of that query.
            Try

                sSQL = BuildSQL.SQL_ExecutedWhere

                If IsDBConnected(DB) = False Then
                    DB.CnOpen()
                End If
                Dr = DB.ExecuteReader(DB.CreateCommand(sSQL), CommandBehavior.Default)
                ' The count query yields a single row; a NULL in it makes the function return 0,
                ' and Finally still runs.
                Dr.Read()

                If Dr.IsDBNull(0) Then
                    Exit Function
                End If
                nCnt = Dr.GetValue(0)

                System.Diagnostics.Debug.WriteLine("実行したSQLのRowCountを取得: " & nCnt.ToString())
                System.Diagnostics.Debug.WriteLine(sSQL)

            Finally
                Dr.Close()
                Dr = Nothing
                ' The connection is closed and DB.Conn cleared, so the next IsDBConnected returns
                ' False and the next caller opens it again.
                If IsDBConnected(DB) = True Then
                    DB.CnClose()
                    DB.Conn = Nothing
                End If
            End Try

            Return nCnt
        End Function

        Private Sub SetGridColName_JP(ByRef TDBG As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
            Dim oDispCol As C1.Win.C1TrueDBGrid.C1DisplayColumn
            Dim nColCount As Integer
            nColCount = 0

            ' Visible grid columns take the field names in field-list order, e.g. grid columns A
            ' (hidden), B and C take Fields(0).ColName and Fields(1).ColName; this relies on the
            ' visible columns lining up with oFieldList.
            For nI As Integer = 0 To TDBG.Columns.Count - 1
                oDispCol = TDBG.Splits(TDBG.SplitIndex).DisplayColumns(nI)
                If oDispCol.Visible = True Then
                    '日本語名称を設定
                    TDBG.Columns(nI).Caption = oFieldList.Fields(nColCount).ColName
                    nColCount += 1
                End If
            Next nI
        End Sub


        Private Sub SetDisplayFields(ByRef TDBG As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
            Dim bIsVisible As Boolean
            Dim oDispCol As C1.Win.C1TrueDBGrid.C1DisplayColumn

            ' A grid column stays visible only if some field's FieldName equals its DataField;
            ' each miss resets the flag, so it ends True only after a match, and an empty field
            ' list hides every column.
            For nGrid As Integer = 0 To TDBG.Columns.Count - 1
                For nField As Integer = 0 To oFieldList.Count - 1
                    'グリッドの列が使用する列と一致する場合、この列を表示対象とする
                    If oFieldList.Fields(nField).FieldName = TDBG.Columns(nGrid).DataField Then
                        bIsVisible = True
                        Exit For
                    End If
                    bIsVisible = False
                Next
                oDispCol = TDBG.Splits(TDBG.SplitIndex).DisplayColumns(nGrid)
                oDispCol.Visible = bIsVisible
            Next
        End Sub

#End Region

        Protected Overrides Function TotalRowCount() As Long
            Dim sSQL As String
            Dim Drd As IDataReader
            ' Counts all rows of TableName; when ChangeToValue is true and a filter exists, only
            ' the filter is added, not the Rank window, so the result covers all pages.
            sSQL = "SELECT COUNT(*) FROM " & Me.TableName

            Try
                If IsDBConnected(DB) = False Then
                    DB.CnOpen()
                End If

                If ChangeToValue Then
                    ' SQL_RowCountWhere is Nothing when FindLikeQuery produced no filter, and it
                    ' comes from the last BuildSQL call, so BuildSQL must run before this.
                    If BuildSQL.SQL_RowCountWhere Is Nothing = False Then
                        sSQL &= " WHERE " & BuildSQL.SQL_RowCountWhere
                    End If
                End If

                Drd = DB.ExecuteReader(DB.CreateCommand(sSQL), CommandBehavior.Default)
                Drd.Read()

                If Drd.IsDBNull(0) Then
                    Exit Function
                End If
                ' The result is also kept in mTotalRowCount; a NULL count returns 0 and leaves
                ' that field as it was.
                mTotalRowCount = Drd.GetValue(0)
                System.Diagnostics.Debug.WriteLine("総レコード数取得: " & mTotalRowCount.ToString())
                System.Diagnostics.Debug.WriteLine(sSQL)
            Finally
                Drd.Close()
                Drd = Nothing
                If IsDBConnected(DB) = True Then
                    DB.CnClose()
                    DB.Conn = Nothing
                End If
            End Try

            Return mTotalRowCount
        End Function

        Protected Function GetFieldType(ByVal sFieldName As String) As Type
            Dim Dr As IDataReader
            ' Runs the whole select again only to read one column's type, so daObj must already
            ' hold a query built by ExecSQL.
            Dr = daObj.SelectCommand.ExecuteReader(CommandBehavior.Default)
            Try
                Return Dr.GetFieldType(Dr.GetOrdinal(sFieldName))
            Finally
                Dr.Close()
                Dr = Nothing
            End Try
        End Function

        Protected Function GetFieldType(ByVal nFieldIndex As Integer) As Type
            Dim Dr As IDataReader
            ' Same as the name-based overload, but with a column position.
            Dr = daObj.SelectCommand.ExecuteReader(CommandBehavior.Default)
            Try
                Return Dr.GetFieldType(nFieldIndex)
            Finally
                Dr.Close()
                Dr = Nothing
            End Try
        End Function

        Public Function IsPageEof() As Boolean

            Dim nRecCnt As Long
            ' Rows on the current page according to the database.
            nRecCnt = RecordCount(True)

            ' End of data when the page holds fewer rows than a full page, e.g. 15 of 30, or when
            ' the whole table is exactly one page.
            If nRecCnt < PagingRowCount Or TotalRowCount() = PagingRowCount Then
                Return True
            End If

            ' Otherwise compares the rows passed plus those shown with the total, e.g. 2 clicks of
            ' 30 plus 15 shown is 75, which reaches a total of 75, so this is the last page; each
            ' TotalRowCount call queries the database again.
            If MoveClickedCnt * PagingRowCount + RowCount >= TotalRowCount() Then
                Return True
            Else
                Return False
            End If

        End Function

        Public Function IsPageBof() As Boolean
            ' The first page is the one reached after no move clicks.
            If MoveClickedCnt <= 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        '検索開始行を初期化(New Find時に使用)
        Public Sub ResetCurrentRow()
            ' Also clears the move count, so the next CurrentRow assignment adds no page offset.
            mCurrentRow = 0
            MoveClickedCnt = 0
        End Sub

        '前へ、次へ動作時使用するRank列の最初と最後の値を保持
        Public Sub SetPageKeys()
            Dim Dr As IDataReader
            Dim ArrLen As Integer
            Dim nOrdinalOfRankCol As Integer


            ' Reads the page again in query order: the first row's Rank goes to PrevRankValue and
            ' the row at position RowCount-1 goes to NextRankValue, e.g. ranks 31 to 60 give 31
            ' and 60, and with one row both keys get that row's Rank; RowCount reads dsObj, so the
            ' dataset must be filled first.
            Dr = daObj.SelectCommand.ExecuteReader(CommandBehavior.Default)
            Try
                ArrLen = 0
                While Dr.Read
                    ' A NULL first column stops reading and leaves any key not yet read at its old
                    ' value.
                    If Dr.IsDBNull(0) Then
                        Exit Sub
                    End If

                    If ArrLen = 0 Then
                        Try
                            nOrdinalOfRankCol = Dr.GetOrdinal(RANK_COL)
                            PrevRankValue = Dr.GetValue(nOrdinalOfRankCol)
                        Catch ex As System.Exception
                            MsgBox(ex.Message, vbCritical)
                            Exit Sub
                        End Try
                    End If

                    If ArrLen = Me.RowCount - 1 Then
                        Try
                            nOrdinalOfRankCol = Dr.GetOrdinal(RANK_COL)
                            NextRankValue = Dr.GetValue(nOrdinalOfRankCol)
                        Catch ex As System.Exception
                            MsgBox(ex.Message, vbCritical)
                            Exit Sub
                        End Try
                    End If
                    ArrLen = ArrLen + 1
                End While

            Finally
                Dr.Close()
            End Try
        End Sub


        '非同期でフォームのテキストボックスに値を返したい場合、レコードにアクセスした結果を使う
        Public Function ReturnValue() As DataRow
            Dim nI As Integer
            Dim oRow As DataRow
            ' Row of the view at the grid's current row index, which matches because the grid is
            ' bound to mDtView.
            oRow = mDtView(TDBGrid.Row).Row

            System.Diagnostics.Debug.WriteLine("---------- Debug ->ReturnValue for Show the DataRow in All Data  ----------")
            For nI = 0 To oRow.Table.Columns.Count - 1
                ' Writes each column name (through the index overload) and value to the debug
                ' output.
                System.Diagnostics.Debug.WriteLine(ReturnValue(nI).ColumnName & ":" & oRow.ItemArray(nI) & vbCrLf)
            Next
            Return oRow
        End Function

        'カラム番号で取得
        Public Function ReturnValue(ByVal Index As Integer) As DataColumn
            ' Both overloads return column metadata from the view's table, not a value from a row.
            Return mDtView.Table.Columns(Index)
        End Function
        '項目名称で取得
        Public Function ReturnValue(ByVal sFieldName As String) As DataColumn
            Return mDtView.Table.Columns(sFieldName)
        End Function

        '現在の行とすべての行を返す
        Public Function PageCounter() As String
            ' Absolute current row over the total, e.g. " 31/75"; the total is queried from the
            ' database on every call.
            Return " " & CurrentRow & "/" & TotalRowCount()
        End Function

        Public Sub AdditionalQuery(ByVal sSQL As String)
            ' The line is stored with a trailing CRLF and later appended after the Rank
            ' conditions, whose last AND joins it to the text before it.
            mAddSQLBdr.AddLine(sSQL)
        End Sub

        Public Sub AdditionalQueryRemoveTo(ByVal sSQL As String)
            ' Removes the first stored line that equals sSQL; nothing changes when no line
            ' matches.
            mAddSQLBdr.Remove(sSQL)
        End Sub

        Public Sub AdditionalQueryRemoveTo(ByVal nIndex As Integer)
            ' Removes the line at that zero-based position among the stored lines.
            mAddSQLBdr.Remove(nIndex)
        End Sub

        Public Sub ClearAdditionalQuery()
            mAddSQLBdr.Clear()
        End Sub

        '検索
        Public Function ExecSQL() As Boolean
            Dim sSQL As String
            Try
                ' Order matters: BuildSQL reads the paging flags, SetPageKeys needs the new
                ' adapter and RowCount, the grid is bound to the new table, and the total is then
                ' refreshed; Finally closes the connection even on success.
                If IsDBConnected(DB) = False Then
                    Call DB.CnOpen()
                End If
                '削除
                If dsTmp IsNot Nothing Then
                    ' dsTmp is the previous query's DataSet, the one the grid's view is built on,
                    ' so its rows disappear from the grid until the new table is bound below.
                    dsTmp.Clear()
                    dsTmp = Nothing
                End If

                sSQL = BuildSQL.BuildSQL()

                dsTmp = getDataSet(sSQL)
                If dsTmp Is Nothing Then
                    MsgBox("データセットの初期化失敗", vbCritical)
                    Return False
                End If
                SetPageKeys()

                CreateDataTable(dsTbl, dsObj)
                LinkDBGridInDataSet(TDBGrid, dsTbl)

                ' The result is kept in mTotalRowCount for later use.
                TotalRowCount()

                If RowCount > 0 Then
                    ' Goes through the CurrentRow setter, so after one move of 30 rows the stored
                    ' value becomes 31; any exception is shown in a message box and the function
                    ' returns False.
                    CurrentRow = 1 ' 現在の行を設定
                Else
                    CurrentRow = 0
                End If
                Return True
            Catch ex As System.Exception
                MsgBox(ex.Message)
            Finally
                If Not DB.Conn Is Nothing Then
                    DB.CnClose()
                    DB.Conn = Nothing
                End If
            End Try

        End Function

#End Region

        ''' <summary>
        ''' Builds the paging query in parts: the filter goes inside a derived table, and the Rank
        ''' window goes in the outer WHERE; it reads all search and paging state through Owner.
        ''' </summary>
        Protected Class BuildSQLLogic
            'Owner　を親クラスに指定して　それを引続きすることでより強固なオブジェクト指向を可能にる
            Protected Owner As FINDDLGLogic
            ''' <summary>
            ''' Outer clause: "WHERE" followed by the Rank window, any added text and any GROUP BY.
            ''' </summary>
            Private mSQL_Where As String
            ''' <summary>
            ''' The filter with its WHERE, placed inside the derived table.
            ''' </summary>
            Private mSQL_InLineWhere As String
            ''' <summary>
            ''' The same filter without WHERE for TotalRowCount, or Nothing when there is no filter.
            ''' </summary>
            Private mSQL_RowCountWhere As String
            ''' <summary>
            ''' The full query from the last BuildSQL call, later rewritten into a COUNT query by
            ''' SQL_ExecutedWhere.
            ''' </summary>
            Private mSQL_ExecutedWhere As String
            Private mBaseSQL As String
            Private mSQL As String


            Public Sub New(ByVal ThisOwner As FINDDLGLogic)
                Owner = ThisOwner
            End Sub

            Public Property BaseSQL() As String
                Get
                    ' Set through the owner's BaseSQL setter.
                    Return mBaseSQL
                End Get
                Set(ByVal Value As String)
                    mBaseSQL = Value
                End Set
            End Property

            Public ReadOnly Property SQL() As String
                Get
                    ' Last query returned by BuildSQL, kept for inspection.
                    Return mSQL
                End Get
            End Property


            'グラフ用のSQLの条件を作成
            Public Function SQL_Where() As String
                Return mSQL_Where
            End Function

            'グラフ用のSQLの条件を作成　 SELECT COUNT(*) まで 取得
            Public Function SQL_ExecutedWhere() As String
                Dim sTarget As String
                Dim nIndex As Integer
                ' Replaces the first "SELECT *", which is the outer query's prefix at position 0,
                ' e.g. "SELECT *\r\nFROM (...) DMY\r\nWHERE Rank <= 30" becomes "SELECT COUNT(*)
                ' \r\nFROM (...) DMY\r\nWHERE Rank <= 30"; BuildSQL must have run first.
                sTarget = mSQL_ExecutedWhere

                nIndex = sTarget.IndexOf(SELECT_DMY_Str, 0)
                sTarget = sTarget.Remove(nIndex, SELECT_DMY_Str.Length)
                sTarget = "SELECT COUNT(*) " & sTarget

                Return sTarget
            End Function


            'グラフ用のSQLの条件を作成
            Public Function SQL_Where(ByVal IsExtraction As Boolean) As String
                If IsExtraction = False Then
                    Exit Function
                End If

                mSQL_Where = ""
                '条件を設定
                mSQL_Where &= ""
                SQL_Where = mSQL_Where
            End Function

            Public Function SQL_InLineWhere() As String
                Return mSQL_InLineWhere

            End Function

            Public Function SQL_RowCountWhere() As String
                Return mSQL_RowCountWhere
            End Function

            '条件文の先頭の ｢OR｣・｢AND｣ を末尾に移す
            Private Function ResetJointStr(ByVal s As String) As String

                ' Trims first, which also removes the CRLF that callers append, and then moves a
                ' leading OR or AND word to the end so every piece ends with its joiner, e.g. "AND
                ' A = 1" becomes " A = 1 AND " and "A = 1 OR" becomes "A = 1 OR ".
                s = s.Trim
                Dim ic As System.Text.RegularExpressions.RegexOptions = System.Text.RegularExpressions.RegexOptions.IgnoreCase

                '先頭のOR、AND（語として）を末尾へ移す
                If System.Text.RegularExpressions.Regex.IsMatch(s, "^OR\b", ic) Then
                    s = s.Remove(0, 2)
                    s &= " OR"
                ElseIf System.Text.RegularExpressions.Regex.IsMatch(s, "^AND\b", ic) Then
                    s = s.Remove(0, 3)
                    s &= " AND"
                End If

                ' The trailing joiner is re-added with a trailing space so that the next piece
                ' added does not run into it.
                If System.Text.RegularExpressions.Regex.IsMatch(s, "\bOR$", ic) Then
                    s = s.Remove(s.Length - 2, 2)
                    s &= "OR "
                ElseIf System.Text.RegularExpressions.Regex.IsMatch(s, "\bAND$", ic) Then
                    s = s.Remove(s.Length - 3, 3)
                    s &= "AND "
                End If
                Return s
            End Function

            '条件文の最後が ｢OR｣  もしくは ｢AND｣ で終わっている場合 ﾄﾘﾑする
            Private Function RemoveJointStr(ByVal s As String) As String
                s = s.ToUpper.Trim

                '先頭のOR、ANDを削除
                If s.IndexOf("OR") = 0 Then
                    s = s.Remove(0, 2)
                ElseIf s.IndexOf("AND") = 0 Then
                    s = s.Remove(0, 3)
                End If

                '末尾のOR、ANDを削除
                If s.LastIndexOf("OR") = s.Length - 2 Then
                    s = s.Remove(s.Length - 2, 2)
                ElseIf s.LastIndexOf("AND") = s.Length - 3 Then
                    s = s.Remove(s.Length - 3, 3)
                End If

                Return s
            End Function

            Private Function FindLikeQuery() As String
                Dim sStr As String
                Dim nI As Integer
                FindLikeQuery = ""
                Dim bIsChanged As Boolean
                bIsChanged = False
                Dim sCtrlStr As String

                sCtrlStr = ""
                ' The form's special condition always comes first in the filter.
                sCtrlStr &= Owner.SpecialQuery


                If Owner.ChangeToValue Then
                    '前へ　次への動作時はComboBoxをデフォルトに戻す
                    For nI = 0 To Owner.oFindList.Count - 1
                        If Owner.oFindList(nI).Data <> "" Then
                            ' Text-box controls use the field's own condition value; the other
                            ' control kinds supply their SQLCode.
                            If Owner.oCtrlList.Items(nI).ItmeControl.GetType.BaseType Is GetType(DORTAZO.Common.Controls.Base.ST2TextBox) Then
                                sStr = Owner.oFindList(nI).GetConditionValue & vbCrLf
                            Else
                                If Owner.oCtrlList(nI).GetType Is GetType(DORTAZO.Common.Controls.Additional.ST2DlgCheck) Then
                                    sStr = DirectCast(Owner.oCtrlList(nI), DORTAZO.Common.Controls.Additional.ST2DlgCheck).SQLCode & vbCrLf
                                End If
                                If Owner.oCtrlList(nI).GetType Is GetType(DORTAZO.Common.Controls.Additional.ST2DlgRadio) Then
                                    sStr = DirectCast(Owner.oCtrlList(nI), DORTAZO.Common.Controls.Additional.ST2DlgRadio).SQLCode & vbCrLf
                                End If
                                If Owner.oCtrlList(nI).GetType Is GetType(DORTAZO.Common.Controls.Additional.ST2DlgCombo) Then
                                    sStr = DirectCast(Owner.oCtrlList(nI), DORTAZO.Common.Controls.Additional.ST2DlgCombo).SQLCode & vbCrLf
                                    ' After a combo or list is read, it is set back to its
                                    ' DefaultIndex.
                                    DirectCast(Owner.oCtrlList(nI), DORTAZO.Common.Controls.Additional.ST2DlgCombo).SelectedIndex = DirectCast(Owner.oCtrlList(nI), DORTAZO.Common.Controls.Additional.ST2DlgCombo).DefaultIndex
                                End If

                                If Owner.oCtrlList(nI).GetType Is GetType(DORTAZO.Common.Controls.Additional.ST2DlgList) Then
                                    sStr = DirectCast(Owner.oCtrlList(nI), DORTAZO.Common.Controls.Additional.ST2DlgList).SQLCode & vbCrLf
                                    DirectCast(Owner.oCtrlList(nI), DORTAZO.Common.Controls.Additional.ST2DlgList).SelectedIndex = DirectCast(Owner.oCtrlList(nI), DORTAZO.Common.Controls.Additional.ST2DlgList).DefaultIndex
                                End If

                            End If
                            sCtrlStr &= ResetJointStr(sStr)
                        End If
                    Next
                    '末尾の結合子（AND/OR）を除く
                    sCtrlStr = System.Text.RegularExpressions.Regex.Replace(sCtrlStr, "\s*\b(AND|OR)\s*$", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                    ' A blank filter returns "", and BuildSQL then adds no inner WHERE.
                    If sCtrlStr.Trim = "" Then Exit Function
                    FindLikeQuery = sCtrlStr

                Else
                    '前へ、次への動作をしない場合はすべてのデフォルトプロパティーを取得する
                    For nI = 0 To Owner.oFindList.Count - 1
                        '条件設定されていないコントロールは除いて条件文作成
                        If Owner.oFindList(nI).IsUseForEveryTime Then
                            If Owner.oCtrlList(nI).GetType Is GetType(DORTAZO.Common.Controls.Additional.ST2DlgCheck) Then
                                sStr = CType(Owner.oCtrlList(nI), DORTAZO.Common.Controls.Additional.ST2DlgCheck).SQLCode & vbCrLf
                            End If
                            If Owner.oCtrlList(nI).GetType Is GetType(DORTAZO.Common.Controls.Additional.ST2DlgRadio) Then
                                sStr = CType(Owner.oCtrlList(nI), DORTAZO.Common.Controls.Additional.ST2DlgRadio).SQLCode & vbCrLf
                            End If
                            If Owner.oCtrlList(nI).GetType Is GetType(DORTAZO.Common.Controls.Additional.ST2DlgCombo) Then
                                sStr = CType(Owner.oCtrlList(nI), DORTAZO.Common.Controls.Additional.ST2DlgCombo).SQLCode & vbCrLf
                            End If

                            If Owner.oCtrlList(nI).GetType Is GetType(DORTAZO.Common.Controls.Additional.ST2DlgList) Then
                                sStr = CType(Owner.oCtrlList(nI), DORTAZO.Common.Controls.Additional.ST2DlgList).SQLCode & vbCrLf
                            End If

                            sCtrlStr &= ResetJointStr(sStr)
                        End If
                    Next
                    '末尾の結合子（AND/OR）を除く
                    sCtrlStr = System.Text.RegularExpressions.Regex.Replace(sCtrlStr, "\s*\b(AND|OR)\s*$", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                    If sCtrlStr.Trim = "" Then Exit Function
                    FindLikeQuery = sCtrlStr
                End If
            End Function

            Private Function MoveToNextQuery() As String
                Dim bIsChanged As Boolean
                bIsChanged = False
                Dim sCtrlStr As String

                sCtrlStr = ""
                ' Window just after the current page, e.g. NextRankValue 60 and 30 rows give "Rank
                ' > 60 AND Rank <=90"; the setters never leave both move flags true, so at most
                ' one window is produced.
                If Owner.MoveToNext Then
                    sCtrlStr &= "Rank > " & Owner.NextRankValue.ToString
                    sCtrlStr &= " AND Rank <=" & Owner.NextRankValue + Owner.PagingRowCount

                    MoveToNextQuery = sCtrlStr
                    bIsChanged = True
                Else
                    MoveToNextQuery = ""
                End If
            End Function

            Private Function MoveToPrevQuery() As String
                Dim bIsChanged As Boolean
                bIsChanged = False
                Dim sCtrlStr As String

                sCtrlStr = ""
                ' Window just before the current page, e.g. PrevRankValue 31 and 30 rows give
                ' "Rank >= 1 AND Rank <31".
                If Owner.MoveToPrev Then
                    '前のランク番号を取得
                    sCtrlStr &= "Rank >= " & CStr(Owner.PrevRankValue - Owner.PagingRowCount).ToString
                    sCtrlStr &= " AND Rank <" & Owner.PrevRankValue.ToString

                    MoveToPrevQuery = sCtrlStr
                    bIsChanged = True
                Else
                    MoveToPrevQuery = ""
                End If

            End Function

            Private Function AdditionalQuery() As String
                Dim sCtrlStr As String
                sCtrlStr = ""

                'プロパティーで追加されているSQLを取得
                If Owner.mAddSQLBdr.ToString <> "" Then
                    sCtrlStr &= Owner.mAddSQLBdr.ToString
                    AdditionalQuery = sCtrlStr
                Else
                    AdditionalQuery = ""
                End If
            End Function

            Private Function ControlRowsQuery() As String
                Return " RowNum <= " & Owner.PagingRowCount & vbTab
            End Function

            Private Function GetOrderQuery() As String
                Dim nI As Integer
                Dim sOrder As String
                sOrder = ""
                Dim sRet As String

                ' With no sort fields sRet stays Nothing, which VB's = treats as equal to "", so
                ' "" is returned.
                For nI = 0 To Owner.oSortList.Count - 1
                    ' カラム名にカンマを付加
                    sRet &= Owner.oSortList(nI).Data & ", "
                Next nI

                If sRet = "" Then
                    Return sOrder
                Else
                    ' Same joining as GetGridSortString, e.g. "CODE, NAME" gives " ORDER BY CODE,
                    ' NAME" plus a tab, so ranks and the grid view sort on the same columns.
                    sRet = sRet.Substring(0, sRet.Length - 2)
                    sOrder = " ORDER BY " & sRet & vbTab
                End If
                Return sOrder

            End Function


            'Select文の直後にROW_NUMBER()をOver(Partition By 0 ...として追記する
            Private Function ReplaceRankOrder(ByVal sBase As String) As String
                Dim nI As Integer
                ReplaceRankOrder = ""
                Dim s As String
                s = sBase
                ' Inserts the Rank column right after the first SELECT, e.g. "SELECT A FROM T"
                ' becomes "SELECT ROW_NUMBER() Over(Partition By 0  ORDER BY A\t )  Rank,  A FROM
                ' T".
                nI = s.ToUpper.IndexOf(SELECT_Str)
                s = s.Insert(nI + SELECT_Str.Length, " ROW_NUMBER() Over(Partition By 0 " & GetOrderQuery() & " )  Rank, ")
                Return s
            End Function

            '絞り込み条件で使用するSQL文を完成
            Public Function BuildSQL() As String
                Dim bIsChanged As Boolean
                bIsChanged = False
                Dim s As String

                Dim sCtrlStr As String
                sCtrlStr = ""

                ' Every call starts from empty clauses; the row-count filter is reset to Nothing
                ' rather than "" so that TotalRowCount adds no WHERE when there is no filter.
                mSQL_Where = ""
                mSQL_InLineWhere = ""
                mSQL_RowCountWhere = Nothing

                sCtrlStr &= "WHERE " & vbCrLf

                '通常のWhere句を作成
                s = FindLikeQuery()
                If s <> "" Then
                    mSQL_InLineWhere = "WHERE " & s
                    mSQL_RowCountWhere = s
                End If

                s = MoveToNextQuery()
                If s <> "" Then
                    sCtrlStr &= s & " AND" & vbCrLf
                    bIsChanged = True
                End If

                s = MoveToPrevQuery()
                If s <> "" Then
                    sCtrlStr &= s & " AND" & vbCrLf
                    bIsChanged = True
                End If

                '先頭ページも、次・前ページと同じく Rank の条件を持つ
                If Not bIsChanged Then sCtrlStr &= "Rank <= " & Owner.PagingRowCount.ToString & " AND" & vbCrLf

                s = AdditionalQuery()

                ' A Nothing or blank GroupingColumns adds no GROUP BY.
                If Owner.GroupingColumns Is Nothing = False Then
                    If Owner.GroupingColumns.Trim <> "" Then
                        s &= " GROUP BY " & Owner.GroupingColumns
                    End If
                End If
                If s <> "" Then
                    sCtrlStr &= s
                End If

                '末尾（GROUP BY があればその前）の AND を除く
                mSQL_Where = System.Text.RegularExpressions.Regex.Replace(sCtrlStr, "\bAND\s*(?=(\s*GROUP BY .*)?$)", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)

                mSQL = ""

                ' The ranked query goes into a derived table named DMY, so the outer WHERE can
                ' filter on the Rank alias, which the query that computes it cannot use in its own
                ' WHERE.
                If Owner.MoveToPrev Then
                    s = "SELECT *" & vbCrLf
                    s &= "FROM (" & ReplaceRankOrder(BaseSQL) & vbCrLf & mSQL_InLineWhere & ") DMY " & vbCrLf
                    s &= mSQL_Where
                Else
                    s = "SELECT *" & vbCrLf
                    s &= "FROM (" & ReplaceRankOrder(BaseSQL) & vbCrLf & mSQL_InLineWhere & ") DMY " & vbCrLf
                    s &= mSQL_Where
                End If

                ' Kept so that RecordCount can count the rows of this exact page.
                mSQL_ExecutedWhere = s

                System.Diagnostics.Debug.WriteLine("---------- Debug ->BuildSQL for SQLStrings  ----------")
                System.Diagnostics.Debug.WriteLine(s & vbCrLf)
                mSQL = s        ' Debug/Test Properties
                Return s
            End Function

        End Class

        '日常的にSQLを補足する場合に使用
        Private Class SQLBuilder
            ''' <summary>
            ''' Each stored line ends in CRLF; Remove and the index lookup rely on this.
            ''' </summary>
            Private m_sbLines As System.Text.StringBuilder
            Public Sub New()
                ' Creates the builder; Clear later replaces it with an empty one.
                Clear()
            End Sub

            Public Sub AddLine(ByVal strSQLLine As String)
                m_sbLines.Append(strSQLLine & vbCrLf)
            End Sub

            Public Sub SetREC_EFF(ByVal TblName As String)
                m_sbLines.Append(" AND     " & TblName & ".REC_DEL_FLG = '1' " & vbCrLf)
            End Sub

            Public Sub SetREC_DEL(ByVal TblName As String)
                m_sbLines.Append(" AND     " & TblName & ".REC_DEL_FLG = '9' " & vbCrLf)
            End Sub

            Public Sub Clear()
                m_sbLines = New System.Text.StringBuilder
            End Sub

            Public Sub Remove(ByVal sAddedSQLLine As String)
                '追加した行（改行まで）と一致する最初の行を除く。先頭に改行を補って、行頭からの一致だけを探す
                Dim nI As Integer = (vbLf & m_sbLines.ToString()).IndexOf(vbLf & sAddedSQLLine & vbCrLf)
                If nI >= 0 Then m_sbLines.Remove(nI, (sAddedSQLLine & vbCrLf).Length)
            End Sub

            'Index 番目（0 から）に追加した行を除く
            Public Sub Remove(ByVal Index As Integer)
                ' Splits the text on CRLF, e.g. "A\r\nB\r\n" gives "A", "B", ""; Index 1 picks
                ' "B", and then the first line equal to "B" is removed; an index past the last
                ' line raises IndexOutOfRangeException.
                Remove(m_sbLines.ToString().Split(New String() {vbCrLf}, StringSplitOptions.None)(Index))
            End Sub

            Public Overrides Function ToString() As String
                Return m_sbLines.ToString()
            End Function

        End Class
    End Class
End Namespace
