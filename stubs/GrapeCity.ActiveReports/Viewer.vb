' Plain stand-in for the ActiveReports report library (GrapeCity.ActiveReports): a report renderer
' cannot be had here. Viewer shows its Document's page lines, page after page with a blank line
' between, in a read-only multiline TextBox (IPAGothic) under a real ToolStrip docked at the top.
' Keys pressed inside it raise its KeyDown. ReportViewer and TableOfContents are plain settings.

Namespace GrapeCity.ActiveReports.Viewer.Win

    Public Class Viewer
        Inherits UserControl

        Private ReadOnly mBox As New System.Windows.Forms.TextBox
        Private mDocument As Global.GrapeCity.ActiveReports.Document.SectionDocument

        Public ReadOnly Property ReportViewer As New ReportViewer
        Public ReadOnly Property TableOfContents As New TableOfContents
        Public ReadOnly Property Toolbar As New ViewerToolbar

        Public Sub New()
            mBox.Multiline = True
            mBox.ReadOnly = True
            mBox.WordWrap = False
            mBox.ScrollBars = ScrollBars.Both
            mBox.Dock = DockStyle.Fill
            mBox.Font = New Font("IPAGothic", 9.0!)
            AddHandler mBox.KeyDown, Sub(sender As Object, e As KeyEventArgs) OnKeyDown(e)
            Controls.Add(mBox)
            Controls.Add(Toolbar.ToolStrip)
        End Sub

        ''' <summary>The document shown; its pages are shown again each time its report runs.</summary>
        Public Property Document As Global.GrapeCity.ActiveReports.Document.SectionDocument
            Get
                Return mDocument
            End Get
            Set(ByVal value As Global.GrapeCity.ActiveReports.Document.SectionDocument)
                If mDocument IsNot Nothing Then RemoveHandler mDocument.PagesChanged, AddressOf ShowPages
                mDocument = value
                If mDocument IsNot Nothing Then AddHandler mDocument.PagesChanged, AddressOf ShowPages
                ShowPages(Me, EventArgs.Empty)
            End Set
        End Property

        Private Sub ShowPages(ByVal sender As Object, ByVal e As EventArgs)
            Dim lines As New List(Of String)
            If mDocument IsNot Nothing Then
                For Each page As String() In mDocument.Pages
                    If lines.Count > 0 Then lines.Add("")
                    lines.AddRange(page)
                Next
            End If
            mBox.Lines = lines.ToArray()
        End Sub
    End Class

    ''' <summary>Plain view settings, kept and not acted on.</summary>
    Public Class ReportViewer
        Public Property CurrentPage As Integer
        Public Property MultiplePageCols As Integer
        Public Property MultiplePageRows As Integer
        Public Property ViewType As Global.GrapeCity.Viewer.Common.Model.ViewType
        Public Property Zoom As Single
    End Class

    ''' <summary>Plain settings of the table-of-contents pane (there is no pane).</summary>
    Public Class TableOfContents
        Public Property Text As String
        Public Property Width As Integer
    End Class

    Public Class ViewerToolbar
        Public ReadOnly Property ToolStrip As New System.Windows.Forms.ToolStrip With {.Dock = DockStyle.Top}
    End Class

End Namespace

Namespace GrapeCity.Viewer.Common.Model

    Public Enum ViewType
        Normal
    End Enum

End Namespace
