' Extends a main-screen form so that TrueDBGrid grids show three-digit row numbers and color rows
' by their DataRow state. InitGridParam must be called on each grid first. It stores a GridParam
' in the grid's Tag, turns on FetchStyle for every display column and attaches two handlers. The
' UnboundColumnFetch handler fills the sequence column "No". The FetchCellStyle handler maps each
' grid row back to its DataRow through GetDataRow and paints Added rows magenta and Modified rows
' yellow. GetDataRow builds a DataTable.Select filter from the key column names in the Tag and
' returns Nothing when the Tag, the key names or a usable data source is missing.
Imports DORTAZO.Common

Namespace Frame.Forms

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''     MAIN画面フォームクラス(MASTERタブ画面用)
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    Public Class MMTForm

        ''' --------------------------------------------------------------------------------
        ''' <summary>
        '''     コンストラクタ
        ''' </summary>
        ''' <param name="strFormTypeID">画面タイプID</param>
        ''' <remarks>
        ''' </remarks>
        ''' --------------------------------------------------------------------------------
        Public Sub New(ByVal strFormTypeID As String)

            '初期化
            MyBase.New(strFormTypeID, "")

            'この呼び出しは、Windows フォーム デザイナで必要です。
            InitializeComponent()

            'CAncel2Eventの判定をトリックテストで行うため設定
            Me.KeyPreview = True
        End Sub

        ''' --------------------------------------------------------------------------------
        ''' <summary>
        '''     コンストラクタ
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' --------------------------------------------------------------------------------
        Public Sub New()
            ' Unlike the typed constructor, this one does not set KeyPreview.
            MyBase.New()

            'この呼び出しは、Windows フォーム デザイナで必要です。
            InitializeComponent()

        End Sub

        ''' --------------------------------------------------------------------------------
        ''' <summary>
        '''     グリッドの各セルのFetchStyleプロパティをTrueにする
        ''' </summary>
        ''' <param name="grid">グリッド</param>
        ''' <remarks>
        ''' グリッドを初期化(Initialize)後に、コールすること
        ''' </remarks>
        ''' --------------------------------------------------------------------------------
        Protected Sub EnableFetchStyle(ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
            ' The grid raises FetchCellStyle only for columns whose FetchStyle is True. Without
            ' this loop over every split and each of its display columns, Grid_FetchCellStyle
            ' would never run and rows would not be colored.
            Dim objSplit As C1.Win.C1TrueDBGrid.Split
            Dim objColumn As C1.Win.C1TrueDBGrid.C1DisplayColumn

            Try
                For Each objSplit In grid.Splits
                    For Each objColumn In objSplit.DisplayColumns
                        objColumn.FetchStyle = True
                    Next
                Next
            Finally
            End Try

            'リフレッシュ
            grid.Refresh()
        End Sub

        ''' --------------------------------------------------------------------------------
        ''' <summary>
        '''     グリッドに独自機能を付加するためのパラメータを設定する
        ''' </summary>
        ''' <param name="grid">グリッド</param>
        ''' <param name="strColumnNames">主キーのカラム名</param>
        ''' <remarks>
        ''' GridParamオブジェクトをグリッドのTagに設定する
        ''' </remarks>
        ''' --------------------------------------------------------------------------------
        Public Function InitGridParam(ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, _
                                    ByVal strColumnNames As String()) '戻り値は互換性のため、とりあえず空オブジェクトにしておく
            ' Call this once per grid. A second call replaces the Tag but attaches both handlers
            ' again, so each event then runs its handler twice. The key name array is kept by
            ' reference, so later changes to it affect row lookups.
            Try
                ' The GridParam constructor already fills the sequence column name "No" and the
                ' default colors. Only the key column names come from the caller.
                Dim prmGrid As New GridParam
                prmGrid.m_strColumnNames = strColumnNames

                'グリッドのタグに保存
                grid.Tag = prmGrid

                '「Fetchスタイル」を有効にする
                Me.EnableFetchStyle(grid)

                'グリッドに　UnboundColumnFetchイベント　をセットする
                'Row連番(No)を表示

                'グリッドに　FetchStyleイベント　をセットする
                '変更セルに色をつける
                AddHandler grid.UnboundColumnFetch, AddressOf Me.Grid_UnboundColumnFetch
                ' The handlers read the GridParam back from grid.Tag, so the Tag must stay set for
                ' as long as these handlers are attached.
                AddHandler grid.FetchCellStyle, AddressOf Me.Grid_FetchCellStyle
            Catch ex As System.Exception
                ' Any failure is written to the error log and then passed on to the caller.
                ST2ErrorManager.WriteLog(ex)
                Throw (ex)
            Finally
            End Try
        End Function

        ''' --------------------------------------------------------------------------------
        ''' <summary>
        '''     ViewRow（グリッドの行）をデータベースのDataRowオブジェクトに変換する
        ''' </summary>
        ''' <param name="iTGRow">行</param>
        ''' <param name="grid">グリッド</param>
        ''' <returns>対応するデータベースのDataRowオブジェクト</returns>
        ''' <remarks>
        ''' </remarks>
        ''' --------------------------------------------------------------------------------
        Protected Function GetDataRow(ByVal iTGRow As Integer, ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid) As DataRow
            ' Stays Nothing unless a matching row is found. Each Exit Try below jumps to the final
            ' Return, so every unmet precondition yields Nothing rather than an error.
            Dim tdRow As DataRow = Nothing

            Try
                'グリッドのタグオブジェクトが未設定の場合、何もしない
                If IsNothing(grid.Tag) Then Exit Try

                'グリッドのタグオブジェクト/主キーのカラム名が未設定の場合、何もしない
                Dim prmGrid As GridParam = grid.Tag
                If IsNothing(prmGrid.m_strColumnNames) Then Exit Try
                If prmGrid.m_strColumnNames.Length <= 0 Then Exit Try

                'TKBrowに表示している行がデータ行でない場合、何もしない
                Dim objRow As Object = grid.Splits(grid.SplitIndex).Rows(iTGRow)
                Dim viewRow As C1.Win.C1TrueDBGrid.BaseGrid.ViewRow
                ' The type test is exact. An object of a class derived from ViewRow goes to the
                ' Else branch and yields Nothing.
                If objRow.GetType Is GetType(C1.Win.C1TrueDBGrid.BaseGrid.ViewRow) Then
                    viewRow = CType(objRow, C1.Win.C1TrueDBGrid.BaseGrid.ViewRow)
                    If viewRow.RowType <> C1.Win.C1TrueDBGrid.RowTypeEnum.DataRow Then
                        Exit Try
                    End If
                Else
                    Exit Try
                End If

                'データソースが未設定の場合、何もしない
                If IsNothing(grid.DataSource) Then Exit Try

                Dim dtMst As DataTable = Nothing
                ' TypeName gives the runtime class name. A class derived from DataTable or
                ' DataView therefore falls to Case Else and yields Nothing. For a DataView, the
                ' search runs on its whole underlying table, not only the rows the view's filter
                ' shows.
                Select Case TypeName(grid.DataSource)

                    Case "DataView"
                        dtMst = CType(grid.DataSource, DataView).Table

                    Case "DataTable"
                        dtMst = CType(grid.DataSource, DataTable)

                    Case "DataSet"
                        '設定されていなければ、データベースのDataRowオブジェクトに変換処理せず戻る
                        If IsNothing(grid.DataMember) Then Exit Try
                        If grid.DataMember.Trim = "" Then Exit Try
                        ' If the DataSet has no table with that name, dtMst stays Nothing. The
                        ' Select call below then throws, and the Catch logs and rethrows the
                        ' exception.
                        dtMst = CType(grid.DataSource, DataSet).Tables(grid.DataMember)

                    Case Else
                        Exit Try
                End Select

                ''NO.000（'10.05.13）　-- START --　作成
                Dim Columns As C1.Win.C1TrueDBGrid.C1DataColumnCollection = grid.Columns

                Dim strSelect As String = ""
                Dim strItem As String
                ' The loop joins one condition per key name with AND. For example, keys
                ' {"CODE","SEQ"} with cell values "A'B" and 3 give "CODE = 'A''B' AND SEQ = 3".
                For Each strItem In prmGrid.m_strColumnNames
                    If strSelect <> "" Then
                        strSelect = strSelect & " AND "
                    End If
                    strSelect = strSelect & strItem
                    ' An empty key cell is matched by IS NULL.
                    If IsDBNull(Columns.Item(strItem).CellValue(iTGRow)) Then
                        strSelect = strSelect & " IS NULL"
                        Continue For
                    End If
                    strSelect = strSelect & " = "

                    ' The type test uses CellValue, but the text comes from grid.Item. Single
                    ' quotes are doubled so a value such as O'Neil stays one string literal in the
                    ' filter.
                    If TypeName(Columns.Item(strItem).CellValue(iTGRow)) = "String" Then
                        strSelect = strSelect & "'"
                        strSelect = strSelect & Replace(CStr(grid.Item(iTGRow, strItem)), "'", "''")
                        strSelect = strSelect & "'"
                    ElseIf TypeName(Columns.Item(strItem).CellValue(iTGRow)) = "Date" Then
                        ' A date is written as a #...# literal in the invariant form that Select reads.
                        strSelect = strSelect & "#" & CDate(Columns.Item(strItem).CellValue(iTGRow)).ToString("MM/dd/yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "#"
                    Else
                        ' Other types, such as numbers, are appended through the & string
                        ' conversion, which follows the current culture.
                        strSelect = strSelect & grid.Item(iTGRow, strItem)
                    End If
                Next

                ' Select with only a filter searches current rows. A row marked Deleted is never
                ' found, so it gets Nothing and no color.
                Dim drsData() As DataRow = dtMst.Select(strSelect)
                'NO.000（'10.05.13）　-- END --　作成

                If IsNothing(drsData) Then Exit Try
                If drsData.Length <= 0 Then Exit Try
                ' If the key columns do not identify a single row, only the first of the matching
                ' rows is used.
                tdRow = drsData(0)

            Catch ex As System.Exception
                ST2ErrorManager.WriteLog(ex)
                Throw (ex)
            Finally
            End Try

            Return tdRow
        End Function

        ''' --------------------------------------------------------------------------------
        ''' <summary>
        '''     ある行をデータベースのDataRowオブジェクトに変換する
        ''' </summary>
        ''' <param name="objParams">主キーの値の配列</param>
        ''' <param name="grid">グリッド</param>
        ''' <returns>対応するデータベースのDataRowオブジェクト</returns>
        ''' <remarks>
        ''' </remarks>
        ''' --------------------------------------------------------------------------------
        Protected Function GetDataRow(ByVal objParams() As Object, ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid) As DataRow

            'グリッドのタグオブジェクトが未設定の場合、何もしない
            If IsNothing(grid.Tag) Then Exit Function

            'グリッドのタグオブジェクト/主キーのカラム名が未設定の場合、何もしない
            Dim prmGrid As GridParam = grid.Tag
            ' Exit Function in this overload returns Nothing, just as the Exit Try paths do in the
            ' other overload.
            If IsNothing(prmGrid.m_strColumnNames) Or IsNothing(objParams) Then Exit Function
            If prmGrid.m_strColumnNames.Length <= 0 Then Exit Function
            ' objParams must hold one value per key name, in the same order. A count mismatch
            ' returns Nothing without searching.
            If prmGrid.m_strColumnNames.Length <> objParams.Length Then Exit Function

            'データソースが未設定の場合、何もしない
            If IsNothing(grid.DataSource) Then Exit Function

            Dim dtMst As DataTable = Nothing
            ' The data source is resolved to a DataTable by the same rules as the row-index
            ' overload, including the exact TypeName match.
            Select Case TypeName(grid.DataSource)

                Case "DataView"
                    dtMst = CType(grid.DataSource, DataView).Table

                Case "DataTable"
                    dtMst = CType(grid.DataSource, DataTable)

                Case "DataSet"
                    '設定されていなければ、データベースのDataRowオブジェクトに変換処理せず戻る
                    If IsNothing(grid.DataMember) Then Exit Function
                    If grid.DataMember.Trim = "" Then Exit Function
                    dtMst = CType(grid.DataSource, DataSet).Tables(grid.DataMember)

                Case Else
                    Exit Function
            End Select

            'NO.000（'10.05.13）　-- START --　作成
            Dim strSelect As String = ""
            Dim intCnt As Integer
            ' Name i is paired with value i. For example, names {"CODE","SEQ"} with values
            ' {Nothing, 7} give "CODE IS NULL AND SEQ = 7".
            For intCnt = 0 To prmGrid.m_strColumnNames.Length - 1
                If strSelect <> "" Then
                    strSelect = strSelect & " AND "
                End If
                strSelect = strSelect & prmGrid.m_strColumnNames(intCnt)
                ' A null key value is matched by IS NULL.
                If IsNothing(objParams(intCnt)) OrElse IsDBNull(objParams(intCnt)) Then
                    strSelect = strSelect & " IS NULL"
                    Continue For
                End If
                strSelect = strSelect & " = "

                ' TypeName reads the runtime type of each boxed value. A String key is quoted with
                ' its single quotes doubled. A Date key is written as a #...# literal in invariant
                ' form.
                If TypeName(objParams(intCnt)) = "String" Then
                    strSelect = strSelect & "'"
                    strSelect = strSelect & Replace(CStr(objParams(intCnt)), "'", "''")
                    strSelect = strSelect & "'"
                ElseIf TypeName(objParams(intCnt)) = "Date" Then
                    strSelect = strSelect & "#" & CDate(objParams(intCnt)).ToString("MM/dd/yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "#"
                Else
                    ' Numbers and other types are appended as text through &, for example 7
                    ' becomes "7".
                    strSelect = strSelect & objParams(intCnt)
                End If
            Next

            ' As in the other overload, only current rows are searched, and the first match is
            ' returned.
            Dim drsData() As DataRow = dtMst.Select(strSelect)
            'NO.000（'10.05.13）　-- END --　作成

            If IsNothing(drsData) Then Exit Function
            If drsData.Length <= 0 Then Exit Function

            Return drsData(0)
        End Function


        '====================================================================
        'SSBGWG_MMT

        ''' --------------------------------------------------------------------------------
        ''' <summary>
        '''     TKBrowのUnboundColumnFetchイベントハンドラ
        ''' </summary>
        ''' <param name="sender">イベントの発生元</param>
        ''' <param name="e">イベントの引数</param>
        ''' <remarks>
        ''' 行番号をフェッチするイベント
        ''' </remarks>
        ''' --------------------------------------------------------------------------------
        Private Sub Grid_UnboundColumnFetch(ByVal sender As Object, _
                                            ByVal e As C1.Win.C1TrueDBGrid.UnboundColumnFetchEventArgs)
            ' The grid calls this for each cell of an unbound column. Only the column whose name
            ' is in m_strSeqColName ("No" by default) gets a value here.
            Dim Columns As C1.Win.C1TrueDBGrid.C1DataColumnCollection
            Dim grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = sender

            'グリッドのタグオブジェクトが未設定の場合、何もしない
            If IsNothing(grid.Tag) Then Exit Sub

            Dim prmGrid As GridParam = grid.Tag

            'NO.000（'10.05.13）　-- START --　修正
            Columns = grid.Columns
            ' The event gives a column index, so the named column is converted to its index in the
            ' grid's column collection before the comparison.
            If e.Col = Columns.IndexOf(Columns.Item(prmGrid.m_strSeqColName)) Then
                ' Row indexes start at 0 and the "000" format pads to at least three digits. Row 0
                ' shows "001", row 41 shows "042" and row 1233 shows "1234".
                e.Value = Format(e.Row + 1, "000")
            End If
            'NO.000（'10.05.13）　-- END --　修正
        End Sub

        ''' --------------------------------------------------------------------------------
        ''' <summary>
        '''     TKBrowのFetchCellStyleイベントハンドラ
        ''' </summary>
        ''' <param name="sender">イベントの発生元</param>
        ''' <param name="e">イベントの引数</param>
        ''' <remarks>
        ''' データソースの状態に応じて、セルのBackColorを書き換える
        ''' </remarks>
        ''' --------------------------------------------------------------------------------
        Private Sub Grid_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs)
            ' The grid calls this for each cell whose column has FetchStyle set, and each call
            ' runs a full Select through GetDataRow. The cost therefore grows with both the number
            ' of visible cells and the table size.
            Dim grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = sender

            'データベースのDataRowオブジェクトに変換する
            Dim drMst As Object = GetDataRow(e.Row, grid)
            If IsNothing(drMst) Then Exit Sub

            ' Only Added and Modified rows are restyled. All other states keep the grid's own
            ' style for that cell.
            Select Case drMst.RowState

                Case DataRowState.Added
                    e.CellStyle.BackColor = System.Drawing.Color.Magenta
                    e.CellStyle.ForeColor = Control.DefaultForeColor

                Case DataRowState.Modified
                    e.CellStyle.BackColor = System.Drawing.Color.Yellow
                    e.CellStyle.ForeColor = Control.DefaultForeColor

            End Select
        End Sub

        '==================================================================================================
        '表示色定義クラス（設計中）
        Protected Class RowColor
            ''' <summary>
            ''' RowColor holds a foreground and background color pair for one row state.
            ''' </summary>
            Public m_ForeColor As Color
            Public m_BackColor As Color

            Public Sub New(ByVal clForeColor As Color, ByVal clBackColor As Color)
                Me.m_ForeColor = clForeColor
                Me.m_BackColor = clBackColor
            End Sub
        End Class


        '==================================================================================================
        'SSBGWG_MMT（設計中）
        'グリッドに追加情報を設定する
        Protected Class GridParam
            ''' <summary>
            ''' Name of the grid column that Grid_UnboundColumnFetch fills with row numbers. It
            ''' defaults to "No".
            ''' </summary>
            Public m_strSeqColName As String
            ''' <summary>
            ''' Key column names set by InitGridParam. Both GetDataRow overloads build their filter
            ''' from these names.
            ''' </summary>
            Public m_strColumnNames As String()
            ''' <summary>
            ''' Foreground and background colors for Added rows. These default to the control
            ''' foreground color on magenta.
            ''' </summary>
            Public m_rcAdd As RowColor
            ''' <summary>
            ''' Foreground and background colors for Modified rows. These default to the control
            ''' foreground color on yellow.
            ''' </summary>
            Public m_rcMod As RowColor

            Public Sub New()
                Me.m_strSeqColName = "No" '画面表示時は"NO."にする
                Me.m_rcAdd = New RowColor(Control.DefaultForeColor, Color.Magenta)
                Me.m_rcMod = New RowColor(Control.DefaultForeColor, Color.Yellow)
            End Sub
        End Class

    End Class

End Namespace
