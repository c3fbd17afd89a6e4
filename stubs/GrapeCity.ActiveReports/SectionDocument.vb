' Plain stand-in for the ActiveReports report library (GrapeCity.ActiveReports): a report renderer
' cannot be had here. SectionDocument holds the pages SectionReport.Run lays out (each page an array
' of text lines); its Printer is a PrintDocument that draws one report page per printed page in
' IPAGothic, along the long side of the sheet, the font sized so the widest line and LinesPerPage
' lines fit the margins.
' PrintExtension.Print prints a document through it, after a PrintDialog when asked.

Imports System.Drawing.Printing

Namespace GrapeCity.ActiveReports.Document

    ''' <summary>The laid-out report: Pages, and the Printer that prints them.</summary>
    Public Class SectionDocument
        ''' <summary>One entry per page: the page's lines, top to bottom.</summary>
        Public ReadOnly Property Pages As New List(Of String())
        Public ReadOnly Property Printer As Printer

        Friend Event PagesChanged As EventHandler

        Public Sub New()
            Printer = New Printer(Me)
        End Sub

        Friend Sub OnPagesChanged()
            RaiseEvent PagesChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>Prints the document's pages (the PrintRange pages when SomePages is chosen).</summary>
    Public Class Printer
        Inherits PrintDocument

        Private ReadOnly mDocument As SectionDocument
        Private mPage As Integer
        Private mLast As Integer
        Private mCells As Integer

        Friend Sub New(ByVal document As SectionDocument)
            mDocument = document
        End Sub

        Public Property PrinterName As String
            Get
                Return PrinterSettings.PrinterName
            End Get
            Set(ByVal value As String)
                PrinterSettings.PrinterName = value
            End Set
        End Property

        Protected Overrides Sub OnBeginPrint(ByVal e As PrintEventArgs)
            mPage = 0
            mLast = mDocument.Pages.Count - 1
            If PrinterSettings.PrintRange = PrintRange.SomePages Then
                mPage = Math.Max(0, PrinterSettings.FromPage - 1)
                mLast = Math.Min(mLast, PrinterSettings.ToPage - 1)
            End If
            mCells = MaxCells(mDocument.Pages)
            MyBase.OnBeginPrint(e)
        End Sub

        Protected Overrides Sub OnPrintPage(ByVal e As PrintPageEventArgs)
            MyBase.OnPrintPage(e)
            Dim g As Graphics = e.Graphics
            ' Drawn in points: Mono puts its default 1/100-inch units down as points, but honours
            ' GraphicsUnit.Point. The font is sized by measuring, which agrees with what is drawn.
            g.PageUnit = GraphicsUnit.Point
            Dim state As Drawing2D.GraphicsState = g.Save()
            Dim area As Rectangle = e.MarginBounds
            Dim w As Single = area.Width * 0.72!, h As Single = area.Height * 0.72!
            If h > w Then
                ' A portrait sheet: the lines run along its long side (Mono prints no landscape).
                g.TranslateTransform(area.Right * 0.72!, area.Top * 0.72!)
                g.RotateTransform(90)
                w = area.Height * 0.72!
                h = area.Width * 0.72!
            Else
                g.TranslateTransform(area.Left * 0.72!, area.Top * 0.72!)
            End If
            If mPage <= mLast Then
                Dim cell As SizeF
                Using f As New Font("IPAGothic", 10.0!, GraphicsUnit.Point)
                    cell = g.MeasureString(New String("0"c, mCells), f, PointF.Empty, StringFormat.GenericTypographic)
                End Using
                ' At most 10 points; smaller when the widest line or LinesPerPage lines need it.
                Dim scale As Single = Math.Min(1.0!, Math.Min(w / cell.Width, h / (LinesPerPage * cell.Height)))
                Dim cellWidth As Single = cell.Width * scale / mCells
                Using f As New Font("IPAGothic", 10.0! * scale, GraphicsUnit.Point)
                    Dim lines As String() = mDocument.Pages(mPage)
                    For i As Integer = 0 To lines.Length - 1
                        ' Each run of non-blanks goes at its own cell: Mono's print advance for
                        ' full-width glyphs is not two cells, so whole lines would drift.
                        For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(lines(i), "[^ ]+")
                            g.DrawString(m.Value, f, Brushes.Black, Cells(lines(i).Substring(0, m.Index)) * cellWidth, i * cell.Height * scale, StringFormat.GenericTypographic)
                        Next
                    Next
                End Using
            End If
            g.Restore(state)
            mPage += 1
            e.HasMorePages = mPage <= mLast
        End Sub
    End Class

End Namespace

Namespace GrapeCity.ActiveReports

    Public NotInheritable Class PrintExtension
        ''' <summary>
        ''' Prints the document's pages through document.Printer; with showPrintDialog a PrintDialog
        ''' comes first and only OK prints; showProgressDialog shows the printing status dialog.
        ''' </summary>
        Public Shared Sub Print(ByVal document As Global.GrapeCity.ActiveReports.Document.SectionDocument, ByVal showPrintDialog As Boolean, ByVal showProgressDialog As Boolean)
            Dim printer As Global.GrapeCity.ActiveReports.Document.Printer = document.Printer
            If showPrintDialog Then
                Using dlg As New PrintDialog
                    dlg.Document = printer
                    If dlg.ShowDialog() <> DialogResult.OK Then Return
                End Using
            End If
            If showProgressDialog Then
                printer.PrintController = New PrintControllerWithStatusDialog(New StandardPrintController)
            Else
                printer.PrintController = New StandardPrintController
            End If
            printer.Print()
        End Sub
    End Class

End Namespace
