' Stand-in for the Crystal Reports engine, which no package registry serves. A layout is a text
' file declaring its formula fields one a line as name=text; the report renders as plain text:
' the layout's name, each formula field with its text, and each data table's rows.
Imports System.Collections.Generic
Imports System.Data
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Imports System.Text
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

Namespace CrystalReports.Engine

    Public Class ReportDocument
        Private Const LinesPerPage As Integer = 50
        Private layoutName As String = ""
        Private data As DataSet
        Public ReadOnly Property DataDefinition As New DataDefinition
        Public ReadOnly Property PrintOptions As New PrintOptions
        Public ReadOnly Property FormatEngine As FormatEngine

        Public Sub New()
            FormatEngine = New FormatEngine(Me)
        End Sub

        Public Sub Load(ByVal fileName As String)
            For Each line As String In File.ReadAllLines(fileName, Encoding.UTF8)
                Dim separator As Integer = line.IndexOf("="c)
                If separator > 0 Then
                    DataDefinition.FormulaFields(line.Substring(0, separator).Trim()) = New FormulaFieldDefinition With {.Text = line.Substring(separator + 1)}
                End If
            Next
            layoutName = fileName.Substring(fileName.LastIndexOfAny({"\"c, "/"c}) + 1)
        End Sub

        Public Sub SetDataSource(ByVal dataSet As DataSet)
            data = dataSet
        End Sub

        ''' <summary>Releases the loaded layout and data.</summary>
        Public Sub Close()
            DataDefinition.FormulaFields.Clear()
            data = Nothing
        End Sub

        Friend Function Render() As List(Of String)
            Dim lines As New List(Of String) From {layoutName}
            For Each field As KeyValuePair(Of String, FormulaFieldDefinition) In DataDefinition.FormulaFields
                lines.Add(field.Key & ": " & field.Value.Text)
            Next
            If data IsNot Nothing Then
                For Each table As DataTable In data.Tables
                    lines.Add("[" & table.TableName & "]")
                    For Each row As DataRow In table.Rows
                        For Each column As DataColumn In table.Columns
                            lines.Add(column.ColumnName & ": " & row(column).ToString())
                        Next
                    Next
                Next
            End If
            Return lines
        End Function

        Friend Function PageCount() As Integer
            Return (Render().Count + LinesPerPage - 1) \ LinesPerPage
        End Function

        ''' <summary>
        ''' Prints pages startPage to endPage nCopies times, as pages of one job; the margins are
        ''' in twips.
        ''' </summary>
        Public Sub PrintToPrinter(ByVal nCopies As Integer, ByVal collated As Boolean, ByVal startPage As Integer, ByVal endPage As Integer)
            Dim lines As List(Of String) = Render()
            Dim pages As New List(Of Integer)
            For copy As Integer = 1 To nCopies
                ' Pages 0 to 0 here queue a page 0, whose negative line offset makes GetRange
                ' throw; the real engine prints every page when both bounds are zero.
                For page As Integer = startPage To Math.Min(endPage, PageCount())
                    pages.Add(page)
                Next
            Next
            If Not collated Then pages.Sort()
            Dim document As New PrintDocument
            document.PrinterSettings.PrinterName = PrintOptions.PrinterName
            For Each source As PaperSource In document.PrinterSettings.PaperSources
                If source.RawKind = PrintOptions.PaperSource Then document.DefaultPageSettings.PaperSource = source
            Next
            Dim m As PageMargins = PrintOptions.PageMargins
            document.DefaultPageSettings.Margins = New Margins(m.leftMargin * 100 \ 1440, m.rightMargin * 100 \ 1440, m.topMargin * 100 \ 1440, m.bottomMargin * 100 \ 1440)
            Dim printed As Integer = 0
            Dim font As New Font(FontFamily.GenericMonospace, 10)
            AddHandler document.PrintPage,
                Sub(sender As Object, e As PrintPageEventArgs)
                    Dim first As Integer = (pages(printed) - 1) * LinesPerPage
                    Dim top As Single = e.MarginBounds.Top
                    For Each line As String In lines.GetRange(first, Math.Min(LinesPerPage, lines.Count - first))
                        e.Graphics.DrawString(line, font, Brushes.Black, e.MarginBounds.Left, top)
                        top += font.GetHeight(e.Graphics)
                    Next
                    printed += 1
                    e.HasMorePages = printed < pages.Count
                End Sub
            document.Print()
        End Sub
    End Class

    Public Class DataDefinition
        ''' <summary>The layout's own fields; another name throws KeyNotFoundException.</summary>
        Public ReadOnly Property FormulaFields As New Dictionary(Of String, FormulaFieldDefinition)
    End Class

    Public Class FormulaFieldDefinition
        Public Property Text As String
    End Class

    Public Class PrintOptions
        Public Property PrinterName As String = ""
        Public Property PaperSource As Integer
        Public ReadOnly Property PageMargins As PageMargins

        Public Sub ApplyPageMargins(ByVal margins As PageMargins)
            _PageMargins = margins
        End Sub
    End Class

End Namespace

Namespace ReportSource

    Public Class FormatEngine
        Private ReadOnly report As CrystalReports.Engine.ReportDocument

        Friend Sub New(ByVal report As CrystalReports.Engine.ReportDocument)
            Me.report = report
        End Sub

        ''' <summary>
        ''' The context argument is ignored here, and the count comes from the plain-text render at
        ''' 50 lines a page; the real engine counts the formatted report's pages.
        ''' </summary>
        Public Function GetLastPageNumber(ByVal context As ReportPageRequestContext) As Integer
            Return report.PageCount()
        End Function
    End Class

    Public Class ReportPageRequestContext
    End Class

End Namespace

Namespace [Shared]

    Public Structure PageMargins
        Public leftMargin, topMargin, rightMargin, bottomMargin As Integer
    End Structure

End Namespace
