' Exports tabular data to a new Excel workbook by way of the clipboard. A caller sets DataSource
' (a DataTable, DataView, DataRow array or C1TrueDBGrid) and layout properties, then calls
' BeforeExecute, which loads captions, cell values and a guessed format per column into mAryTitle,
' mAryValues and mDataTypeList and writes them to the clipboard as tab-separated text. Execute
' then starts Excel through late-bound COM, formats each target column, pastes, styles the sheet,
' and either saves and quits or leaves Excel visible. Events raised along the way let handlers
' cancel, adjust or observe each stage, and the clipboard content found before the copy is put
' back at the end. Errors go through ExcelError, which raises OnExcelError and shuts the Excel
' instance down.
Imports System.Runtime.InteropServices
Imports C1.Win.C1TrueDBGrid

Namespace Common.Util
Public Class ST2ExcelUtil
#Region " Delegate Members "
	Public Delegate Sub OnAfterExecuteEventHandler(ByVal sender As Object, ByRef UsedExcel As Object)
	Public Delegate Sub OnAfterPasteEventHandler(ByVal sender As Object, ByRef DataSource As XlsDataColumns)
	Public Delegate Sub OnAfterSetDataSourceEventHandler(ByVal sender As Object, ByRef DataSource As XlsDataColumns)
	Public Delegate Sub OnAfterXlsOpenEventHandler(ByVal sender As Object)
	Public Delegate Sub OnBefooreXlsOpenEventHandler(ByVal sender As Object)
	Public Delegate Sub OnBeforeExecuteEventHandler(ByVal sender As Object, ByRef DataSource As XlsDataColumns, ByRef Cancel As Boolean)
	Public Delegate Sub OnBeforePasteEventHandler(ByVal sender As Object, ByRef DataSource As XlsDataColumns, ByRef Cancel As Boolean)
	''' <summary>
	''' OnBeforeSetDataSource and OnBeforePaste are raised with mCancel as their ByRef Cancel
	''' argument; a handler that sets it True makes BeforeExecute return False at that stage.
	''' </summary>
	Public Delegate Sub OnBeforeSetDataSourceEventHandler(ByVal sender As Object, ByRef DataSource As Object, ByRef Cancel As Boolean)
	Public Delegate Sub OnExcelErrorEventHandler(ByVal sender As Object, ByVal IsExecutedExcel As Boolean, ByVal Message As String)
	Public Delegate Sub OnHasNotDataEventHandler(ByVal sender As Object, ByRef DataSource As XlsDataColumns)
	Public Delegate Sub OnHasNotHeaderEventHandler(ByVal sender As Object, ByRef DataSource As XlsDataColumns)
	Public Delegate Sub OnShowFinishedMessageEventHandler(ByVal sender As Object, ByRef DoShowMsg As Boolean, ByRef Message As String)
#End Region

#Region " Members "

	Dim mOutputPath As String
	Dim mFileName As String
	Dim mExcel As Excel.Application
	Dim mBook As Excel.Workbook

	''' <summary>
	''' Holds whatever data object was on the clipboard before CopyClipBoard replaces it; Execute
	''' puts it back after the paste, or clears the clipboard when it was Nothing.
	''' </summary>
	Dim mOldClpBrdVal As Object

	''' <summary>
	''' Upper bound on the length of the tab-separated buffer in CopyClipBoard; a cell that would
	''' push the buffer past it stops the copy.
	''' </summary>
	Const STRING_MAX As Integer = 2047999999

	''' <summary>
	''' Plain numbers written straight into Borders.Weight and Font.Underline through late binding;
	''' PasteToExcel picks them from CellBorderLineType and CellFont.
	''' </summary>
	Const XL_NORMAL = 1
	Const XL_HAIRLINE = 1
	Const XL_THIN = 2
	Const XL_MEDIUM = 3
	Const XL_THICK = 4

	Const XL_SINGLE = 2

	Const XL_LANDSCAPE = 2
	Const XL_PORTRAIT = 1

	''' <summary>
	''' Column captions in display order; CopyClipBoard puts "No" in front for non-grid sources when
	''' titles are shown.
	''' </summary>
	Private mAryTitle As ArrayList
	''' <summary>
	''' One ArrayList of cell values per source row, filled by SetTargetData and extended in place
	''' by CopyClipBoard.
	''' </summary>
	Private mAryValues As ArrayList()
	Private mIsDisplayTitle As Boolean
	''' <summary>
	''' Number of lines, header included, that the last CopyClipBoard wrote to the buffer.
	''' </summary>
	Private mRowCount As Integer
	Private mCellBorderLineType As TCellBorderWeight
	Private mCellColor As Color
	Private mCellBorderLineColor As Color
	Private mFixedCellColor As Color
	Private mCellFont As Font
	Private mSheetName As String
	Private mIsAutoFit As Boolean
	Private mIsSetFixedCellColor As Boolean
	''' <summary>
	''' One-based sheet coordinates of the cell where the paste starts.
	''' </summary>
	Private mStartCol As Integer
	Private mStartRow As Integer
	''' <summary>
	''' One inferred XlsDataType per source column; PasteToExcel turns each entry into a number
	''' format.
	''' </summary>
	Private mDataTypeList() As XlsDataType
	Private mIsSaveAsFile As Boolean
	Private mXlsDataColumns As New XlsDataColumns
	Private mIsSilentMode As Boolean
	Private mFinishedMsg As String
	''' <summary>
	''' Starts as Nothing, which tests as False. Nothing resets it, so a True left by a handler
	''' makes every later BeforeExecute on the same instance stop early.
	''' </summary>
	Private mCancel As Object
	Private mIsMargeToGridHeader As Boolean
	Private mFrmProp As ExcelProperty
#End Region

#Region " Properties "

#End Region

#Region " Events "
	Public Event OnShowFinishedMessage As OnShowFinishedMessageEventHandler
	Public Event OnBeforeSetDataSource As OnBeforeSetDataSourceEventHandler
	Public Event OnAfterSetDataSource As OnAfterSetDataSourceEventHandler
	Public Event OnBeforeExecute As OnBeforeExecuteEventHandler
	Public Event OnBeforePaste As OnBeforePasteEventHandler
	Public Event OnAfterPaste As OnAfterPasteEventHandler
	Public Event OnAfterExecute As OnAfterExecuteEventHandler

	Public Event OnHasNotData As OnHasNotDataEventHandler
	Public Event OnExcelError As OnExcelErrorEventHandler
	Public Event OnBefooreXlsOpen As OnBefooreXlsOpenEventHandler
	Public Event OnAfterXlsOpen As OnAfterXlsOpenEventHandler
	Public Event OnHasNotHeader As OnHasNotHeaderEventHandler
#End Region

#Region " Constructors/Descructors "
	Public Sub New()
		Call InitExcel()
	End Sub
	''' <summary>
	''' Sets the layout defaults; the constructor calls it, and since it is Overridable a derived
	''' class's override runs from the base constructor.
	''' </summary>
	Public Overridable Sub InitExcel()
		mIsDisplayTitle = True
		mRowCount = 0

		mCellBorderLineType = TCellBorderWeight.bwThin
		mCellColor = Color.White
		mCellBorderLineColor = Color.Black

		mFixedCellColor = Color.GhostWhite

		mCellFont = New Font("MS UI Gothic", 11)

		mSheetName = ""

		mIsAutoFit = True
		mIsSetFixedCellColor = True

		mStartCol = 1
		mStartRow = 1
		mIsSaveAsFile = False
		' Grid exports use the heading- and date-shape inference in SetTargetData(Grid) by
		' default.
		Me.IsMargeToGridHeader = True
		' Silent by default: no finished message box, and an existing target file is replaced
		' through the rename steps in Execute.
		mIsSilentMode = True
	End Sub
	''' <summary>
	''' Frees the XlsDataColumns wrapper when present.
	''' </summary>
	Public Sub Close()
		Me.Finalize()
		If Me.XlsDataColumns IsNot Nothing Then
			Me.XlsDataColumns.Free()
		End If
	End Sub
#End Region

#Region " Initialize "

#End Region

#Region " Data Export Functions "
	Public Property IsSilentMode As Boolean
		Get
			Return mIsSilentMode
		End Get
		Set(value As Boolean)
			mIsSilentMode = value
		End Set
	End Property
	Public Property IsMargeToGridHeader As Boolean
		Get
			Return mIsMargeToGridHeader
		End Get
		Set(value As Boolean)
			mIsMargeToGridHeader = value
		End Set
	End Property

	''' <summary>
	''' The source is kept in XlsDataColumns, not in this class; BeforeExecute reads it back from
	''' there. Assigning Nothing is ignored, so the previous source stays.
	''' </summary>
	Public Property DataSource As Object
		Get
			Return mXlsDataColumns.DataSource
		End Get
		Set(ByVal value As Object)
			Try
				If value Is Nothing Then Exit Property

				If value.GetType Is GetType(C1TrueDBGrid) Then
					mXlsDataColumns.DataSource = value
				Else
					mXlsDataColumns.DataSource = value
				End If

			Catch ex As System.Exception
				' An exception from XlsDataColumns is reported through ExcelError instead of
				' reaching the caller.
				ExcelError(Not IsNothing(mExcel), ex.Message)
			End Try
		End Set
	End Property
	Public Property IsSaveAsFile As Boolean
		Get
			Return mIsSaveAsFile
		End Get
		Set(value As Boolean)
			mIsSaveAsFile = value
		End Set
	End Property
	Public Property ShowFinishedMessage As String
		Get
			Return mFinishedMsg
		End Get
		Set(value As String)
			mFinishedMsg = value
		End Set
	End Property
	Public ReadOnly Property XlsDataColumns As XlsDataColumns
		Get
			Return mXlsDataColumns
		End Get
	End Property
	Public Property FileName() As String
		Get
			Return mFileName
		End Get
		Set(ByVal Value As String)
			mFileName = Value
		End Set
	End Property
	''' <summary>
	''' The getter turns Nothing into "", so PasteToExcel's &lt;&gt; "" test skips renaming in both
	''' cases.
	''' </summary>
	Public Property SheetName() As String
		Get
			If mSheetName Is Nothing Then mSheetName = ""
			Return mSheetName
		End Get
		Set(ByVal Value As String)
			mSheetName = Value
		End Set
	End Property
	Public Property CellBorderLineType As TCellBorderWeight
		Get
			Return mCellBorderLineType
		End Get
		Set(ByVal Value As TCellBorderWeight)
			mCellBorderLineType = Value
		End Set
	End Property

	Public Property CellColor As Color
		Get
			Return mCellColor
		End Get
		Set(ByVal Value As Color)
			mCellColor = Value
		End Set
	End Property
	Public Property CellBorderLineColor As Color
		Get
			Return mCellBorderLineColor
		End Get
		Set(ByVal Value As Color)
			mCellBorderLineColor = Value
		End Set
	End Property
	Public Property FixedCellColor As Color
		Get
			Return mFixedCellColor
		End Get
		Set(ByVal Value As Color)
			mFixedCellColor = Value
		End Set
	End Property
	Public Property CellFont As Font
		Get
			Return mCellFont
		End Get
		Set(ByVal Value As Font)
			mCellFont = Value
		End Set
	End Property
	Public Property ISAutoFit As Boolean
		Get
			Return mIsAutoFit
		End Get
		Set(ByVal Value As Boolean)
			mIsAutoFit = Value
		End Set
	End Property
	Public Property IsSetFixedCellColor As Boolean
		Get
			Return mIsSetFixedCellColor
		End Get
		Set(ByVal Value As Boolean)
			mIsSetFixedCellColor = Value
		End Set
	End Property
	Public Property IsDisplayTitle As Boolean
		Get
			Return mIsDisplayTitle
		End Get
		Set(ByVal Value As Boolean)
			mIsDisplayTitle = Value
		End Set
	End Property
	Public Property StartRow As Integer
		Get
			Return mStartRow
		End Get
		Set(ByVal Value As Integer)
			mStartRow = Value
		End Set
	End Property
	Public Property StartCol As Integer
		Get
			Return mStartCol
		End Get
		Set(ByVal Value As Integer)
			mStartCol = Value
		End Set
	End Property

	''' <summary>
	''' Raises OnExcelError first, so handlers still see the Excel instance, then shuts Excel down
	''' with alerts off. Callers pass Not IsNothing(mExcel) as IsExecutedExcel, so the explicit
	''' workbook close runs only when that flag is False; Quit follows either way, and the Finally
	''' clears mExcel even when Quit throws.
	''' </summary>
	Private Sub ExcelError(ByVal IsExecutedExcel As Boolean, ByVal ErrMsg As String)
		Try
			RaiseEvent OnExcelError(Me, IsExecutedExcel, ErrMsg)
			If IsNothing(mExcel) Then Exit Sub
			mExcel.DisplayAlerts = False
			If IsExecutedExcel = False Then
				mExcel.ActiveWorkbook.Close()
			End If
			mExcel.Quit()
		Finally
			mExcel = Nothing
		End Try
	End Sub
	''' <summary>
	''' Starts a new Excel process through late-bound COM and adds one workbook, whose active sheet
	''' PasteToExcel writes to. Returns False after reporting through ExcelError when Excel cannot
	''' be created. DisplayAlerts is left True, so a non-silent SaveAs over an existing file lets
	''' Excel ask the user.
	''' </summary>
	Protected Overridable Function Open() As Boolean
		Dim aOpenOK As Boolean = False
		Try
			RaiseEvent OnBefooreXlsOpen(Me)
			mExcel = CreateObject("Excel.Application")
			mBook = mExcel.Workbooks.Add()
			mExcel.DisplayAlerts = True
			RaiseEvent OnAfterXlsOpen(Me)
			aOpenOK = True
		Catch ex As System.Exception
			ExcelError(Not IsNothing(mExcel), "MS-Excelを起動できませんでした。" & vbCrLf & "MS-Excelのインストールを確認してください。")
		End Try
		Return aOpenOK
	End Function
	''' <summary>
	''' ReDim with ArrayCount gives ArrayCount + 1 slots. Callers pass column count minus one, so
	''' for 5 columns the array has indexes 0 to 4; the loop sets 0 to 3 to dtNone and index 4 keeps
	''' the enum's default value.
	''' </summary>
	Protected Overridable Sub SetInitDateType(ByVal ArrayCount As Integer, ByRef dtValue() As XlsDataType)
		ReDim dtValue(ArrayCount)
		For i As Integer = 0 To ArrayCount - 1
			dtValue(i) = XlsDataType.dtNone
		Next
	End Sub
	''' <summary>
	''' Guesses a format from text alone, and the order of the tests matters. A leading "0" on a
	''' value longer than one character wins first, so "0123" stays text with its zero, while "0"
	''' alone falls through to IsNumeric and becomes dtNumber. Next, IsDate, a "/" as fourth
	''' character, or a ":" as fourteenth character all mean a date. Numeric text with a comma after
	''' the first character, such as "1,000", is dtCommaNumber; numeric text with a "\" after the
	''' first character is dtCurrency; other numeric text is dtNumber; everything else is dtString.
	''' </summary>
	Protected Overridable Function GetDataType(ByVal Value As String) As XlsDataType
		If Value.Length > 1 AndAlso Value.Substring(0, 1) = "0" Then
			Return XlsDataType.dtAnywayString
		ElseIf IsDate(Value) Then
			Return XlsDataType.dtDate
		ElseIf Value.Length > 3 AndAlso Value.Substring(3, 1) = "/" Then
			Return XlsDataType.dtDate
		ElseIf Value.Length > 13 AndAlso Value.Substring(13, 1) = ":" Then
			Return XlsDataType.dtDate
		ElseIf IsNumeric(Value) Then
			If Value.IndexOf(",") > 0 Then
				Return XlsDataType.dtCommaNumber
			ElseIf Value.IndexOf("\") > 0 Then
				Return XlsDataType.dtCurrency
			Else
				Return XlsDataType.dtNumber
			End If
		Else
			Return XlsDataType.dtString
		End If
	End Function
	''' <summary>
	''' Used for numeric columns. "1,000" gives dtCommaNumber; "1.5", "1,000.5" and text with a "\"
	''' anywhere give dtCurrency; "42" gives dtNumber. Text that IsNumeric rejects returns dtNone,
	''' which PasteToExcel leaves in Excel's default format.
	''' </summary>
	Protected Overridable Function HasCommaAndDecPoint(ByVal Value As String) As XlsDataType
		Dim aDataType As XlsDataType = XlsDataType.dtNone
		If IsNumeric(Value) Then
			If Value.IndexOf(",") > 0 And Value.IndexOf(".") = -1 Then
				aDataType = XlsDataType.dtCommaNumber
			ElseIf Value.IndexOf("\") > -1 OrElse Value.IndexOf(".") > 0 Then
				aDataType = XlsDataType.dtCurrency
			ElseIf Value.IndexOf(",") > 0 Then
				aDataType = XlsDataType.dtCurrency
			Else
				aDataType = XlsDataType.dtNumber
			End If
		Else
		End If
		Return aDataType
	End Function
	''' <summary>
	''' Each IIf overwrites the one before, so only the third decides the result: a Far-aligned
	''' heading gives dtNumber, and any other alignment gives dtCurrency.
	''' </summary>
	Protected Overridable Function GetDataType(ByVal Value As String, ByVal ACol As Integer, ByVal Grid As C1TrueDBGrid) As XlsDataType
		Dim aDataType As XlsDataType
		Dim aDispCol As C1.Win.C1TrueDBGrid.C1DisplayColumn = Grid.Splits(Grid.SplitIndex).DisplayColumns(ACol)
		aDataType = IIf(aDispCol.HeadingStyle.HorizontalAlignment = AlignHorzEnum.Center, XlsDataType.dtString, XlsDataType.dtString)
		aDataType = IIf(aDispCol.HeadingStyle.HorizontalAlignment = AlignHorzEnum.Near, XlsDataType.dtString, XlsDataType.dtString)
		aDataType = IIf(aDispCol.HeadingStyle.HorizontalAlignment = AlignHorzEnum.Far, XlsDataType.dtNumber, XlsDataType.dtCurrency)
		aDispCol = Nothing
		If aDataType <> XlsDataType.dtNone Then
			Return aDataType
		Else
			aDataType = Me.GetDataType(Value)
			Return Me.GetDataType(Value)
		End If
	End Function
	''' <summary>
	''' The column's CLR type picks the family and the text refines it. Numeric types go through
	''' HasCommaAndDecPoint. String and Char columns are dtString unless the value is longer than
	''' one character and starts with "0", so a code "0045" becomes dtAnywayString. DateTime and
	''' TimeSpan are dtDate, and other types, such as Boolean, fall back to the text-only overload.
	''' </summary>
	Protected Overridable Function GetDataType(ByVal Value As String, ByVal DataCol As DataColumn) As XlsDataType
		If DataCol.DataType Is GetType(Short) Or DataCol.DataType Is GetType(Integer) Or DataCol.DataType Is GetType(Long) _
			Or DataCol.DataType Is GetType(Int32) Or DataCol.DataType Is GetType(UInt16) Or DataCol.DataType Is GetType(UInt32) _
			Or DataCol.DataType Is GetType(UInt64) Or DataCol.DataType Is GetType(Single) _
			Or DataCol.DataType Is GetType(Decimal) Or DataCol.DataType Is GetType(Double) Then

			Return HasCommaAndDecPoint(Value)

		ElseIf DataCol.DataType Is GetType(String) Or DataCol.DataType Is GetType(Char) Then
			If Value.Length > 1 Then
				If Value.Substring(0, 1) = "0" Then
					Return XlsDataType.dtAnywayString
				End If
			End If
			Return XlsDataType.dtString
		ElseIf DataCol.DataType Is GetType(DateTime) Or DataCol.DataType Is GetType(TimeSpan) Then
			Return XlsDataType.dtDate
		Else
			Return Me.GetDataType(Value)
		End If
	End Function
	''' <summary>
	''' Dispatch compares exact runtime types, so an instance of a class derived from DataTable or
	''' the grid matches no branch; it only gets the message box, and the previous arrays stay in
	''' place.
	''' </summary>
	Protected Overridable Sub SetTargetData(ByVal Obj As Object)
		If Obj.GetType Is GetType(DataTable) Then
			SetTargetData(CType(Obj, DataTable))
		ElseIf Obj.GetType Is GetType(DataView) Then
			SetTargetData(CType(Obj, DataView))
		ElseIf Obj.GetType Is GetType(DataRow()) Then
			SetTargetData(CType(Obj, DataRow()))
		ElseIf Obj.GetType Is GetType(C1TrueDBGrid) Then
			SetTargetData(CType(Obj, C1TrueDBGrid))
		Else
			MessageBox.Show("エラー")
		End If
	End Sub
	''' <summary>
	''' Reads what the grid shows in its current split: the captions of the display columns and the
	''' formatted text of each cell, not the underlying values.
	''' </summary>
	Protected Overridable Sub SetTargetData(ByVal Grid As C1TrueDBGrid)
		Dim aRow As Integer
		Dim aCol As Integer
		Dim aValue As String
		Dim dtc As DataColumn
		Try
			If Grid Is Nothing Then
				mAryValues = Nothing
				If mIsDisplayTitle Then mAryTitle = Nothing
				Exit Sub
			End If

			mAryTitle = Nothing
			mAryTitle = New ArrayList

			Call SetInitDateType(Grid.Splits(Grid.SplitIndex).DisplayColumns.Count - 1, mDataTypeList)
			For aCol = 0 To Grid.Splits(Grid.SplitIndex).DisplayColumns.Count - 1
				mAryTitle.Add(Grid.Splits(Grid.SplitIndex).DisplayColumns(aCol).DataColumn.Caption)
			Next

			Dim aDt As DataTable
			' The bound table is found by comparing type names. When the grid is bound to anything
			' else, aDt stays Nothing, the Columns lookup below throws, and dtc becomes Nothing,
			' so only the date-shape and first-column rules can still set a type.
			If Grid.DataSource.GetType.Name = GetType(DataSet).Name Then
				aDt = CType(Grid.DataSource, DataSet).Tables(Grid.DataMember)
			ElseIf Grid.DataSource.GetType.Name = GetType(DataTable).Name Then
				aDt = CType(Grid.DataSource, DataTable)
			End If
			ReDim mAryValues(Grid.Splits(Grid.SplitIndex).Rows.Count - 1)
			For aRow = 0 To Grid.Splits(Grid.SplitIndex).Rows.Count - 1
				mAryValues(aRow) = New ArrayList
				' Setting Row moves the grid's current row so that DataColumn.Text returns that
				' row's displayed text; the grid is left on the last row afterward.
				Grid.Row = aRow
				For aCol = 0 To Grid.Splits(Grid.SplitIndex).DisplayColumns.Count - 1
					aValue = Grid.Splits(Grid.SplitIndex).DisplayColumns(aCol).DataColumn.Text
					mAryValues(aRow).Add(aValue)
					Try
						dtc = aDt.Columns(Grid.Splits(Grid.SplitIndex).DisplayColumns(aCol).DataColumn.DataField)
					Catch ex As System.Exception
						dtc = Nothing
					End Try
					' Types are decided again on every row, so the last row mostly wins. A
					' ten-character value with "/" at zero-based positions 4 and 7, shaped like
					' yyyy/mm/dd, forces dtDate. Otherwise the first display column is normally
					' set to dtNumber, and other columns take the DataColumn-based guess, though
					' in the ten-character branch a column already marked dtAnywayString keeps
					' that type.
					If IsMargeToGridHeader Then
						If aValue.Length = 10 Then
							If aValue.Substring(4, 1) = "/" And aValue.Substring(7, 1) = "/" Then
								mDataTypeList(aCol) = XlsDataType.dtDate
							Else
								If dtc IsNot Nothing Then
									If aCol = 0 Then
										mDataTypeList(aCol) = XlsDataType.dtNumber
									Else
										If Not mDataTypeList(aCol) = XlsDataType.dtAnywayString Then
											mDataTypeList(aCol) = Me.GetDataType(aValue, dtc)
										End If
									End If
								End If
							End If
						Else
							If aCol = 0 Then
								mDataTypeList(aCol) = XlsDataType.dtNumber
							Else
								If dtc IsNot Nothing Then
									mDataTypeList(aCol) = Me.GetDataType(aValue, dtc)
								End If
							End If
						End If
					Else
						' Without merging, a column that once reads as dtString stays text for all
						' later rows; other columns follow the text-only guess for each row.
						If Not mDataTypeList(aCol) = XlsDataType.dtString Then
							mDataTypeList(aCol) = Me.GetDataType(aValue)
						End If
					End If
				Next
			Next

		Catch ex As System.Exception
			Throw ex
		End Try
	End Sub
	''' <summary>
	''' Keeps each non-null value as its original object and DBNull as "", so numbers and dates
	''' reach the clipboard through VB's string conversion. The column type is recomputed from every
	''' non-null value, so the last non-null row decides it, and a column that is null throughout
	''' keeps the value SetInitDateType gave it.
	''' </summary>
	Protected Overridable Sub SetTargetData(ByVal dtTable As DataTable)
		Dim aRow As Integer
		Dim aCol As Integer
		Dim aValue As String
		Try
			If dtTable Is Nothing Then
				mAryValues = Nothing
				If mIsDisplayTitle Then mAryTitle = Nothing
				Exit Sub
			End If

			mAryTitle = Nothing
			mAryTitle = New ArrayList

			Call SetInitDateType(dtTable.Columns.Count - 1, mDataTypeList)

			For aCol = 0 To dtTable.Columns.Count - 1
				mAryTitle.Add(dtTable.Columns(aCol).Caption)
			Next

			ReDim mAryValues(dtTable.Rows.Count - 1)
			For aRow = 0 To dtTable.Rows.Count - 1
				mAryValues(aRow) = New ArrayList
				For aCol = 0 To dtTable.Columns.Count - 1
					If IsDBNull(dtTable.Rows(aRow)(aCol)) Then
						mAryValues(aRow).Add("")
					Else
						mAryValues(aRow).Add(dtTable.Rows(aRow)(aCol))
						' An integer cell 1000 converts to "1000" with no separators, which
						' HasCommaAndDecPoint maps to dtNumber.
						aValue = CType(dtTable.Rows(aRow)(aCol), String)
						mDataTypeList(aCol) = Me.GetDataType(aValue, dtTable.Columns(aCol))
					End If
				Next
			Next

		Catch ex As System.Exception
			Throw ex
		End Try
	End Sub
	''' <summary>
	''' Works like the DataTable overload, but rows come from the view, so its filter and sort
	''' decide which rows are exported and in what order; captions and column types still come from
	''' the underlying table.
	''' </summary>
	Protected Overridable Sub SetTargetData(ByVal dtView As DataView)
		Dim aRow As Integer
		Dim aCol As Integer
		Dim aValue As String

		Try
			If dtView Is Nothing Then
				mAryValues = Nothing
				If mIsDisplayTitle Then mAryTitle = Nothing
				Exit Sub
			End If

			mAryTitle = Nothing
			mAryTitle = New ArrayList

			Call SetInitDateType(dtView.Table.Columns.Count - 1, mDataTypeList)

			For aCol = 0 To dtView.Table.Columns.Count - 1
				mAryTitle.Add(dtView.Table.Columns(aCol).Caption)
			Next

			ReDim mAryValues(dtView.Count - 1)
			For aRow = 0 To dtView.Count - 1
				mAryValues(aRow) = New ArrayList
				For aCol = 0 To dtView.Table.Columns.Count - 1
					If IsDBNull(dtView(aRow)(aCol)) Then
						mAryValues(aRow).Add("")
					Else
						mAryValues(aRow).Add(dtView(aRow)(aCol))
						aValue = CType(dtView(aRow)(aCol), String)
						mDataTypeList(aCol) = Me.GetDataType(aValue, dtView.Table.Columns(aCol))
					End If
				Next
			Next

		Catch ex As System.Exception
			Throw ex
		End Try
	End Sub
	''' <summary>
	''' Schema and captions come from the last row's table, and every row is read by the same column
	''' indexes. An empty array fails at dtRows(-1), and the exception reaches the caller.
	''' </summary>
	Protected Overridable Sub SetTargetData(ByVal dtRows() As DataRow)
		Dim aRow As Integer
		Dim aCol As Integer
		Dim aValue As String

		Try
			If dtRows Is Nothing Then
				mAryValues = Nothing
				If mIsDisplayTitle Then mAryTitle = Nothing
				Exit Sub
			End If

			mAryTitle = Nothing
			mAryTitle = New ArrayList

			Call SetInitDateType(dtRows(dtRows.Length - 1).Table.Columns.Count - 1, mDataTypeList)

			For aCol = 0 To dtRows(dtRows.Length - 1).Table.Columns.Count - 1
				mAryTitle.Add(dtRows(dtRows.Length - 1).Table.Columns(aCol).Caption)
			Next

			ReDim mAryValues(dtRows.Length - 1)
			For aRow = 0 To dtRows.Length - 1
				mAryValues(aRow) = New ArrayList
				For aCol = 0 To dtRows(dtRows.Length - 1).Table.Columns.Count - 1
					If IsDBNull(dtRows(aRow)(aCol)) Then
						mAryValues(aRow).Add("")
					Else
						mAryValues(aRow).Add(dtRows(aRow)(aCol))
						aValue = CType(dtRows(aRow)(aCol), String)
						mDataTypeList(aCol) = Me.GetDataType(aValue, dtRows(dtRows.Length - 1).Table.Columns(aCol))
					End If
				Next
			Next

		Catch ex As System.Exception
			Throw ex
		End Try
	End Sub
	''' <summary>
	''' Must run before Execute, because it fills the arrays PasteToExcel reads and puts the text on
	''' the clipboard that PasteToExcel pastes. Returns True only when every stage ran and no
	''' handler cancelled; exceptions go to ExcelError and give False.
	''' </summary>
	Public Overridable Function BeforeExecute() As Boolean
		Dim aRet As Boolean = False
		Try
			RaiseEvent OnBeforeSetDataSource(Me, Me.XlsDataColumns.DataSource, mCancel)
			If mCancel Then Exit Function
			' A grid source goes to the grid overload so that displayed text and heading-based
			' types are used; other sources are dispatched by runtime type.
			If Me.XlsDataColumns.SourceIsGrid Then
				SetTargetData(Me.XlsDataColumns.GetGrid)
			Else
				SetTargetData(Me.XlsDataColumns.DataSource)
			End If
			RaiseEvent OnAfterSetDataSource(Me, Me.XlsDataColumns)

			' Taken before CopyClipBoard overwrites the clipboard, so Execute can restore it.
			mOldClpBrdVal = Clipboard.GetDataObject()

			If CopyClipBoard() = False Then Exit Function

			RaiseEvent OnBeforePaste(Me, Me.XlsDataColumns, mCancel)
			If mCancel Then Exit Function

			aRet = True
		Catch ex As System.Exception
			ExcelError(Not IsNothing(mExcel), ex.Message)
		End Try
		Return aRet
	End Function
	''' <summary>
	''' Each call opens a fresh Excel instance, so a second call makes another workbook rather than
	''' reusing the first.
	''' </summary>
	Public Overridable Function Execute() As Boolean
		Dim aRet As Boolean = False
		Try
			If Open() = False Then Exit Function
			Call PasteToExcel()
			RaiseEvent OnAfterPaste(Me, Me.XlsDataColumns)
			' When saving, Excel is hidden and told to quit in the Finally, so the result exists
			' only as the saved file; otherwise Excel is made visible and left running for the
			' user.
			If IsSaveAsFile Then
				Try
					mExcel.Visible = False

					If IsSilentMode Then
						' The old file is renamed to FileName & "_OLD" rather than deleted, so a
						' failed SaveAs does not lose it; the Finally moves it back when no new
						' file appeared. For "report.xlsx" the backup is "report.xlsx_OLD".
						If IO.File.Exists(FileName) Then
							Try
								'add 2015/06/26 Start DORTAZO-202
								IO.File.Move(FileName, FileName & "_OLD")
								CType(mExcel.ActiveWorkbook, Excel.Workbook).SaveAs(FileName)
								IO.File.Delete(FileName & "_OLD")
								'add 2015/06/26 End DORTAZO-202
							Catch ex1 As IO.IOException
								MsgBox(ex1.Message)
								ExcelError(Not IsNothing(mExcel), ex1.Message)
							Finally
								' A save that failed puts the original file back in its place.
								If IO.File.Exists(FileName & "_OLD") AndAlso Not IO.File.Exists(FileName) Then IO.File.Move(FileName & "_OLD", FileName)
							End Try
						Else
							CType(mExcel.ActiveWorkbook, Excel.Workbook).SaveAs(FileName)
						End If
					Else
						CType(mExcel.ActiveWorkbook, Excel.Workbook).SaveAs(FileName)
					End If


				Finally
					CType(mExcel.Application, Excel.Application).Quit()
					mExcel.Quit()
				End Try
			Else
				mExcel.Visible = True
			End If

			' Restores the clipboard as it was before the export; when nothing was there, an empty
			' string replaces the exported text.
			If mOldClpBrdVal IsNot Nothing Then
				Try
					Clipboard.SetDataObject(mOldClpBrdVal)
				Catch ex As System.Exception
					'無視しても実害なし。知らせる必要もない。
				End Try
			Else
				Clipboard.SetDataObject("")
			End If

			' DoShowMsg is passed as a computed value, so the box below depends only on
			' mIsSilentMode; a handler can still change the text through the ByRef mFinishedMsg.
			RaiseEvent OnShowFinishedMessage(Me, Not mIsSilentMode, mFinishedMsg)
			If Not mIsSilentMode Then MessageBox.Show(mFinishedMsg)

			' When the file was saved, the instance passed here has already been told to quit.
			RaiseEvent OnAfterExecute(Me, mExcel)
			aRet = True
		Catch ex As System.Exception
			ExcelError(Not IsNothing(mExcel), ex.Message)
		End Try
		Return aRet
	End Function
	''' <summary>
	''' Builds one string of tab-separated cells with CRLF-ended lines, the layout Excel splits into
	''' cells on paste. Returns False without copying when titles are shown but missing, after
	''' raising OnHasNotHeader, or when there are no rows, after raising OnHasNotData. A Nothing
	''' mAryValues throws to the caller.
	''' </summary>
	Protected Overridable Function CopyClipBoard() As Boolean
		Dim aRet As Boolean = False
		Dim aCol As Integer
		Dim aRow As Integer
		Dim aBuf As String
		Try
			If mIsDisplayTitle Then
				If mAryTitle.Count <= 0 Then
					RaiseEvent OnHasNotHeader(Me, Me.XlsDataColumns)
					Exit Function
				End If
			End If

			If mAryValues.Length <= 0 Then
				RaiseEvent OnHasNotData(Me, Me.XlsDataColumns)
				Exit Function
			End If

			aBuf = ""
			mRowCount = 0

			If mIsDisplayTitle Then
				If Not Me.XlsDataColumns.SourceIsGrid Then
					' The "No" title and the row numbers are inserted into the shared arrays
					' themselves, so calling this again without reloading the data adds a second
					' numbering column.
					mAryTitle.Insert(0, "No")
				End If
				For aCol = 0 To mAryTitle.Count - 1
					aBuf = aBuf & CType(mAryTitle(aCol), String) + vbTab
				Next
				aBuf = aBuf.Substring(0, aBuf.Length - vbTab.Length)
				aBuf = aBuf + vbCrLf
				mRowCount = mRowCount + 1
			End If

			For aRow = 0 To mAryValues.Length - 1
				If Not Me.XlsDataColumns.SourceIsGrid Then
					' "0##" pads to at least three digits: row 1 gives "001", row 25 gives "025",
					' and row 1000 gives "1000".
					mAryValues(aRow).Insert(0, Format(aRow + 1, "0##"))
				End If
				For aCol = 0 To mAryValues(aRow).Count - 1
					' Checked before each append, so the buffer never exceeds STRING_MAX. On
					' overflow ExcelError runs with IsExecutedExcel True, and nothing is placed on
					' the clipboard.
					If aBuf.Length + CType(mAryValues(aRow)(aCol), String).Length > STRING_MAX Then
						ExcelError(True, "コピーする領域がシステムの許容範囲を越えたので、" & vbCrLf & "コピーを中断します。")
						Exit Function
					Else
						aBuf = aBuf & (mAryValues(aRow)(aCol) & vbTab)
					End If
				Next
				' Drops the trailing tab so each line ends with its last cell, not with an empty
				' extra column.
				aBuf = aBuf.Substring(0, aBuf.Length - vbTab.Length)
				aBuf = aBuf + vbCrLf
				mRowCount = mRowCount + 1
			Next

			' False as the second argument means the text is not kept on the clipboard after the
			' application exits.
			Clipboard.SetDataObject(aBuf, False)
			aRet = True
		Catch ex As System.Exception
			Throw ex
		End Try
		Return aRet
	End Function
	''' <summary>
	''' Returns an A1-style range from row sRow to row sRow + rCount, between columns sCol and
	''' cCount. rCount is a row offset, not a count, so 0 gives a single row. Two-letter names reach
	''' column 702, "ZZ".
	''' </summary>
	Protected Overridable Function GetRange(ByVal sRow As Integer, ByVal sCol As Integer, ByVal rCount As Integer, ByVal cCount As Integer) _
		As String
		Try
			Dim S1 As String
			Dim S2 As String
			' Column numbers map to letters, two letters past 26; for example, 3 gives "C" and 28
			' gives "AB". cCount is the range's last column.
			S1 = If(sCol > 26, Chr(64 + (sCol - 1) \ 26), "") & Chr(65 + (sCol - 1) Mod 26)
			S2 = If(cCount > 26, Chr(64 + (cCount - 1) \ 26), "") & Chr(65 + (cCount - 1) Mod 26)

			Return String.Format("{0}{1}:{2}{3}", S1, sRow, S2, sRow + rCount)
		Catch ex As System.Exception
			Throw ex
		End Try
	End Function
	''' <summary>
	''' Compares sName with the Name of each workbook open in this Excel instance, walking the
	''' 1-based collection, and returns True on the first exact match.
	''' </summary>
	Protected Overridable Function CheckSheetName(ByVal sName As String) As Boolean
		Dim aBookCount As Integer
		Dim aFindIt As Boolean = False
		aBookCount = mExcel.Application.Workbooks.Count

		For i As Integer = 1 To aBookCount
			If mExcel.Application.Workbooks(i).Name = sName Then
				aFindIt = True
				Exit For
			End If
		Next i
		Return aFindIt
	End Function
	''' <summary>
	''' Relies on Open having created mExcel and on BeforeExecute having filled the arrays and the
	''' clipboard. Columns get their number formats before the paste, so the pasted text is read
	''' under them; a "@" text column keeps "0123" as typed.
	''' </summary>
	Public Overridable Sub PasteToExcel()
		Dim aRange As String
		Dim aRow As Integer
		Dim aCol As Integer
		Dim aFindIt As Boolean
		Dim aCount As Integer
		' aRow becomes the last row's offset from StartRow: 10 data rows give 9, or 10 with a
		' title row, so each formatted range also covers the header.
		aRow = mAryValues.Length - 1
		aCol = mAryTitle.Count - 1
		If mIsDisplayTitle Then aRow = aRow + 1


		For aConvCol As Integer = 0 To mDataTypeList.Length - 1

			' Each column gets its own range, one column wide. For example, StartRow 1, StartCol
			' 1, column 2 and 10 rows give GetRange(1, 3, 10, 3), which returns "C1:C11".
			' The "No" column that CopyClipBoard puts first for a non-grid source shifts the data
			' columns one to the right.
			Dim aDataCol As Integer = StartCol + aConvCol + If(Me.XlsDataColumns.SourceIsGrid, 0, 1)
			aRange = GetRange(StartRow, aDataCol, aRow, aDataCol)
			mExcel.ActiveSheet.Range(aRange).Select()
			Select Case mDataTypeList(aConvCol)
				Case XlsDataType.dtTime, XlsDataType.dtDate
					mExcel.Selection.NumberFormatLocal = "yyyy/m/d"
				Case XlsDataType.dtNumber
					mExcel.Selection.NumberFormatLocal = "###0"
				Case XlsDataType.dtCommaNumber
					mExcel.Selection.NumberFormatLocal = "#,##0"
				Case XlsDataType.dtCurrency
					mExcel.Selection.NumberFormatLocal = "#,##0.000_ "
				Case XlsDataType.dtString, XlsDataType.dtAnywayString
					mExcel.Selection.NumberFormatLocal = "@"
				Case Else
			End Select

		Next
		' Pastes the clipboard text starting at the top-left cell; the border weight below applies
		' to whatever Excel has selected after the paste.
		mExcel.ActiveSheet.Cells(StartRow, StartCol).PasteSpecial()
		Select Case CellBorderLineType
			Case TCellBorderWeight.bwHairline
				mExcel.Selection.Borders.Weight = XL_HAIRLINE
			Case TCellBorderWeight.bwThin
				mExcel.Selection.Borders.Weight = XL_THIN
			Case TCellBorderWeight.bwMedium
				mExcel.Selection.Borders.Weight = XL_MEDIUM
			Case TCellBorderWeight.bwThick
				mExcel.Selection.Borders.Weight = XL_THICK
		End Select

		' Font settings apply to every cell of the sheet, not only the pasted block; style flags
		' that are off are not written and leave Excel's defaults.
		mExcel.ActiveSheet.Cells.Font.Size = CellFont.Size
		mExcel.ActiveSheet.Cells.Font.Name = CellFont.Name

		If CellFont.Bold Then mExcel.ActiveSheet.Cells.Font.Bold = True
		If CellFont.Italic Then mExcel.ActiveSheet.Cells.Font.Italic = True
		If CellFont.Underline Then mExcel.ActiveSheet.Cells.Font.Underline = XL_SINGLE
		If CellFont.Strikeout Then mExcel.ActiveSheet.Cells.Font.Strikethrough = True


		' Suffixes accumulate: if "Data" is taken the name becomes "Data(1)", and if that is taken
		' too it becomes "Data(1)(2)".
		If SheetName <> "" Then
			Dim aBase As String
			aBase = SheetName
			aCount = 1
			Do
				aFindIt = CheckSheetName(aBase)
				If aFindIt Then
					aBase = aBase & "(" & aCount & ")"
				End If
				aCount = aCount + 1
			Loop While aFindIt
			mExcel.ActiveSheet.Name = aBase
			' "&A" is Excel's header code for the sheet name, so printed pages show the name
			' centered at the top.
			mExcel.ActiveSheet.PageSetup.CenterHeader = "&A"
		End If

		If ISAutoFit Then
			mExcel.ActiveSheet.Cells.EntireColumn.AutoFit()
		End If

		' Leaves the selection on the top-left pasted cell rather than on the last formatted
		' column.
		mExcel.ActiveSheet.Cells(StartRow, StartCol).Select()

	End Sub
	''' <summary>
	''' Shows ExcelProperty modally with the current DataSource and this instance, keeps the form in
	''' mFrmProp and returns the dialog's result.
	''' </summary>
	Public Function ShowProperty() As DialogResult
		mFrmProp = New ExcelProperty(Me.DataSource, Me)
		Return mFrmProp.ShowDialog
	End Function
#End Region

#Region " Free Web Excel Function "


#End Region

End Class
End Namespace
