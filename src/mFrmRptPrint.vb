' Previews, prints or exports to PDF an RptH2552MHOut report built from gobjDT, with the mode
' chosen by gintPrintType when the form loads. Preview mode starts a background thread that
' marshals the report run back onto the viewer's UI thread. Print and PDF modes run the report
' inside Load and close the form at once. Invalidated sizes the form once from gobj画面. Shown adds
' the F9/F1 toolbar buttons, which share their actions with the viewer's key handler. Each mode
' writes one log line with the title, the eight-digit sequence and the 担当者 number.
Option Explicit On

Imports System.Drawing.Printing
Imports GrapeCity.ActiveReports.Export.Pdf.Section
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Viewer.Win.ViewerToolbar
Imports GrapeCity.ActiveReports.Controls

Public Class mFrmRptPrint
    Private Const mstrPGMID As String = "mFrmRptPrint"
    ''' <summary>
    ''' Added to the viewer toolbar in Shown; their captions match the F1 and F9 keys handled in
    ''' Viewer1_KeyDown.
    ''' </summary>
    Private WithEvents btn1 As New ToolStripButton("F1 終了")
    Private WithEvents btn2 As New ToolStripButton("F9 印刷")
    ''' <summary>
    ''' Becomes the DataSource of every report this form builds, so the caller must set it before
    ''' the form loads.
    ''' </summary>
    Public gobjDT As DataTable = Nothing
    ''' <summary>
    ''' Signature used with Viewer1.Invoke so the report run executes on the thread that owns the
    ''' viewer.
    ''' </summary>
    Delegate Sub CreatereportDelegate()

    ''' <summary>
    ''' Runs on the first invalidation only: size, position and zoom are set once from the screen
    ''' settings, and a later repaint keeps what the user changed.
    ''' </summary>
    Private Sub mFrmRptPrint_Invalidated(sender As Object, e As InvalidateEventArgs) Handles Me.Invalidated

        ' 画面コントロール初期表示処理

        gobj画面.Pint画面解像度 = gobjCommDB.Xml初期設定.Xml画面解像度
        gobj画面.sub画面Check()

        '開始位置 0:中央　1:位置指定
        Select Case gobj画面.PintStartPosition
            ' Only StartPosition is set for 0; for 1 the form is pinned to the top-left corner,
            ' and any other value leaves the default.
            Case 0
                Me.StartPosition = FormStartPosition.CenterScreen
            Case 1
                Me.StartPosition = FormStartPosition.Manual
                Me.Location = New Point(0, 0)
        End Select
        ' The form and viewer sizes come from gobj画面 after sub画面Check has run, so that call must
        ' stay first.
        Me.Size = New Size(gobj画面.PintFrmWidth, gobj画面.PintFrmHeight)
        Me.Viewer1.Height = gobj画面.PintVewHeight
        Me.Viewer1.Width = gobj画面.PintVewWidth
        Me.Viewer1.ReportViewer.Zoom = CType(gobj画面.PdecZoom, Single)

        RemoveHandler Me.Invalidated, AddressOf mFrmRptPrint_Invalidated
    End Sub

    Private Sub mFrmRptPrint_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The log lines below format gobjCommDB.mintPrintSEQ_999 with "00000000", e.g. 42 becomes
        ' 00000042.
        gobjCommDB.pfcGetSysdate()
        gobjCommDB.pfcGetRrinrSEQ_999()
        Select Case gintPrintType
            Case 1 '表示
                ' Invoke blocks this thread until the UI thread runs subCreateRun, which it can
                ' only do after Load returns, so the preview is built after the form is up.
                Dim objThread As New System.Threading.Thread(AddressOf subCreateThread)
                objThread.IsBackground = True
                objThread.SetApartmentState(Threading.ApartmentState.STA)
                objThread.Start()

                '文書管理ログ出力
                gobjCommDB.psbログ出力(mstrPGMID & "," _
                                       & Replace(Replace(gHeaderTitle, "　", ""), " ", "") _
                                       & "プレビュー ,文書管理連番 :" _
                                       & Format(gobjCommDB.mintPrintSEQ_999, "00000000") _
                                       & ",担当者 : " & Format(gFrmプリント範囲.glngIni担当者, "####0"))
            Case 2 '即印字

                Dim rpt As New RptH2552MHOut
                rpt.DataSource = gobjDT ' データをバインド
                Dim blnPrinted As Boolean = False
                Viewer1.Document = rpt.Document ' データをバインドしたものをViewerにわたす
                ' A non-blank gstrPrinterNm overrides the ini printer; a name of spaces only
                ' counts as blank and keeps the ini setting.
                If Trim(gstrPrinterNm) = "" Then
                Else
                    gstrIniプリンター = gstrPrinterNm
                End If
                ' An empty name or "NON" means no printer is named, so printing goes through the
                ' path with both flags True.
                If gstrIniプリンター = "" Or gstrIniプリンター = "NON" Then

                    rpt.Run(False) ' パラメータは特になく、フラグを変数へ
                    GrapeCity.ActiveReports.PrintExtension.Print(rpt.Document, True, True)

                Else

                    ' The ini name must equal an installed printer name exactly; the first match
                    ' is assigned and printed to with both flags False.
                    For Each strPrinterName As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                        If strPrinterName = gstrIniプリンター Then
                            rpt.Document.Printer.PrinterName = gstrIniプリンター
                            rpt.Run(False) ' パラメータは特になく、フラグを変数へ
                            GrapeCity.ActiveReports.PrintExtension.Print(rpt.Document, False, False)
                            blnPrinted = True
                            Exit For
                        End If
                    Next

                    ' No installed printer matched, so this falls back to the same call as the
                    ' no-printer case.
                    If blnPrinted = False Then
                        rpt.Run(False) ' パラメータは特になく、フラグを変数へ
                        GrapeCity.ActiveReports.PrintExtension.Print(rpt.Document, True, True)
                    End If

                End If

                ' Close is only requested here; the log line after it still runs in this call.
                Me.Close() ' 自分を閉じる

                gobjCommDB.psbログ出力(mstrPGMID & "," _
                                       & Replace(Replace(gHeaderTitle, "　", ""), " ", "") _
                                       & "即印字 ,文書管理連番 :" _
                                       & Format(gobjCommDB.mintPrintSEQ_999, "00000000") _
                                       & ",担当者 : " & Format(gFrmプリント範囲.glngIni担当者, "####0"))
            Case 3 'PDF
                Dim rpt As New RptH2552MHOut
                rpt.DataSource = gobjDT ' データをバインド
                Viewer1.Document = rpt.Document ' データをバインドしたものをViewerにわたす

                ' The PDF is written to the path in gobjCommDB.mstrCSV_Write_File_Name.
                rpt.Run()
                PdfExport1.Export(rpt.Document, gobjCommDB.mstrCSV_Write_File_Name)

                Me.Close() ' 自分を閉じる
                '文書管理ログ出力
                gobjCommDB.psbログ出力(mstrPGMID & "," _
                                       & Replace(Replace(gHeaderTitle, "　", ""), " ", "") _
                                       & "ＰＤＦ ,文書管理連番 :" _
                                       & Format(gobjCommDB.mintPrintSEQ_999, "00000000") _
                                       & ",担当者 : " & Format(gFrmプリント範囲.glngIni担当者, "####0"))
        End Select
    End Sub

    Private Sub subCreateThread()
        ' 別スレッドでcreatereportを呼び出す
        Me.Viewer1.Invoke(New CreatereportDelegate(AddressOf subCreateRun))
    End Sub

    Private Sub subCreateRun()

        Dim rpt As New RptH2552MHOut
        rpt.DataSource = gobjDT ' データをバインド
        Viewer1.Document = rpt.Document ' データをバインドしたものをViewerにわたす
        ' Only a setting of exactly 1 uses Run(True); any other value uses the parameterless Run.
        If gintIniTotalPage = 1 Then
            rpt.Run(True)
        Else
            rpt.Run()
        End If

    End Sub

    Private Sub mFrmRptPrint_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' フォーム設定
        With Me
            .StartPosition = FormStartPosition.CenterScreen
            .MaximizeBox = False
            .MinimizeBox = False
            .FormBorderStyle = FormBorderStyle.Fixed3D
            .BringToFront()
        End With
        ' toolstripカスタマイズ
        With Viewer1.Toolbar.ToolStrip
            ' btn2 is added before btn1, so F9 印刷 appears left of F1 終了 after the viewer's own
            ' items.
            .Items.Add(btn2)
            .Items.Add(btn1)
        End With
    End Sub

    Private Sub Viewer1_KeyDown(sender As Object, e As KeyEventArgs) Handles Viewer1.KeyDown
        If e.KeyCode = Keys.F1 Then
            Me.Close() ' 自分を閉じる
        ElseIf e.KeyCode = Keys.F9 Then
            subPRINT_Go()
        End If
    End Sub

    Private Sub btn2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn2.Click
        subPRINT_Go()
    End Sub

    Private Sub btn1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn1.Click
        Me.Close() ' 自分を閉じる
    End Sub

    ''' <summary>
    ''' Prints the document the viewer already holds and closes the form only when the dialog
    ''' returns OK; a cancelled dialog leaves the preview open.
    ''' </summary>
    Private Sub subPRINT_Go()

        Me.Refresh()

        ' 印刷ダイアログによる印刷

        Dim pd As PrintDialog = New PrintDialog

        ' ActiveReports 7 から    
        pd.Document = Viewer1.Document.Printer

        ' PrintDialogクラスは書き込まれたドキュメントクラスを使って、一部のページから印刷オプションをサポートしています。
        ' より詳細: PrintDialog クラスによる印刷オプションの追加
        pd.AllowPrintToFile = False
        ' With more than one page the range is preset to all pages, e.g. 5 pages gives From 1 To
        ' 5; a one-page document keeps the dialog's default range.
        If 1 < Viewer1.Document.Pages.Count() Then
            pd.AllowSomePages = True
            pd.PrinterSettings.PrintRange = PrintRange.SomePages
            pd.PrinterSettings.FromPage = 1
            pd.PrinterSettings.ToPage = Viewer1.Document.Pages.Count()
        End If

        Dim result As DialogResult = pd.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            Cursor = Cursors.WaitCursor
            Me.Refresh()
            '        ActiveReports 7 から
            GrapeCity.ActiveReports.PrintExtension.Print(Viewer1.Document, False, False)

            ' 押下後画面をもとに戻す
            Cursor = Cursors.Default

            pd = Nothing


            Me.Close()
        End If

        pd = Nothing

    End Sub

    ''' <summary>
    ''' Has the PrintEventHandler signature and only closes the form.
    ''' </summary>
    Private Sub onEndPrint(sender As Object, e As PrintEventArgs)
        Me.Close() ' 自分を閉じる
    End Sub


End Class
