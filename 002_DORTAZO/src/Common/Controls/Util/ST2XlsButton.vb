' Button that exports data to Excel through a private ST2ExcelUtil instance that is created in the
' constructor. Apart from ClickOnShowProperty, the designer properties read and write that
' instance directly. The data source can only be set from code through SetDataSource, which keeps
' it in mDataObj. A click copies mDataObj into the utility and raises BeforeClick, then Click;
' with a source present and ClickOnShowProperty True, it shows the property dialog. After OK and
' either silent mode or a confirmation, BeforeExecute runs, and Execute follows only if it returns
' True. CopyToExcel runs the same pair without the dialog.
Option Strict On
Option Explicit On 

Imports System.Runtime.InteropServices
Imports System.Reflection
Imports DORTAZO.Common.Util

Namespace Common.Controls.Util

    ''' <summary>
    ''' Excel Export Button
    ''' </summary>
    Public Class ST2XlsButton

        '-------------------------------------------------------------
        ' 実行前処理
        '-------------------------------------------------------------
        Public Event BeforeClick(ByVal sender As Object, ByVal e As EventArgs)

        '-------------------------------------------------------------
        ' Excel出力ユーティリティー
        '-------------------------------------------------------------
        Private mXls As DORTAZO.Common.Util.ST2ExcelUtil

        Public Sub New()
            MyBase.New()

            'この呼び出しは、Windows フォーム デザイナで必要です。
            InitializeComponent()

            mXls = New DORTAZO.Common.Util.ST2ExcelUtil

            Dim assy As [Assembly] = Me.GetType().Assembly
            Dim rm As New System.Resources.ResourceManager("DORTAZO.Common.Controls.Util.ST2XlsButton", assy)

            ' Loads the image from the resource set named after this class in the same assembly;
            ' DirectCast throws if the stored object is not an Image.
            Dim xlsImage As System.Drawing.Image = DirectCast(rm.GetObject("XlsImage"), System.Drawing.Image)
            Me.Image = xlsImage
            Me.TextAlign = Drawing.ContentAlignment.MiddleRight
            Me.ImageAlign = Drawing.ContentAlignment.MiddleLeft
        End Sub

        ''' <summary>
        ''' Handle creation uses this fixed caption in place of the one the base class supplies.
        ''' </summary>
        Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
            Get
                Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams
                cp.Caption = "Excel出力"
                Return cp
            End Get
        End Property


        '-------------------------------------------------------------
        ' クリック時にExcelプロパティを表示し、その後Excelへコピーする場合はTRUE
        '-------------------------------------------------------------
        <System.ComponentModel.CategoryAttribute("ST2XlsButton"), System.ComponentModel.DescriptionAttribute("クリック時にExcelプロパティを表示し、その後Excelへコピーする場合はTRUEを設定")> _
        Public Property ClickOnShowProperty() As Boolean
            Get
                Return mClickOnShowProperty
            End Get
            Set(ByVal Value As Boolean)
                mClickOnShowProperty = Value
            End Set
        End Property
        ''' <summary>
        ''' When False, OnClick raises BeforeClick and Click but exports nothing itself, so
        ''' exporting is left to code calling CopyToExcel.
        ''' </summary>
        Dim mClickOnShowProperty As Boolean

#Region " ST2ExcelUtil プロパティ群 "
#Region " IsFileSave "
        <System.ComponentModel.DescriptionAttribute("ExcelUtilの設定")> _
        <System.ComponentModel.CategoryAttribute("ST2XlsButton")> _
        Public Property IsFileSave() As Boolean
            Get
                Return mXls.IsSaveAsFile
            End Get
            Set(ByVal Value As Boolean)
                mXls.IsSaveAsFile = Value
            End Set
        End Property

#End Region
#Region " FileNameプロパティ"
        <System.ComponentModel.DescriptionAttribute("ExcelUtilの設定")> _
        <System.ComponentModel.CategoryAttribute("ST2XlsButton")> _
        Public Property FileName() As String
            Get
                Return mXls.FileName
            End Get
            Set(ByVal Value As String)
                mXls.FileName = Value
            End Set
        End Property

#End Region

#Region " SheetName "
        <System.ComponentModel.CategoryAttribute("ST2XlsButton"), System.ComponentModel.DescriptionAttribute("ExcelUtilの設定")> _
        Public Property SheetName() As String
            Get
                Return mXls.SheetName
            End Get
            Set(ByVal Value As String)
                mXls.SheetName = Value
            End Set
        End Property
#End Region

#Region " CellBorderLineType "
        <System.ComponentModel.CategoryAttribute("ST2XlsButton"), System.ComponentModel.DescriptionAttribute("ExcelUtilの設定")> _
        Public Property CellBorderLine() As DORTAZO.Common.Util.TCellBorderWeight
            Get
                Return mXls.CellBorderLineType
            End Get
            Set(ByVal Value As DORTAZO.Common.Util.TCellBorderWeight)
                mXls.CellBorderLineType = Value
            End Set
        End Property
#End Region

#Region " 自動調整 "
        <System.ComponentModel.CategoryAttribute("ST2XlsButton"), System.ComponentModel.DescriptionAttribute("ExcelUtilの設定")> _
        Public Property IsAutoFit() As Boolean
            Get
                Return mXls.ISAutoFit
            End Get
            Set(ByVal Value As Boolean)
                mXls.ISAutoFit = Value
            End Set
        End Property


#End Region

#Region " 完了メッセージ "
        <System.ComponentModel.CategoryAttribute("ST2XlsButton"), System.ComponentModel.DescriptionAttribute("ExcelUtilの設定")> _
        Property FinishedMessage() As String
            Get
                Return mXls.ShowFinishedMessage
            End Get
            Set(ByVal Value As String)
                Me.mXls.ShowFinishedMessage = Value
            End Set
        End Property
#End Region

#Region " サイレントモード(ShowPropertyを出さない)フラグは "
        <System.ComponentModel.DescriptionAttribute("ExcelUtilの設定")> _
        <System.ComponentModel.CategoryAttribute("ST2XlsButton")> _
        Public Property IsSilentMode() As Boolean
            Get
                Return mXls.IsSilentMode
            End Get
            Set(ByVal Value As Boolean)
                mXls.IsSilentMode = Value
            End Set
        End Property
#End Region

#End Region

#Region " DataSource/DataColumns "
        '-------------------------------------------------------------
        ' データソースはコードでしか受け取りません
        '-------------------------------------------------------------
        Public Sub SetDataSource(ByVal Value As Object)
            ' mDataObj is what OnBeforeClick copies back into the utility on every click, so this
            ' source is reapplied each time.
            mDataObj = Value
            mXls.DataSource = mDataObj
        End Sub
        Private mDataObj As Object

        '-------------------------------------------------------------
        ' データソースは コード でしか 受け取りません
        '-------------------------------------------------------------
        Public Sub SetDataSource(ByVal Grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid)

            'Gridのプロパティによってデータテーブル受け取り方を変更
            If Grid.DataSource Is Nothing Then Exit Sub
            ' These are exact type tests, so a class derived from DataSet or DataTable matches no
            ' branch. For a DataSet the table named by DataMember is used; if no table has that
            ' name the lookup gives Nothing and the null check below exits. A source of any other
            ' type leaves mDataObj as it was, so an earlier source stays in effect.
            If Grid.DataSource.GetType Is GetType(System.Data.DataSet) Then
                mDataObj = CType(Grid.DataSource, DataSet).Tables(Grid.DataMember)
            ElseIf Grid.DataSource.GetType Is GetType(System.Data.DataTable) _
                Or Grid.DataSource.GetType Is GetType(System.Data.DataView) _
                Or Grid.DataSource.GetType Is GetType(System.Data.DataRow()) Then
                mDataObj = Grid.DataSource
            End If

            If mDataObj Is Nothing Then Exit Sub
            mXls.DataSource = mDataObj

        End Sub

        ''' <summary>
        ''' Each click first resets this value to mDataObj.
        ''' </summary>
        Function GetDataSource() As Object
            Return mXls.DataSource
        End Function

        '-------------------------------------------------------------
        ' プロパティ表示/出力定義をカスタマイズする場合
        '-------------------------------------------------------------
        Public ReadOnly Property DataColumns() As DORTAZO.Common.Util.XlsDataColumns
            Get
                Return Me.mXls.XlsDataColumns
            End Get
        End Property

#End Region

#Region "Methods"
        '-------------------------------------------------------------
        ' Excelへ出力
        '-------------------------------------------------------------
        Public Sub CopyToExcel()
            ' Execute runs only when BeforeExecute returns True; this path shows no dialog, raises
            ' no BeforeClick and uses whatever source the utility holds.
            If mXls.BeforeExecute Then
                mXls.Execute()
            End If
        End Sub
        '-------------------------------------------------------------
        ' プロパティをコードによって表示
        '-------------------------------------------------------------
        Public Function ShowProperty() As DialogResult

            ' Without a data source no dialog is shown and the result is DialogResult.None, the
            ' enum's default.
            If mXls.DataSource Is Nothing Then
                Exit Function
            End If

            Return mXls.ShowProperty

        End Function

#End Region

#Region "Overrides"

        Protected Overridable Sub OnBeforeClick(ByVal e As EventArgs)
            ' Resetting the source here means a BeforeClick handler sees the source the click will
            ' use and can replace it through SetDataSource.
            mXls.DataSource = mDataObj
            RaiseEvent BeforeClick(Me, e)
        End Sub


        Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
            ' Must run before the null check, so a BeforeClick handler can still provide data.
            ' Click handlers run after BeforeClick.
            Me.OnBeforeClick(e)
            MyBase.OnClick(e)

            ' A source supplied by a Click handler counts here too.
            If mXls.DataSource Is Nothing Then
                Exit Sub
            End If

            If mClickOnShowProperty Then
                If ShowProperty() = Windows.Forms.DialogResult.OK Then
                    ' Silent mode skips the confirmation; otherwise Cancel in the confirmation
                    ' ends the click without exporting.
                    If IsSilentMode Then
                        If mXls.BeforeExecute Then
                            mXls.Execute()
                        End If
                    Else
                        If System.Windows.Forms.MessageBox.Show("Excelへ出力してもよろしいですか", "Export To Excel", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.OK Then
                            If mXls.BeforeExecute Then mXls.Execute()
                        End If
                    End If
                End If
            End If

        End Sub

#End Region


    End Class


End Namespace
