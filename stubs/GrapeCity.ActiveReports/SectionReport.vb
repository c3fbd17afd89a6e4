' Plain stand-in for the ActiveReports report library (GrapeCity.ActiveReports): a report renderer
' cannot be had here. SectionReport lays its sections out as lines of text: each section gives one
' line, its controls' texts left to right, each control cut and padded to its Width in characters
' (a full-width character takes two). The page header lines start each page, one detail line
' follows per data row, and a page holds LinesPerPage lines.

Namespace GrapeCity.ActiveReports

    ''' <summary>A report: its sections, the data they show, and the pages Run lays out.</summary>
    Public Class SectionReport
        Public Property DataSource As Object
        Public ReadOnly Property Document As New Global.GrapeCity.ActiveReports.Document.SectionDocument
        Public ReadOnly Property Sections As New List(Of SectionReportModel.Section)

        Public Sub Run()
            Run(False)
        End Sub

        ''' <summary>Lays the pages out into Document.Pages; the flag is not used by this stand-in.</summary>
        Public Sub Run(ByVal flag As Boolean)
            Dim header As New List(Of String)
            For Each s As SectionReportModel.Section In Sections
                If TypeOf s Is SectionReportModel.PageHeader Then header.Add(s.LineFor(Nothing))
            Next
            Dim pages As List(Of String()) = Document.Pages
            pages.Clear()
            Dim page As New List(Of String)(header)
            Dim details As Integer = 0
            Dim table As DataTable = TryCast(DataSource, DataTable)
            If table IsNot Nothing Then
                For Each row As DataRow In table.Rows
                    For Each s As SectionReportModel.Section In Sections
                        If TypeOf s Is SectionReportModel.Detail Then
                            If page.Count >= LinesPerPage AndAlso details > 0 Then
                                pages.Add(page.ToArray())
                                page = New List(Of String)(header)
                                details = 0
                            End If
                            page.Add(s.LineFor(row))
                            details += 1
                        End If
                    Next
                Next
            End If
            pages.Add(page.ToArray())
            Document.OnPagesChanged()
        End Sub
    End Class

    ''' <summary>The plain layout rules shared by the report, viewer, printer and PDF writer.</summary>
    Friend Module PlainLayout
        Friend Const LinesPerPage As Integer = 50

        ''' <summary>Width of a text in character cells: half-width characters 1, others 2.</summary>
        Friend Function Cells(ByVal text As String) As Integer
            Dim n As Integer = 0
            For Each c As Char In text
                Dim code As Integer = Convert.ToInt32(c)
                n += If(code < &H100 OrElse (code >= &HFF61 AndAlso code <= &HFF9F), 1, 2)
            Next
            Return n
        End Function

        ''' <summary>The widest line of all pages, in cells (at least 1).</summary>
        Friend Function MaxCells(ByVal pages As List(Of String())) As Integer
            Dim m As Integer = 1
            For Each p As String() In pages
                For Each line As String In p
                    m = Math.Max(m, Cells(line))
                Next
            Next
            Return m
        End Function
    End Module

End Namespace

Namespace GrapeCity.ActiveReports.SectionReportModel

    ''' <summary>A band of the report; it gives one line of text.</summary>
    Public MustInherit Class Section
        Public ReadOnly Property Controls As New List(Of ReportControl)

        Friend Function LineFor(ByVal row As DataRow) As String
            Dim sb As New System.Text.StringBuilder
            For Each c As ReportControl In Controls
                Dim text As String = c.TextFor(row)
                Do While Cells(text) > c.Width - 1 AndAlso text.Length > 0
                    text = text.Substring(0, text.Length - 1)
                Loop
                sb.Append(text).Append(" "c, Math.Max(0, c.Width - Cells(text)))
            Next
            Return sb.ToString().TrimEnd()
        End Function
    End Class

    ''' <summary>Its line starts every page.</summary>
    Public Class PageHeader
        Inherits Section
    End Class

    ''' <summary>Gives one line per data row.</summary>
    Public Class Detail
        Inherits Section
    End Class

    ''' <summary>A text on a section line; Width is in character cells (the text is cut to Width - 1).</summary>
    Public MustInherit Class ReportControl
        Public Property Text As String = ""
        Public Property Width As Integer = 10

        Friend Overridable Function TextFor(ByVal row As DataRow) As String
            Return Text
        End Function
    End Class

    Public Class Label
        Inherits ReportControl
    End Class

    ''' <summary>Shows the row's DataField value (blank when the table lacks it), or Text without a DataField.</summary>
    Public Class TextBox
        Inherits ReportControl
        Public Property DataField As String = ""

        Friend Overrides Function TextFor(ByVal row As DataRow) As String
            If DataField = "" Then Return Text
            If row Is Nothing OrElse Not row.Table.Columns.Contains(DataField) Then Return ""
            Return Convert.ToString(row(DataField))
        End Function
    End Class

End Namespace
