' Stand-in for Crystal Reports, a report renderer that can't be had here. It keeps a report's
' formula fields and data, and gives them as plain text: exported to a file (as comma-separated
' rows of its data for CSV, as that text for every other format), printed through a
' PrintDocument on the named printer, and shown in the viewer.
Namespace CrystalDecisions.Shared
    Public Enum ExportFormatType
        NoFormat
        CrystalReport
        RichText
        WordForWindows
        Excel
        PortableDocFormat
        HTML32
        HTML40
        ExcelRecord
        Text
        CharacterSeparatedValues
        TabSeperatedText
    End Enum
End Namespace

Namespace CrystalDecisions.CrystalReports.Engine

    Public Class SCRCollection
        Protected ReadOnly Items As New List(Of Object)
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
    End Class

    Public Class FormulaFieldDefinition
        Public ReadOnly Property Name As String
        Public Property Text As String = ""
        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class FormulaFieldDefinitions
        Inherits SCRCollection
        Default Public ReadOnly Property Item(ByVal index As Integer) As FormulaFieldDefinition
            Get
                Return Items(index)
            End Get
        End Property
        Friend Sub Add(ByVal name As String)
            Items.Add(New FormulaFieldDefinition(name))
        End Sub
    End Class

    Public Class DataDefinition
        Public ReadOnly Property FormulaFields As New FormulaFieldDefinitions
    End Class

    Public Class PrintOptions
        Public Property PrinterName As String = ""
    End Class

    ''' <summary>A report; an application's report derives from it and names its formula fields.</summary>
    Public Class ReportClass
        Public ReadOnly Property DataDefinition As New DataDefinition
        Public ReadOnly Property PrintOptions As New PrintOptions
        Private mData As DataSet

        Public Sub New(ByVal ParamArray formulaNames() As String)
            For Each name As String In formulaNames
                DataDefinition.FormulaFields.Add(name)
            Next
        End Sub

        Public Sub SetDataSource(ByVal data As DataSet)
            mData = data
        End Sub

        ' The formula values, then each table's columns and rows, tab-separated.
        Friend Function ToText() As String
            Dim sb As New System.Text.StringBuilder
            For i As Integer = 0 To DataDefinition.FormulaFields.Count - 1
                Dim f As FormulaFieldDefinition = DataDefinition.FormulaFields(i)
                sb.AppendLine(f.Name & " = " & f.Text)
            Next
            If mData IsNot Nothing Then
                For Each tbl As DataTable In mData.Tables
                    sb.AppendLine().AppendLine("[" & tbl.TableName & "]")
                    sb.AppendLine(String.Join(vbTab, tbl.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName)))
                    For Each row As DataRow In tbl.Rows
                        sb.AppendLine(String.Join(vbTab, row.ItemArray.Select(Function(v) Convert.ToString(v))))
                    Next
                Next
            End If
            Return sb.ToString()
        End Function

        ' Each table's rows, a value holding a comma, a quote or a line break quoted.
        Private Function ToCsv() As String
            Dim sb As New System.Text.StringBuilder
            If mData IsNot Nothing Then
                For Each tbl As DataTable In mData.Tables
                    For Each row As DataRow In tbl.Rows
                        sb.AppendLine(String.Join(",", row.ItemArray.Select(Function(v) Convert.ToString(v)).Select(
                            Function(v) If(v.IndexOfAny({","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0, """" & v.Replace("""", """""") & """", v))))
                    Next
                Next
            End If
            Return sb.ToString()
        End Function

        Public Sub ExportToDisk(ByVal formatType As CrystalDecisions.Shared.ExportFormatType, ByVal fileName As String)
            Dim text As String = If(formatType = CrystalDecisions.Shared.ExportFormatType.CharacterSeparatedValues, ToCsv(), ToText())
            System.IO.File.WriteAllText(fileName, text, System.Text.Encoding.UTF8)
        End Sub

        ''' <summary>
        ''' startPageN and endPageN are ignored in this stub, and every page of the report's text is
        ''' printed, unlike Crystal Reports, which prints only that page range.
        ''' </summary>
        Public Sub PrintToPrinter(ByVal nCopies As Integer, ByVal collated As Boolean, ByVal startPageN As Integer, ByVal endPageN As Integer)
            Dim lines() As String = ToText().Split(New String() {vbCrLf, vbLf}, StringSplitOptions.None)
            Dim nextLine As Integer = 0
            Using doc As New System.Drawing.Printing.PrintDocument
                doc.PrinterSettings.PrinterName = PrintOptions.PrinterName
                doc.PrinterSettings.Copies = CShort(Math.Max(1, nCopies))
                doc.PrinterSettings.Collate = collated
                AddHandler doc.PrintPage,
                    Sub(s, e)
                        Using font As New Font(FontFamily.GenericMonospace, 9)
                            Dim y As Single = e.MarginBounds.Top
                            Do While nextLine < lines.Length AndAlso y + font.Height <= e.MarginBounds.Bottom
                                e.Graphics.DrawString(lines(nextLine), font, Brushes.Black, e.MarginBounds.Left, y)
                                y += font.Height
                                nextLine += 1
                            Loop
                        End Using
                        e.HasMorePages = nextLine < lines.Length
                    End Sub
                doc.Print()
            End Using
        End Sub
    End Class

End Namespace

Namespace CrystalDecisions.Windows.Forms
    ''' <summary>Shows the report's text.</summary>
    Public Class CrystalReportViewer
        Inherits UserControl
        Private ReadOnly mText As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill, .WordWrap = False}
        Private mSource As Object
        Public Property ActiveViewIndex As Integer
        ''' <summary>
        ''' DisplayGroupTree is only stored in this stub and shows or hides nothing, unlike the
        ''' Crystal viewer, which shows or hides its group tree panel by it.
        ''' </summary>
        Public Property DisplayGroupTree As Boolean

        Public Sub New()
            Controls.Add(mText)
        End Sub

        Public Property ReportSource As Object
            Get
                Return mSource
            End Get
            Set(ByVal value As Object)
                mSource = value
                ' Any value other than a ReportClass, such as a report file path, shows empty text
                ' in this stub, while the Crystal viewer also loads and shows a report given by
                ' its path.
                mText.Text = If(TypeOf value Is CrystalDecisions.CrystalReports.Engine.ReportClass, CType(value, CrystalDecisions.CrystalReports.Engine.ReportClass).ToText(), "")
            End Set
        End Property
    End Class
End Namespace
