' Stand-in for Excel, a host program that can't be had here. CreateObject("Excel.Application")
' makes this Application through its ProgId. A sheet keeps the cells pasted into it from the
' clipboard's tab-separated text, their number formats, font and borders; SaveAs writes the
' cells as tab-separated text.
Namespace Excel

    <System.Runtime.InteropServices.ProgId("Excel.Application")>
    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks(Me)
        Public Property DisplayAlerts As Boolean = True
        Public Property Visible As Boolean
        Public Property Selection As Object

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return Workbooks.LastOrDefault()
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return ActiveWorkbook.ActiveSheet
            End Get
        End Property

        Public Sub Quit()
            ' Quit here only empties the workbook list, and the object stays usable afterwards,
            ' unlike Excel, whose process ends.
            Workbooks.Clear()
            Visible = False
        End Sub
    End Class

    Public Class Workbooks
        Inherits List(Of Workbook)
        Private ReadOnly mApp As Application

        Friend Sub New(ByVal app As Application)
            mApp = app
        End Sub

        ''' <summary>
        ''' A new workbook here holds one worksheet, unlike Excel, which gives it as many sheets as
        ''' its SheetsInNewWorkbook setting names.
        ''' </summary>
        Public Overloads Function Add() As Workbook
            Dim book As New Workbook(mApp, Me, "Book" & (Count + 1))
            MyBase.Add(book)
            Return book
        End Function

        ' Workbooks are numbered from 1.
        Default Public Overloads ReadOnly Property Item(ByVal index As Integer) As Workbook
            Get
                Return MyBase.Item(index - 1)
            End Get
        End Property
    End Class

    Public Class Workbook
        Private ReadOnly mOwner As Workbooks
        Public Property Name As String
        Public ReadOnly Property ActiveSheet As Worksheet

        Friend Sub New(ByVal app As Application, ByVal owner As Workbooks, ByVal name As String)
            mOwner = owner
            Me.Name = name
            ActiveSheet = New Worksheet(app)
        End Sub

        Public Sub Close()
            mOwner.Remove(Me)
        End Sub

        Public Sub SaveAs(ByVal fileName As String)
            Dim sheet As Worksheet = ActiveSheet
            Dim lines As New List(Of String)
            If sheet.Values.Count > 0 Then
                Dim lastRow As Integer = sheet.Values.Keys.Max(Function(k) k.Item1)
                Dim lastCol As Integer = sheet.Values.Keys.Max(Function(k) k.Item2)
                For r As Integer = 1 To lastRow
                    lines.Add(String.Join(vbTab, Enumerable.Range(1, lastCol).Select(Function(c) sheet.Value(r, c))))
                Next
            End If
            System.IO.File.WriteAllLines(fileName, lines)
            Name = System.IO.Path.GetFileName(fileName)
        End Sub
    End Class

    Public Class Worksheet
        Friend ReadOnly App As Application
        Friend ReadOnly Values As New Dictionary(Of Tuple(Of Integer, Integer), String)
        Friend ReadOnly Formats As New Dictionary(Of Integer, String)
        Public Property Name As String = "Sheet1"
        Public ReadOnly Property PageSetup As New PageSetup
        Public ReadOnly Property Cells As Range

        Friend Sub New(ByVal app As Application)
            Me.App = app
            Cells = New Range(Me, 1, 1, Integer.MaxValue, Integer.MaxValue)
        End Sub

        Public Function Value(ByVal row As Integer, ByVal col As Integer) As String
            Dim v As String = Nothing
            Values.TryGetValue(Tuple.Create(row, col), v)
            Return If(v, "")
        End Function

        ' The number format of a column, as the last NumberFormatLocal over it set it.
        Public Function NumberFormat(ByVal col As Integer) As String
            Dim f As String = Nothing
            Formats.TryGetValue(col, f)
            Return f
        End Function

        ' An A1-style address such as "C1:C11".
        Public Function Range(ByVal address As String) As Range
            Dim parts() As String = address.Split(":"c)
            Dim first As Tuple(Of Integer, Integer) = ParseCell(parts(0))
            Dim last As Tuple(Of Integer, Integer) = ParseCell(parts(parts.Length - 1))
            Return New Range(Me, first.Item1, first.Item2, last.Item1, last.Item2)
        End Function

        Private Shared Function ParseCell(ByVal cell As String) As Tuple(Of Integer, Integer)
            Dim col As Integer = 0
            Dim i As Integer = 0
            Do While i < cell.Length AndAlso Char.IsLetter(cell(i))
                col = col * 26 + (AscW(Char.ToUpper(cell(i))) - 64)
                i += 1
            Loop
            Return Tuple.Create(Integer.Parse(cell.Substring(i)), col)
        End Function
    End Class

    Public Class PageSetup
        Public Property CenterHeader As String
    End Class

    Public Class Font
        Public Property Size As Object
        Public Property Name As Object
        Public Property Bold As Object
        Public Property Italic As Object
        Public Property Underline As Object
        Public Property Strikethrough As Object
    End Class

    Public Class Borders
        Public Property Weight As Object
    End Class

    Public Class Range
        Private ReadOnly mSheet As Worksheet
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public ReadOnly Property LastRow As Integer
        Public ReadOnly Property LastColumn As Integer
        Public ReadOnly Property Font As New Font
        Public ReadOnly Property Borders As New Borders

        Friend Sub New(ByVal sheet As Worksheet, ByVal row As Integer, ByVal col As Integer, ByVal lastRow As Integer, ByVal lastCol As Integer)
            mSheet = sheet
            Me.Row = row
            Column = col
            Me.LastRow = lastRow
            LastColumn = lastCol
        End Sub

        ' The cell at the given row and column, counted from 1.
        Default Public ReadOnly Property Item(ByVal r As Integer, ByVal c As Integer) As Range
            Get
                Return New Range(mSheet, Row + r - 1, Column + c - 1, Row + r - 1, Column + c - 1)
            End Get
        End Property

        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(mSheet, 1, Column, Integer.MaxValue, LastColumn)
            End Get
        End Property

        Public Property NumberFormatLocal As String
            Get
                Return mSheet.NumberFormat(Column)
            End Get
            Set(ByVal value As String)
                ' Formats are kept per whole column, so in this stub setting one on C1:C11 formats
                ' every row of column C, unlike Excel, which formats only the range's cells.
                For c As Integer = Column To LastColumn
                    mSheet.Formats(c) = value
                Next
            End Set
        End Property

        Public Sub [Select]()
            mSheet.App.Selection = Me
        End Sub

        ''' <summary>
        ''' Empty in this stub, so no column width changes, unlike Excel, which fits the columns to
        ''' their contents.
        ''' </summary>
        Public Sub AutoFit()
        End Sub

        ' Writes the clipboard's tab-separated text from this cell on, and selects what it wrote.
        Public Sub PasteSpecial()
            Dim text As String = System.Windows.Forms.Clipboard.GetText()
            Dim lines() As String = text.Replace(vbCrLf, vbLf).TrimEnd(ChrW(10)).Split(ChrW(10))
            Dim width As Integer = 0
            For r As Integer = 0 To lines.Length - 1
                Dim cells() As String = lines(r).Split(ChrW(9))
                width = Math.Max(width, cells.Length)
                For c As Integer = 0 To cells.Length - 1
                    mSheet.Values(Tuple.Create(Row + r, Column + c)) = cells(c)
                Next
            Next
            mSheet.App.Selection = New Range(mSheet, Row, Column, Row + lines.Length - 1, Column + width - 1)
        End Sub
    End Class

End Namespace
