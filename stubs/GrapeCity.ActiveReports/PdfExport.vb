' Plain stand-in for the ActiveReports report library (GrapeCity.ActiveReports): a report renderer
' cannot be had here. PdfExport writes a document's page lines to a plain PDF file: A4 landscape,
' one PDF page per report page, one text object per line, in the predefined Japanese font
' HeiseiKakuGo-W5 (Type0, UniJIS-UCS2-H, text as UTF-16BE hex strings), nothing embedded; the font
' size makes the widest line and LinesPerPage lines fit. Security is kept and not applied.

Imports System.Globalization

Namespace GrapeCity.ActiveReports.Export.Pdf.Section

    <Flags()>
    Public Enum PdfPermissions
        AllowPrint = 1
        AllowModify = 2
        AllowCopy = 4
        AllowModifyAnnotations = 8
        AllowFillIn = 16
        AllowAccessibleReaders = 32
        AllowAssembly = 64
    End Enum

    Public Class PdfSecurity
        Public Property Permissions As PdfPermissions
    End Class

    Public Class PdfExport
        Inherits System.ComponentModel.Component

        Public ReadOnly Property Security As New PdfSecurity

        ''' <summary>Writes the document's pages to the PDF file at filePath (replacing it).</summary>
        Public Sub Export(ByVal document As Global.GrapeCity.ActiveReports.Document.SectionDocument, ByVal filePath As String)
            Const PageW As Double = 842, PageH As Double = 595, Margin As Double = 36
            Dim pages As List(Of String()) = document.Pages
            ' Unlike ActiveReports, which draws each control in the font and at the place the
            ' report's layout sets, this stub picks one font size for the whole document, at most
            ' 10 points.
            Dim size As Double = Math.Min(10.0, Math.Min((PageW - 2 * Margin) / (MaxCells(pages) * 0.5), (PageH - 2 * Margin) / (LinesPerPage * 1.2)))

            Dim objs As New List(Of String)
            Dim kids As New System.Text.StringBuilder
            For i As Integer = 0 To pages.Count - 1
                kids.Append(6 + 2 * i).Append(" 0 R ")
            Next
            objs.Add("<< /Type /Catalog /Pages 2 0 R >>")
            objs.Add("<< /Type /Pages /Kids [" & kids.ToString() & "] /Count " & pages.Count &
                     " /MediaBox [0 0 " & Num(PageW) & " " & Num(PageH) & "] /Resources << /Font << /F1 3 0 R >> >> >>")
            objs.Add("<< /Type /Font /Subtype /Type0 /BaseFont /HeiseiKakuGo-W5 /Encoding /UniJIS-UCS2-H /DescendantFonts [4 0 R] >>")
            objs.Add("<< /Type /Font /Subtype /CIDFontType0 /BaseFont /HeiseiKakuGo-W5" &
                     " /CIDSystemInfo << /Registry (Adobe) /Ordering (Japan1) /Supplement 2 >>" &
                     " /FontDescriptor 5 0 R /DW 1000 /W [1 95 500 231 632 500] >>")
            objs.Add("<< /Type /FontDescriptor /FontName /HeiseiKakuGo-W5 /Flags 4 /FontBBox [-92 -250 1010 922]" &
                     " /ItalicAngle 0 /Ascent 880 /Descent -120 /CapHeight 737 /StemV 93 >>")
            For i As Integer = 0 To pages.Count - 1
                Dim content As New System.Text.StringBuilder
                Dim lines As String() = pages(i)
                For j As Integer = 0 To lines.Length - 1
                    If lines(j) = "" Then Continue For
                    content.Append("BT /F1 ").Append(Num(size)).Append(" Tf ").Append(Num(Margin)).Append(" ")
                    content.Append(Num(PageH - Margin - size - j * size * 1.2)).Append(" Td <")
                    For Each c As Char In lines(j)
                        content.Append(Convert.ToInt32(c).ToString("X4"))
                    Next
                    content.Append("> Tj ET").Append(vbLf)
                Next
                objs.Add("<< /Type /Page /Parent 2 0 R /Contents " & (7 + 2 * i) & " 0 R >>")
                objs.Add("<< /Length " & content.Length & " >>" & vbLf & "stream" & vbLf & content.ToString() & "endstream")
            Next

            Dim pdf As New System.Text.StringBuilder("%PDF-1.4" & vbLf)
            Dim offsets As New List(Of Integer)
            For i As Integer = 0 To objs.Count - 1
                offsets.Add(pdf.Length)
                pdf.Append(i + 1).Append(" 0 obj" & vbLf).Append(objs(i)).Append(vbLf & "endobj" & vbLf)
            Next
            Dim xref As Integer = pdf.Length
            pdf.Append("xref" & vbLf & "0 ").Append(objs.Count + 1).Append(vbLf & "0000000000 65535 f " & vbLf)
            For Each o As Integer In offsets
                pdf.Append(o.ToString("0000000000")).Append(" 00000 n " & vbLf)
            Next
            pdf.Append("trailer" & vbLf & "<< /Size ").Append(objs.Count + 1).Append(" /Root 1 0 R >>" & vbLf)
            pdf.Append("startxref" & vbLf).Append(xref).Append(vbLf & "%%EOF" & vbLf)
            System.IO.File.WriteAllText(filePath, pdf.ToString(), System.Text.Encoding.ASCII)
        End Sub

        Private Shared Function Num(ByVal value As Double) As String
            Return value.ToString("0.##", CultureInfo.InvariantCulture)
        End Function
    End Class

End Namespace
