Namespace Frame.Forms
    '***************************************************************************************************************
    '　　機能：検索ダイアログベースフォーム（検索条件、30件ごとのページング、選択行の返却）
    '　　　　　派生フォームで BaseSQL、TableName、各リストと条件コントロールを設定する
    '***************************************************************************************************************
    Public Class FINDDLGForm
        Inherits DLGForm

        ''' <summary>
        ''' Created in the constructor. Find, paging, the page buttons and ReturnRow all go through
        ''' it.
        ''' </summary>
        Protected FindLg As DORTAZO.Frame.Logics.FINDDLGLogic
        Protected WithEvents TDB_Result As New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Friend WithEvents BT_Find As New Button With {.Text = "検索", .Size = New Size(60, 28)}
        Friend WithEvents BT_Prev As New Button With {.Text = "前へ", .Size = New Size(60, 28)}
        Friend WithEvents BT_Next As New Button With {.Text = "次へ", .Size = New Size(60, 28)}
        Private mSpecialQuery As String = ""
        Private mGroupingColumns As String = ""
        Private mReturnRow As DataRow

        Public Sub New(ByVal strFormTypeID As String, ByVal strFormInstanceInfo As String)
            MyBase.New(strFormTypeID, strFormInstanceInfo)

            '結果グリッドとページングボタンの配置（上部パネルとステータスバーの間）
            Dim plButtons As New Panel With {.Bounds = New Rectangle(0, SB_STATE.Top - 36, ClientSize.Width, 36), .Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom}
            BT_Find.Location = New Point(12, 4)
            BT_Prev.Location = New Point(84, 4)
            BT_Next.Location = New Point(150, 4)
            plButtons.Controls.AddRange(New Control() {BT_Find, BT_Prev, BT_Next})
            ' The grid fills the space between the bottom of PL_TOP and the button panel. This
            ' relies on MyBase.New having already placed PL_TOP and SB_STATE.
            TDB_Result.Bounds = New Rectangle(0, PL_TOP.Bottom, ClientSize.Width, plButtons.Top - PL_TOP.Bottom)
            TDB_Result.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom
            Me.Controls.Add(TDB_Result)
            Me.Controls.Add(plButtons)

            'ビジネスロジック生成
            FindLg = New DORTAZO.Frame.Logics.FINDDLGLogic(Me)
            FindLg.TargetDBGrid = TDB_Result
        End Sub

        'フォームロード中か
        Public Function CheckLoadingForm() As Boolean
            Return Me.IsLoadingForm
        End Function

        '特別な条件
        Public Property SpecialQuery() As String
            Get
                Return mSpecialQuery
            End Get
            Set(ByVal value As String)
                ' Setting this does not run a new search.
                mSpecialQuery = value
            End Set
        End Property

        'グループ化する列
        Public Property GroupingColumns() As String
            Get
                Return mGroupingColumns
            End Get
            Set(ByVal value As String)
                mGroupingColumns = value
            End Set
        End Property

        'ＯＫで選択された行
        Public ReadOnly Property ReturnRow() As DataRow
            Get
                Return mReturnRow
            End Get
        End Property

        '条件コントロールの値を検索リストに設定し、最初のページを検索する
        Public Sub Find()
            ' oCtrlList and oFindList are read in parallel by index, so the condition at index n
            ' takes its value from the control at index n.
            For nI As Integer = 0 To FindLg.oCtrlList.Count - 1
                Dim ctl As Control = FindLg.oCtrlList(nI)
                ' Controls that expose SQLCode give that code, but a TextBox gives its Text even
                ' when it implements the interface.
                If TypeOf ctl Is DORTAZO.Common.Controls.Base.IF_ST2CONTROL_SQLCODE AndAlso Not TypeOf ctl Is TextBox Then
                    FindLg.oFindList(nI).Data = CType(ctl, DORTAZO.Common.Controls.Base.IF_ST2CONTROL_SQLCODE).SQLCode
                Else
                    FindLg.oFindList(nI).Data = ctl.Text
                End If
            Next
            ' Find, MoveNextPage and MovePrevPage each set one flag on FindLg, call ExecSQL and
            ' then refresh the buttons and the page counter.
            FindLg.ChangeToValue = True
            FindLg.ExecSQL()
            SetPageButtons()
        End Sub

        Public Sub MoveNextPage()
            FindLg.MoveToNext = True
            FindLg.ExecSQL()
            SetPageButtons()
        End Sub

        Public Sub MovePrevPage()
            FindLg.MoveToPrev = True
            FindLg.ExecSQL()
            SetPageButtons()
        End Sub

        ''' <summary>
        ''' Next is disabled on the last page and Prev on the first. The first status panel shows
        ''' FindLg's page counter.
        ''' </summary>
        Private Sub SetPageButtons()
            BT_Next.Enabled = Not FindLg.IsPageEof()
            BT_Prev.Enabled = Not FindLg.IsPageBof()
            SBP_S01.Text = FindLg.PageCounter()
        End Sub

        Private Sub BT_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BT_Find.Click, BT_Prev.Click, BT_Next.Click
            If sender Is BT_Find Then Find()
            If sender Is BT_Next Then MoveNextPage()
            If sender Is BT_Prev Then MovePrevPage()
        End Sub

        Private Sub FINDDLGForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            ' The dialog opens already showing the first page of results for the condition
            ' controls' starting values.
            Find()
        End Sub

        Private Sub FINDDLGForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
            'ＯＫの場合、選択行を返す
            If Me.DialogResult = DialogResult.OK AndAlso FindLg.RowCount > 0 Then
                mReturnRow = FindLg.ReturnValue()
            End If
        End Sub

    End Class
End Namespace
