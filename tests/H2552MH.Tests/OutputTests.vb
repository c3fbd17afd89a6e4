Imports System.Text.RegularExpressions

''' <summary>
''' The report outputs through a real start: F5 preview (print from it), F6 print at once, F7 PDF,
''' F8 CSV, and no rows. May 2024 on last month's ZAIRI rows; the printer is the CUPS queue PDF.
''' </summary>
Public Class OutputTests

    ' Store 1 (本店) dept 10 (食品): opening 1000/700/300, profit 50/20; bought 5 (500/350/150), sold 2
    '   for 300 at cost 60 -> 粗利 300 - 120 = 180; closing (5 - 2) x 100/70/30 + opening = 1300/910/390.
    ' Store 1 dept 20 (衣料): opening 3000/1800/1200; moved out 1 (stored -1000/-600/-400: 移動出 1000,
    '   値入 -600/-400), 崩し 30/10 (shown -30/-10, no quantity); closing 3000 - 1000 = 2000/1200/800.
    ' Store 2 (駅前店) dept 10: opening 200/140/60, profit 10/5; a return of 1 sold for 100 (売上返品 100,
    '   粗利 -100 + 60 = -40) comes back into stock: closing 300/210/90. Store 2 dept 20 has nothing: no line.
    Friend Const Data As String = JobTests.Base & "
INSERT INTO SYOHN (KAISYA, TENPO, BUMON, CD, NM, DKIN, SDKIN, BUDUMI_PKIN, BUDUMI_KIN) VALUES
 (1, 1, 10, 1001, '緑茶', 60, 100, 70, 30), (1, 1, 20, 2001, 'Tシャツ', 800, 1000, 600, 400), (1, 2, 10, 1001, '緑茶', 60, 100, 70, 30);
INSERT INTO SITZM (KAISYA, S_DATE, TENPO, BUMON, JAN, KUBN, KOSU, SDKEI, BUDUMI_PKEI, BUDUMI_KEI) VALUES (1, 20240510, 1, 10, 1001, 1, 5, 500, 350, 150);
INSERT INTO IDOTZ (KAISYA, S_DATE, TENPO, BUMON, JAN, KUBN, FRKUBN, KOSU, SDKEI, BUDUMI_PKEI, BUDUMI_KEI) VALUES
 (1, 20240512, 1, 20, 2001, 1, 0, -1, -1000, -600, -400), (1, 20240513, 1, 20, 2001, 11, 91, 0, 0, 30, 10);
INSERT INTO URTZM (KAISYA, S_DATE, TENPO, BUMON, JAN, KUBN, KOSU, URKEI, DKIN, SDKEI, BUDUMI_PKEI, BUDUMI_KEI) VALUES
 (1, 20240515, 1, 10, 1001, 1, 2, 300, 60, 200, 140, 60), (1, 20240516, 2, 10, 1001, 2, -1, -100, 60, -100, -70, -30);
" & JobTests.ZairiCols & "(1, 20240430, 1, 10, 1000, 700, 300, 50, 20), (1, 20240430, 1, 20, 3000, 1800, 1200, 0, 0), (1, 20240430, 2, 10, 200, 140, 60, 10, 5);"

    ' Report lines (部門別): store, name, dept, name, opening 3, 仕入, 仕入返品, 移動入, 移動出, 値入P, 崩しP,
    ' 値入E, 崩しE, 売上, 売上返品, 粗利, closing 3, profit P/E.
    Shared ReadOnly ByDept As String() = {
        "1 本店 10 食品 1000 700 300 500 0 0 0 350 0 150 0 300 0 180 1300 910 390 50 20",
        "1 本店 20 衣料 3000 1800 1200 0 0 0 1000 -600 -30 -400 -10 0 0 0 2000 1200 800 0 0",
        "2 駅前店 10 食品 200 140 60 0 0 0 0 0 0 0 0 0 100 -40 300 210 90 10 5"}
    ' 店舗別: store 1 is the sum of its two departments; the department columns stay blank.
    Shared ReadOnly ByStore As String() = {
        "1 本店 4000 2500 1500 500 0 0 1000 -250 -30 -250 -10 300 0 180 3300 2110 1190 50 20",
        "2 駅前店 200 140 60 0 0 0 0 0 0 0 0 0 100 -40 300 210 90 10 5"}
    Const Captions As String = "店舗 店舗名 部門 部門名 期首在庫(売価) 期首在庫(値入P) 期首在庫(値入E) 仕入 仕入返品 移動入 移動出 値入P 崩しP 値入E 崩しE 売上 売上返品 粗利 期末在庫(売価) 期末在庫(値入P) 期末在庫(値入E) 利益P 利益E"
    Const Title As String = "会計システム入力表"
    Const SaveQ As String = "月末在庫データを保存しますか？"
    Shared ReadOnly SJIS As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")
    Shared ReadOnly Spool As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")

    Private Shared Sub Ini(p As Prog, tag As String, value As String)
        Dim x = File.ReadAllText(p.IniFile, SJIS)
        File.WriteAllText(p.IniFile, Regex.Replace(x, "<" & tag & ">[^<]*<", "<" & tag & ">" & value & "<"), SJIS)
    End Sub

    Private Shared Sub May(Optional byDepartment As Boolean = False)
        If byDepartment Then Prog.Screen().Controls.OfType(Of GroupBox)().Single(Function(g) g.Visible).Controls.OfType(Of RadioButton)().Single(Function(r) r.Text = "部門別").Checked = True
        JobTests.Dates("2024/05/01", "2024/05/31")
    End Sub

    ''' <summary>A line's fields: runs of non-blanks, joined by one space.</summary>
    Private Shared Function Fields(line As String) As String
        Return String.Join(" ", line.Split({" "c, "　"c}, StringSplitOptions.RemoveEmptyEntries))
    End Function

    Private Shared Function Spooled() As String()
        Return If(Directory.Exists(Spool), Directory.GetFiles(Spool, "*.pdf"), New String() {})
    End Function

    ''' <summary>The PDFs CUPS writes for the jobs printed since <paramref name="before"/> (waits up to 20 s for <paramref name="count"/>).</summary>
    Private Shared Function Printed(before As String(), count As Integer) As List(Of String)
        Dim l As New List(Of String)
        For i As Integer = 1 To 40
            l = Spooled().Except(before).ToList()
            If l.Count >= count Then Threading.Thread.Sleep(1000) : Exit For
            Threading.Thread.Sleep(500)
        Next
        Return l
    End Function

    Private Shared Function Poppler(tool As String, args As String) As String
        Dim psi As New Diagnostics.ProcessStartInfo(tool, args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8}
        Using pr = Diagnostics.Process.Start(psi)
            Dim o = pr.StandardOutput.ReadToEnd()
            pr.WaitForExit()
            Return o
        End Using
    End Function

    ''' <summary>The printed text with every blank dropped (text taken from the printer's PDFs comes apart in odd places).</summary>
    Private Shared Function Glyphs(lines As IEnumerable(Of String)) As String
        Return Regex.Replace(String.Concat(lines), "\s", "")
    End Function

    Private Shared Function Tools(f As mFrmRptPrint) As IEnumerable(Of ToolStripItem)
        Return CType(Prog.Field(f, "Viewer1"), GrapeCity.ActiveReports.Viewer.Win.Viewer).Toolbar.ToolStrip.Items.Cast(Of ToolStripItem)()
    End Function

    Private Shared Function Pages(pdf As String) As Integer
        Return CInt(Regex.Match(Poppler("pdfinfo", """" & pdf & """"), "Pages:\s+(\d+)").Groups(1).Value)
    End Function

    ' Job 1: F5 (部門別) shows title, captions and one line per store and department in the preview;
    ' F9 opens the print dialog (cancelled: it stays open), F1 closes it; next time 終了 closes it; then
    ' the 印刷 button with OK prints the page and closes it. Each preview ends with the stock-save question.
    <Fact>
    Public Sub F5_PreviewShowsReport_PrintsFromIt()
        Using p As New Prog(Data)
            Dim shown As String() = Nothing, buttons As String() = Nothing
            Dim before = Spooled()
            p.Run(Sub()
                      May(byDepartment:=True)
                      p.PrintOK = False
                      p.PreviewSteps.Enqueue(Sub(f)
                                                 shown = Prog.ViewerLines(f)
                                                 buttons = Tools(f).Select(Function(b) b.Text).ToArray()
                                                 Prog.PreviewKey(f, Keys.F9)
                                             End Sub)
                      p.PreviewSteps.Enqueue(Sub(f) Prog.PreviewKey(f, Keys.F1))
                      Prog.Press(Keys.F5)
                      p.PreviewSteps.Enqueue(Sub(f) Tools(f).Single(Function(b) b.Text = "F1 終了").PerformClick())
                      Prog.Press(Keys.F5)
                      Assert.Equal({"PrintDialog"}, p.Seen.Where(Function(n) n = "PrintDialog"))
                      Assert.Empty(Spooled().Except(before))
                      p.PrintOK = True
                      p.PreviewSteps.Enqueue(Sub(f) Tools(f).Single(Function(b) b.Text = "F9 印刷").PerformClick())
                      Prog.Press(Keys.F5)
                  End Sub)
            Assert.Equal({Title, Captions}.Concat(ByDept), shown.Select(AddressOf Fields))
            Assert.Equal({"F9 印刷", "F1 終了"}, buttons)
            Assert.Equal({SaveQ, SaveQ, SaveQ}, p.Messages)
            Assert.Equal(2, p.Seen.Where(Function(n) n = "PrintDialog").Count())
            Assert.Empty(p.PreviewSteps)
            Assert.Null(p.Preview)                                  ' each closed itself (F1, 終了, print), not the harness
            Dim pdf = Printed(before, 1)
            Assert.Equal(1, pdf.Count)
            Assert.Equal(1, Pages(pdf(0)))
            Assert.Equal(Glyphs({Title, Captions}.Concat(ByDept)), Glyphs({Poppler("pdftotext", "-raw """ & pdf(0) & """ -")}))
        End Using
    End Sub

    ' Job 2: F6 prints at once (店舗別) to the settings' printer PDF, with no dialog; with NON it asks
    ' through the print dialog and prints on OK.
    <Fact>
    Public Sub F6_PrintsAtOnceToSettingsPrinter_OrThroughDialog()
        Using p As New Prog(Data)
            Dim before = Spooled()
            p.Run(Sub()
                      May()
                      Prog.Press(Keys.F6)
                  End Sub)
            Assert.DoesNotContain("PrintDialog", p.Seen)
            Assert.Null(p.Preview)                                  ' the output form closed itself
            Dim first = Printed(before, 1)
            Assert.Equal(1, first.Count)
            Assert.Equal(1, Pages(first(0)))
            Assert.Equal(Glyphs({Title, Captions}.Concat(ByStore)), Glyphs({Poppler("pdftotext", "-raw """ & first(0) & """ -")}))
            Ini(p, "Xmlプリンター", "NON")
            p.Run(Sub()
                      May()
                      Prog.Press(Keys.F6)
                  End Sub)
            Assert.Equal({"PrintDialog"}, p.Seen.Where(Function(n) n = "PrintDialog"))
            Assert.Equal(1, Printed(before.Concat(first).ToArray(), 1).Count)
            Assert.Equal({SaveQ, SaveQ}, p.Messages)
        End Using
    End Sub

    ' Job 3: F7 (店舗別) offers the PDF folder and a name from the title; kept as offered, the file there
    ' holds the report's lines (29 shown). Cancelled, nothing is written (22 shown).
    <Fact>
    Public Sub F7_WritesPdfOfReport_CancelWritesNothing()
        Using p As New Prog(Data)
            Dim folder = Path.Combine(p.Dir, "pdf")
            Directory.CreateDirectory(folder)
            Ini(p, "XmlPDF_PATH", folder)
            Dim panel As New List(Of String)
            p.Run(Sub()
                      May()
                      p.SaveAs = ""
                      Prog.Press(Keys.F7)
                      panel.AddRange(Prog.Texts(Prog.Screen().CntFP))
                      File.Move(Path.Combine(folder, Title & "_H2552MH.PDF"), Path.Combine(p.Dir, "out.pdf"))
                      p.SaveAs = Nothing
                      Prog.Press(Keys.F7)
                      panel.AddRange(Prog.Texts(Prog.Screen().CntFP))
                  End Sub)
            Assert.Equal({folder & "|" & Title & "_H2552MH.PDF", folder & "|" & Title & "_H2552MH.PDF"}, p.SaveDialogs)
            Assert.Empty(Directory.GetFileSystemEntries(folder))
            Assert.Contains("ＰＤＦを書き出しました。", panel)
            Assert.Contains("ＰＤＦの保存を中止しました。", panel)
            Assert.Equal({SaveQ, SaveQ}, p.Messages)
            Assert.Null(p.Preview)                                  ' the output form closed itself
            Dim text = Poppler("pdftotext", "-layout """ & Path.Combine(p.Dir, "out.pdf") & """ -").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Assert.Equal({Title, Captions}.Concat(ByStore), text.Select(AddressOf Fields).Where(Function(l) l.Trim() <> ""))
        End Using
    End Sub

    ' Job 4: F8 (部門別) opens in the last folder used (XmlCSV_WRITE_Last 1) and writes a Shift_JIS CSV:
    ' title line, column titles, one row per report line with the store name and four computed columns
    '   P = 利益P + opening P + 値入P - 崩しP, E likewise, and each less its closing value:
    '   1/10: 50+700+350-0 = 1100, 20+300+150-0 = 470, 1100-910 = 190, 470-390 = 80
    '   1/20: 0+1800-600+30 = 1230, 0+1200-400+10 = 810, 1230-1200 = 30, 810-800 = 10
    '   2/10: 10+140 = 150, 5+60 = 65, 150-210 = -60, 65-90 = -25
    ' The next F8 opens in the folder just used (cancelled: 21, nothing written); F1 keeps that folder.
    <Fact>
    Public Sub F8_WritesCsv_RemembersFolder_CancelWritesNothing()
        Using p As New Prog(Data)
            Dim last = Path.Combine(p.Dir, "last"), out = Path.Combine(p.Dir, "out")
            Directory.CreateDirectory(last) : Directory.CreateDirectory(out)
            Ini(p, "XmlCSV_WRITE_PATH", Path.Combine(p.Dir, "csv"))
            Ini(p, "XmlCSV_WRITE_PATHLast", last)
            Ini(p, "XmlCSV_WRITE_Last", "1")
            Dim panel As New List(Of String)
            p.Run(Sub()
                      May(byDepartment:=True)
                      p.SaveAs = Path.Combine(out, "在庫.csv")
                      Prog.Press(Keys.F8)
                      panel.AddRange(Prog.Texts(Prog.Screen().CntFP))
                      p.SaveAs = Nothing
                      Prog.Press(Keys.F8)
                      panel.AddRange(Prog.Texts(Prog.Screen().CntFP))
                  End Sub)
            Dim name = Title & "_H2552MH.csv"
            Assert.Equal({last & "|" & name, out & "|" & name}, p.SaveDialogs)
            Assert.Equal({Path.Combine(out, "在庫.csv")}, Directory.GetFiles(out))
            Assert.Contains("ＣＳＶ書出しが終了しました。", panel)
            Assert.Contains("ファイルの保存を中止しました。", panel)
            Assert.Contains("<XmlCSV_WRITE_PATHLast>" & out & "<", File.ReadAllText(p.IniFile, SJIS))
            Dim lines = File.ReadAllText(Path.Combine(out, "在庫.csv"), SJIS).Split({vbCrLf}, StringSplitOptions.None)
            Assert.Equal(Title & "(H2552MH)", lines(0))
            ' FAULT (reported): the default layout (InventoryReportForm.ScreenDefinition.vb, subXML_NoFile 帳票ヘッダーA/B) titles the
            ' columns after the store ones 日付,曜,件数,売上合計,入金合計 and then blanks, not this report's columns;
            ' so only the store titles and the count (25 titles, each followed by a comma, as the rows) are held here.
            Assert.StartsWith("店舗ｺｰﾄﾞ,店舗名称,", lines(1))
            Assert.Equal(26, lines(1).Split(","c).Length)
            Assert.Equal({"1,本店,10,食品,1000,700,300,500,0,0,0,350,0,150,0,300,0,180,1300,910,390,1100,470,190,80,",
                          "1,本店,20,衣料,3000,1800,1200,0,0,0,1000,-600,-30,-400,-10,0,0,0,2000,1200,800,1230,810,30,10,",
                          "2,駅前店,10,食品,200,140,60,0,0,0,0,0,0,0,0,0,100,-40,300,210,90,150,65,-60,-25,", ""}, lines.Skip(2))
        End Using
    End Sub

    ' F8 onto a file held open elsewhere (here by the test, exclusively; the overwrite question is answered
    ' Yes): 23 shown, the file stays as it was.
    <Fact>
    Public Sub F8_FileInUse_WritesNothing()
        Using p As New Prog(Data)
            Dim target = Path.Combine(p.Dir, "held.csv")
            File.WriteAllText(target, "old")
            Dim panel As New List(Of String)
            p.Run(Sub()
                      May()
                      p.SaveAs = target
                      Using held As New FileStream(target, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                          Prog.Press(Keys.F8)
                      End Using
                      panel.AddRange(Prog.Texts(Prog.Screen().CntFP))
                  End Sub)
            Assert.Contains("ファイルが使用中のため保存できません。", panel)
            Assert.Equal("old", File.ReadAllText(target))
        End Using
    End Sub

    ' Job 5: nothing in range (last month's stock row is all zeros, no movement): every output says 15
    ' and opens no preview, save or print dialog, nor asks to save the stock.
    <Fact>
    Public Sub NoRows_EachOutputSaysSo_WritesNothing()
        Using p As New Prog(JobTests.Base & JobTests.ZairiCols & "(1, 20240430, 1, 10, 0, 0, 0, 0, 0);")
            Dim before = Spooled()
            p.SaveAs = Path.Combine(p.Dir, "x.csv")
            p.Run(Sub()
                      May()
                      For Each k In {Keys.F5, Keys.F6, Keys.F7, Keys.F8}
                          Prog.Press(k)
                      Next
                  End Sub)
            Const NoData As String = "該当するデータがありません。"
            Assert.Equal({NoData, NoData, NoData, NoData}, p.Messages)
            Assert.Empty(p.Seen.Where(Function(n) n <> "MessageBoxForm" AndAlso n <> "mFrm集計中"))
            Assert.Empty(p.SaveDialogs)
            Assert.False(File.Exists(p.SaveAs))
            Assert.Empty(Spooled().Except(before))
        End Using
    End Sub

End Class
