''' <summary>
''' The inventory report (one line per row of the report table): page header lines with the title
''' and the column captions, and a detail line with one TextBox per column. Widths are in character
''' cells (a full-width character takes two), so each caption sits over its column.
''' </summary>
Public Class RptH2552MHOut
    Inherits GrapeCity.ActiveReports.SectionReport

    ''' <summary>
    ''' Calls InitializeComponent, which reads gHeaderTitle once and trims it into lblTitle. A title
    ''' assigned after the report is constructed does not reach the printed header, so callers must
    ''' set gHeaderTitle before creating the report.
    ''' </summary>
    Public Sub New()
        ' Visual Basic requires the base SectionReport constructor to be the first statement.
        ' InitializeComponent then fills a fully built report, adding PageHeader1, PageHeader2 and
        ' Detail1 to Sections in that order.
        MyBase.New()
        InitializeComponent()
    End Sub

    'メモ: 以下のプロシージャはレポート デザイナーの形式で書いています。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PageHeader1 = New GrapeCity.ActiveReports.SectionReportModel.PageHeader()
        Me.PageHeader2 = New GrapeCity.ActiveReports.SectionReportModel.PageHeader()
        Me.Detail1 = New GrapeCity.ActiveReports.SectionReportModel.Detail()
        Me.lblTitle = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lblTENPO_CD = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lblTENPO_NM = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lblBUMON_CD = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lblBUMON_NM = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lblST_SDKIN = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lblST_DUMIP = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lblST_DUMIE = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lblSIIRE = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lblSIIREHEN = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lblIDOIRI = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lblIDODE = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lblDUMIP = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lblKUZUSIP = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lblDUMIE = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lblKUZUSIE = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lblURI = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lblURIHEN = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lblARARI = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lblET_SDKIN = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lblET_DUMIP = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lblET_DUMIE = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lblRIEKI_DUMIP = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lblRIEKI_DUMIE = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.txtTENPO_CD = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtTENPO_NM = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtBUMON_CD = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtBUMON_NM = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtST_SDKIN = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtST_DUMIP = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtST_DUMIE = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtSIIRE = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtSIIREHEN = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtIDOIRI = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtIDODE = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtDUMIP = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtKUZUSIP = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtDUMIE = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtKUZUSIE = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtURI = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtURIHEN = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtARARI = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtET_SDKIN = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtET_DUMIP = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtET_DUMIE = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtRIEKI_DUMIP = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.txtRIEKI_DUMIE = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        '
        'PageHeader1
        '
        Me.PageHeader1.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ReportControl() {Me.lblTitle})
        '
        'PageHeader2
        '
        Me.PageHeader2.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ReportControl() {Me.lblTENPO_CD, Me.lblTENPO_NM, Me.lblBUMON_CD, Me.lblBUMON_NM, Me.lblST_SDKIN, Me.lblST_DUMIP, Me.lblST_DUMIE, Me.lblSIIRE, Me.lblSIIREHEN, Me.lblIDOIRI, Me.lblIDODE, Me.lblDUMIP, Me.lblKUZUSIP, Me.lblDUMIE, Me.lblKUZUSIE, Me.lblURI, Me.lblURIHEN, Me.lblARARI, Me.lblET_SDKIN, Me.lblET_DUMIP, Me.lblET_DUMIE, Me.lblRIEKI_DUMIP, Me.lblRIEKI_DUMIE})
        '
        'Detail1
        '
        Me.Detail1.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ReportControl() {Me.txtTENPO_CD, Me.txtTENPO_NM, Me.txtBUMON_CD, Me.txtBUMON_NM, Me.txtST_SDKIN, Me.txtST_DUMIP, Me.txtST_DUMIE, Me.txtSIIRE, Me.txtSIIREHEN, Me.txtIDOIRI, Me.txtIDODE, Me.txtDUMIP, Me.txtKUZUSIP, Me.txtDUMIE, Me.txtKUZUSIE, Me.txtURI, Me.txtURIHEN, Me.txtARARI, Me.txtET_SDKIN, Me.txtET_DUMIP, Me.txtET_DUMIE, Me.txtRIEKI_DUMIP, Me.txtRIEKI_DUMIE})
        '
        'lblTitle
        '
        Me.lblTitle.Text = Trim(gHeaderTitle)
        Me.lblTitle.Width = 100
        '
        'lblTENPO_CD
        '
        Me.lblTENPO_CD.Text = "店舗"
        Me.lblTENPO_CD.Width = 6
        '
        'lblTENPO_NM
        '
        Me.lblTENPO_NM.Text = "店舗名"
        Me.lblTENPO_NM.Width = 16
        '
        'lblBUMON_CD
        '
        Me.lblBUMON_CD.Text = "部門"
        Me.lblBUMON_CD.Width = 6
        '
        'lblBUMON_NM
        '
        Me.lblBUMON_NM.Text = "部門名"
        Me.lblBUMON_NM.Width = 14
        '
        'lblST_SDKIN
        '
        Me.lblST_SDKIN.Text = "期首在庫(売価)"
        Me.lblST_SDKIN.Width = 16
        '
        'lblST_DUMIP
        '
        Me.lblST_DUMIP.Text = "期首在庫(値入P)"
        Me.lblST_DUMIP.Width = 16
        '
        'lblST_DUMIE
        '
        Me.lblST_DUMIE.Text = "期首在庫(値入E)"
        Me.lblST_DUMIE.Width = 16
        '
        'lblSIIRE
        '
        Me.lblSIIRE.Text = "仕入"
        Me.lblSIIRE.Width = 12
        '
        'lblSIIREHEN
        '
        Me.lblSIIREHEN.Text = "仕入返品"
        Me.lblSIIREHEN.Width = 12
        '
        'lblIDOIRI
        '
        Me.lblIDOIRI.Text = "移動入"
        Me.lblIDOIRI.Width = 12
        '
        'lblIDODE
        '
        Me.lblIDODE.Text = "移動出"
        Me.lblIDODE.Width = 12
        '
        'lblDUMIP
        '
        Me.lblDUMIP.Text = "値入P"
        Me.lblDUMIP.Width = 12
        '
        'lblKUZUSIP
        '
        Me.lblKUZUSIP.Text = "崩しP"
        Me.lblKUZUSIP.Width = 12
        '
        'lblDUMIE
        '
        Me.lblDUMIE.Text = "値入E"
        Me.lblDUMIE.Width = 12
        '
        'lblKUZUSIE
        '
        Me.lblKUZUSIE.Text = "崩しE"
        Me.lblKUZUSIE.Width = 12
        '
        'lblURI
        '
        Me.lblURI.Text = "売上"
        Me.lblURI.Width = 12
        '
        'lblURIHEN
        '
        Me.lblURIHEN.Text = "売上返品"
        Me.lblURIHEN.Width = 12
        '
        'lblARARI
        '
        Me.lblARARI.Text = "粗利"
        Me.lblARARI.Width = 12
        '
        'lblET_SDKIN
        '
        Me.lblET_SDKIN.Text = "期末在庫(売価)"
        Me.lblET_SDKIN.Width = 16
        '
        'lblET_DUMIP
        '
        Me.lblET_DUMIP.Text = "期末在庫(値入P)"
        Me.lblET_DUMIP.Width = 16
        '
        'lblET_DUMIE
        '
        Me.lblET_DUMIE.Text = "期末在庫(値入E)"
        Me.lblET_DUMIE.Width = 16
        '
        'lblRIEKI_DUMIP
        '
        Me.lblRIEKI_DUMIP.Text = "利益P"
        Me.lblRIEKI_DUMIP.Width = 12
        '
        'lblRIEKI_DUMIE
        '
        Me.lblRIEKI_DUMIE.Text = "利益E"
        Me.lblRIEKI_DUMIE.Width = 12
        '
        'txtTENPO_CD
        '
        Me.txtTENPO_CD.DataField = "TENPO_CD"
        Me.txtTENPO_CD.Width = 6
        '
        'txtTENPO_NM
        '
        Me.txtTENPO_NM.DataField = "TENPO_NM"
        Me.txtTENPO_NM.Width = 16
        '
        'txtBUMON_CD
        '
        Me.txtBUMON_CD.DataField = "BUMON_CD"
        Me.txtBUMON_CD.Width = 6
        '
        'txtBUMON_NM
        '
        Me.txtBUMON_NM.DataField = "BUMON_NM"
        Me.txtBUMON_NM.Width = 14
        '
        'txtST_SDKIN
        '
        Me.txtST_SDKIN.DataField = "ST_SDKIN"
        Me.txtST_SDKIN.Width = 16
        '
        'txtST_DUMIP
        '
        Me.txtST_DUMIP.DataField = "ST_DUMIP"
        Me.txtST_DUMIP.Width = 16
        '
        'txtST_DUMIE
        '
        Me.txtST_DUMIE.DataField = "ST_DUMIE"
        Me.txtST_DUMIE.Width = 16
        '
        'txtSIIRE
        '
        Me.txtSIIRE.DataField = "SIIRE"
        Me.txtSIIRE.Width = 12
        '
        'txtSIIREHEN
        '
        Me.txtSIIREHEN.DataField = "SIIREHEN"
        Me.txtSIIREHEN.Width = 12
        '
        'txtIDOIRI
        '
        Me.txtIDOIRI.DataField = "IDOIRI"
        Me.txtIDOIRI.Width = 12
        '
        'txtIDODE
        '
        Me.txtIDODE.DataField = "IDODE"
        Me.txtIDODE.Width = 12
        '
        'txtDUMIP
        '
        Me.txtDUMIP.DataField = "DUMIP"
        Me.txtDUMIP.Width = 12
        '
        'txtKUZUSIP
        '
        Me.txtKUZUSIP.DataField = "KUZUSIP"
        Me.txtKUZUSIP.Width = 12
        '
        'txtDUMIE
        '
        Me.txtDUMIE.DataField = "DUMIE"
        Me.txtDUMIE.Width = 12
        '
        'txtKUZUSIE
        '
        Me.txtKUZUSIE.DataField = "KUZUSIE"
        Me.txtKUZUSIE.Width = 12
        '
        'txtURI
        '
        Me.txtURI.DataField = "URI"
        Me.txtURI.Width = 12
        '
        'txtURIHEN
        '
        Me.txtURIHEN.DataField = "URIHEN"
        Me.txtURIHEN.Width = 12
        '
        'txtARARI
        '
        Me.txtARARI.DataField = "ARARI"
        Me.txtARARI.Width = 12
        '
        'txtET_SDKIN
        '
        Me.txtET_SDKIN.DataField = "ET_SDKIN"
        Me.txtET_SDKIN.Width = 16
        '
        'txtET_DUMIP
        '
        Me.txtET_DUMIP.DataField = "ET_DUMIP"
        Me.txtET_DUMIP.Width = 16
        '
        'txtET_DUMIE
        '
        Me.txtET_DUMIE.DataField = "ET_DUMIE"
        Me.txtET_DUMIE.Width = 16
        '
        'txtRIEKI_DUMIP
        '
        Me.txtRIEKI_DUMIP.DataField = "RIEKI_DUMIP"
        Me.txtRIEKI_DUMIP.Width = 12
        '
        'txtRIEKI_DUMIE
        '
        Me.txtRIEKI_DUMIE.DataField = "RIEKI_DUMIE"
        Me.txtRIEKI_DUMIE.Width = 12
        '
        'RptH2552MHOut
        '
        Me.Sections.Add(Me.PageHeader1)
        Me.Sections.Add(Me.PageHeader2)
        Me.Sections.Add(Me.Detail1)
    End Sub

    ''' <summary>
    ''' Holds only lblTitle. It is added to Sections before PageHeader2, so the title line prints
    ''' above the caption line.
    ''' </summary>
    Friend WithEvents PageHeader1 As GrapeCity.ActiveReports.SectionReportModel.PageHeader
    Friend WithEvents PageHeader2 As GrapeCity.ActiveReports.SectionReportModel.PageHeader
    ''' <summary>
    ''' The row that repeats for each record. InitializeComponent assigns no data source, so every
    ''' TextBox DataField must match a column name in whatever source the report is run against.
    ''' </summary>
    Friend WithEvents Detail1 As GrapeCity.ActiveReports.SectionReportModel.Detail
    ''' <summary>
    ''' Is 100 cells wide, while the 23 columns together take 294 cells: 6+16+6+14, three of 16,
    ''' eleven of 12, three of 16, and two of 12.
    ''' </summary>
    Friend WithEvents lblTitle As GrapeCity.ActiveReports.SectionReportModel.Label
    ''' <summary>
    ''' Each caption label pairs with the TextBox of the same suffix and is given the same width. If
    ''' you change one width, change its partner too, or the caption stops lining up with its
    ''' column.
    ''' </summary>
    Friend WithEvents lblTENPO_CD As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents lblTENPO_NM As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents lblBUMON_CD As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents lblBUMON_NM As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents lblST_SDKIN As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents lblST_DUMIP As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents lblST_DUMIE As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents lblSIIRE As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents lblSIIREHEN As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents lblIDOIRI As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents lblIDODE As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents lblDUMIP As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents lblKUZUSIP As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents lblDUMIE As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents lblKUZUSIE As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents lblURI As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents lblURIHEN As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents lblARARI As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents lblET_SDKIN As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents lblET_DUMIP As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents lblET_DUMIE As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents lblRIEKI_DUMIP As GrapeCity.ActiveReports.SectionReportModel.Label
    Friend WithEvents lblRIEKI_DUMIE As GrapeCity.ActiveReports.SectionReportModel.Label
    ''' <summary>
    ''' Each TextBox's DataField equals its own name without the txt prefix. Renaming a source
    ''' column therefore means changing both the DataField string and, to keep the naming rule, the
    ''' field name.
    ''' </summary>
    Friend WithEvents txtTENPO_CD As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents txtTENPO_NM As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents txtBUMON_CD As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents txtBUMON_NM As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents txtST_SDKIN As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents txtST_DUMIP As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents txtST_DUMIE As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents txtSIIRE As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents txtSIIREHEN As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents txtIDOIRI As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents txtIDODE As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents txtDUMIP As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents txtKUZUSIP As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents txtDUMIE As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents txtKUZUSIE As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents txtURI As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents txtURIHEN As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents txtARARI As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents txtET_SDKIN As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents txtET_DUMIP As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents txtET_DUMIE As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents txtRIEKI_DUMIP As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Friend WithEvents txtRIEKI_DUMIE As GrapeCity.ActiveReports.SectionReportModel.TextBox
End Class
