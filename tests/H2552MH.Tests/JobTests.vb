''' <summary>
''' One test per job of the issue, each through a real start of the program (Prog.Run) with keys
''' pressed on the print-range screen. Company 1, closing day 0 (calendar month end) unless said.
''' </summary>
Public Class JobTests

    ''' <summary>Company 1, two stores, two departments, two staff.</summary>
    Friend Const Base As String = "
INSERT INTO SYSTM VALUES (1, 4, 0);
INSERT INTO TENPO VALUES (1, 1, '本店'), (1, 2, '駅前店');
INSERT INTO BUMON VALUES (1, 10, '食品'), (1, 20, '衣料');
INSERT INTO TANTO VALUES (1, 1, '山田'), (1, 7, '佐藤');
"
    Friend Const ZairiCols As String = "INSERT INTO ZAIRI (KAISYA, S_DATE, TENPO, BUMON, ZAI_SDKIN, ZAI_DUMIPKIN, ZAI_DUMIKIN, RIEKI_DUMIPKIN, RIEKI_DUMIKIN) VALUES "
    Friend Const ZairiOf As String = "SELECT TENPO, BUMON, ZAI_SDKIN, ZAI_DUMIPKIN, ZAI_DUMIKIN FROM ZAIRI WHERE S_DATE = "

    Friend Shared Sub Dates(fromText As String, toText As String)
        Prog.Type(Prog.Screen().txt日付From, fromText)
        Prog.Type(Prog.Screen().txt日付To, toText)
    End Sub

    Private Shared Function Buttons(c As Control) As Dictionary(Of String, Boolean)
        Dim d As New Dictionary(Of String, Boolean)
        For Each b As Control In c.Controls
            If TypeOf b Is Button AndAlso b.Text.Trim() <> "" Then d(b.Text.Replace(vbCr, "").Replace(vbLf, "").Replace(" ", "")) = b.Enabled
        Next
        Return d
    End Function

    ' Job 1: no layout file in INI -> the program writes its default there, and the screen is built from it.
    <Fact>
    Public Sub Start_WritesDefaultLayoutToIniAndShowsPrintRangeScreen()
        Using p As New Prog(Base, writeLayout:=False)
            Assert.False(File.Exists(p.LayoutFile))
            p.WriteDefaultLayout()
            Assert.Contains("会計システム入力表", File.ReadAllText(p.LayoutFile, Text.Encoding.GetEncoding("Shift_JIS")))
            p.Run(Sub()
                      Dim s = Prog.Screen()
                      Dim head = Prog.Texts(s.CntHP)
                      Assert.StartsWith("会計システム入力表", head(0))
                      Assert.Equal({"H2552MH", "店舗番号:", "1", "端末番号:", "1", "担当者:", "00001"}, head.Skip(1).Where(Function(x) Not x.StartsWith("Ver")))
                      Assert.Contains(head, Function(x) x.StartsWith("Ver1.0.0"))
                      Dim keys = Buttons(s.CntFP)
                      For Each k In {"F1終了", "F5表示", "F6即印字", "F7ＰＤＦ", "F8ＣＳＶ", "F9在庫集計", "F3中止", "F1担当者", "F5設定"}
                          Assert.True(keys.ContainsKey(k) AndAlso keys(k), k & " enabled")
                      Next
                      Assert.False(keys("F12実行"))
                      ' default ranges: store 0–99999, department 0–9999, dates empty
                      Assert.Equal({"0", "99999", "", "", "0", "9999"}, {s.txt店舗From.Text, s.txt店舗To.Text, s.txt日付From.Text, s.txt日付To.Text, s.txt部門From.Text, s.txt部門To.Text})
                      Assert.True(s.txt店舗To.Visible AndAlso s.txt日付To.Visible AndAlso s.txt部門To.Visible)
                      Assert.False(s.txt年月日From.Visible)
                      Dim group = s.Controls.OfType(Of GroupBox)().Single(Function(g) g.Visible)
                      Assert.Equal("プリント明細", group.Text)
                      Dim radios = group.Controls.OfType(Of RadioButton)().Where(Function(r) r.Visible).ToList()
                      Assert.Equal({"店舗別", "部門別"}, radios.Select(Function(r) r.Text))
                      Assert.Equal({True, False}, radios.Select(Function(r) r.Checked))
                  End Sub)
        End Using
    End Sub

    ' Job 1: an edited layout file is read back (title changed, 部門 hidden).
    <Fact>
    Public Sub Start_ReadsEditedLayoutBack()
        Using p As New Prog(Base)
            Dim sjis = Text.Encoding.GetEncoding("Shift_JIS")
            Dim xml = File.ReadAllText(p.LayoutFile, sjis)
            xml = xml.Replace("会計システム入力表", "在庫報告表").Replace("部門*:         ,0001,", "部門*:         ,0000,")
            File.WriteAllText(p.LayoutFile, xml, sjis)
            p.Run(Sub()
                      Dim s = Prog.Screen()
                      Assert.StartsWith("在庫報告表", Prog.Texts(s.CntHP)(0))
                      Assert.False(s.txt部門From.Visible)
                      Assert.True(s.txt店舗From.Visible)
                  End Sub)
        End Using
    End Sub

    ' Job 2: F1 ends the program and writes the settings; the staff changed with Shift+F1 is there next time.
    <Fact>
    Public Sub F1_EndsAndWritesSettings_StaffKeptForNextStart()
        Using p As New Prog(Base)
            p.StaffCode = "7"
            p.Run(Sub() Prog.Press(Keys.F1 Or Keys.Shift))   ' Run presses F1 last
            Assert.Null(Prog.M("gFrmプリント範囲"))           ' FormClosed ran
            Assert.Contains("<Xml担当者>00007</Xml担当者>", File.ReadAllText(p.IniFile, Text.Encoding.GetEncoding("Shift_JIS")))
            p.Run(Sub()
                      Assert.Equal(7L, Prog.Screen().glngIni担当者)
                      Assert.Contains("00007", Prog.Texts(Prog.Screen().CntHP))
                  End Sub)
        End Using
    End Sub

    ' Job 3: F3 puts every box back to its start value and clears the error.
    <Fact>
    Public Sub F3_PutsBoxesBack()
        Using p As New Prog(Base)
            p.Run(Sub()
                      Dim s = Prog.Screen()
                      Prog.Type(s.txt店舗From, "5")
                      Prog.Type(s.txt部門To, "20")
                      Dates("2024/05/31", "2024/05/01")                 ' From after To: error on
                      Assert.True(s.mblnERR_On)
                      Prog.Press(Keys.F3)
                      Assert.Equal({"0", "99999", "", "", "0", "9999"}, {s.txt店舗From.Text, s.txt店舗To.Text, s.txt日付From.Text, s.txt日付To.Text, s.txt部門From.Text, s.txt部門To.Text})
                      Assert.False(s.mblnERR_On)
                  End Sub)
            Assert.Empty(p.Messages)
        End Using
    End Sub

    ' Job 4: Shift+F1 takes a known staff code (head panel shows it) and refuses an unknown one.
    <Fact>
    Public Sub ShiftF1_TakesKnownStaffAndRefusesUnknown()
        Using p As New Prog(Base)
            p.Run(Sub()
                      p.StaffCode = "7"
                      Prog.Press(Keys.F1 Or Keys.Shift)
                      Assert.Equal(7L, Prog.Screen().glngIni担当者)
                      Assert.Contains("00007", Prog.Texts(Prog.Screen().CntHP))
                      Assert.Empty(p.Messages)
                      p.StaffCode = "99"
                      Prog.Press(Keys.F1 Or Keys.Shift)
                      Assert.Equal({"担当者コード 99 は登録されていません。"}, p.Messages)
                      Assert.Equal(7L, Prog.Screen().glngIni担当者)
                      Assert.Contains("00007", Prog.Texts(Prog.Screen().CntHP))
                  End Sub)
        End Using
    End Sub

    ' Job 5: Shift+F5 opens the settings screen behind the supervisor password (1234 in the shipped INI).
    <Fact>
    Public Sub ShiftF5_SettingsOnlyWithSupervisorPassword()
        Using p As New Prog(Base)
            p.Run(Sub()
                      p.Password = "1234"
                      Prog.Press(Keys.F5 Or Keys.Shift)
                      Assert.Contains("日別店舗月間会計表　設定", p.SettingsTexts)   ' it stayed open (and was closed with its F1)
                      Assert.Empty(p.Messages)
                      p.SettingsTexts.Clear()
                      p.Password = "4321"
                      Prog.Press(Keys.F5 Or Keys.Shift)
                      Assert.Equal({"パスワードが違います。処理を終了します。"}, p.Messages)
                      Assert.Empty(p.SettingsTexts)                                   ' closed right away
                  End Sub)
            Assert.Equal(2, p.Seen.Where(Function(n) n = "FrmH2552MH_設定").Count())
        End Using
    End Sub

    ' Job 6: F9 rebuilds ZAIRI of the month before From (S_DATE 20240430) per store and department, with the
    ' stock at that month end also for a From later in May.
    <Fact>
    Public Sub F9_RebuildsPreviousMonthStock()
        Using p As New Prog(Base & "
INSERT INTO SYOHN (KAISYA, TENPO, BUMON, CD, NM, DKIN, SDKIN, BUDUMI_PKIN, BUDUMI_KIN) VALUES
 (1, 1, 10, 1001, '緑茶', 60, 100, 70, 30), (1, 1, 10, 1002, '缶コーヒー', 90, 150, 100, 50),
 (1, 1, 20, 2001, 'Tシャツ', 800, 1000, 600, 400), (1, 2, 10, 1001, '緑茶', 60, 100, 70, 30);
INSERT INTO TANRI VALUES (1, 1, 20240320), (1, 1, 20240420), (1, 1, 20240505);
INSERT INTO ZAITZ (KAISYA, S_DATE, TENPO, BUMON, JAN, TAKOSU, TYKOSU) VALUES
 (1, 20240320, 1, 10, 1001, 99, 99), (1, 20240420, 1, 10, 1001, 10, 10), (1, 20240420, 1, 20, 2001, 2, 2), (1, 20240505, 1, 10, 1001, 88, 88);
INSERT INTO SITZM (KAISYA, S_DATE, TENPO, BUMON, JAN, KUBN, KOSU) VALUES
 (1, 20240425, 1, 10, 1001, 1, 5), (1, 20240501, 1, 10, 1001, 1, 50), (1, 20240410, 2, 10, 1001, 1, 4);
INSERT INTO URTZM (KAISYA, S_DATE, TENPO, BUMON, JAN, KUBN, KOSU) VALUES
 (1, 20240426, 1, 10, 1001, 1, 3), (1, 20240420, 1, 10, 1001, 1, 7);
INSERT INTO IDOTZ (KAISYA, S_DATE, TENPO, BUMON, JAN, KUBN, FRKUBN, KOSU) VALUES
 (1, 20240422, 1, 10, 1002, 2, 0, 4), (1, 20240423, 1, 10, 1002, 11, 1, -1);
" & ZairiCols & "(1, 20240430, 1, 10, 9999, 9999, 9999, 0, 0), (1, 20240430, 2, 20, 5555, 5555, 5555, 0, 0), (1, 20240331, 1, 10, 777, 777, 777, 0, 0);")
            p.Run(Sub()
                      Dates("2024/05/15", "2024/05/31")
                      Prog.Press(Keys.F9)
                  End Sub)
            Assert.Equal({"前月の在庫データを登録しました"}, p.Messages)
            ' store 1, count of 2024/04/20 (the 03/20 one is older, the 05/05 one in May); movements after the count day
            ' and before May:
            '  1001: 10 + 5 bought - 3 sold = 12 -> 1200 / 840 / 360  (the sale on the count day and the buy on 05/01 are out)
            '  1002: no count, 4 moved in, 1 transferred out = 3 -> 450 / 300 / 150      dept 10: 1650 / 1140 / 510
            '  2001: counted 2, no movement -> 2000 / 1200 / 800
            ' store 2, no count (from 1900/01/01): 1001 bought 4 -> 400 / 280 / 120; its stale dept 20 row is gone.
            Assert.Equal({"1,10,1650,1140,510", "1,20,2000,1200,800", "2,10,400,280,120"}, p.Rows(ZairiOf & "20240430 ORDER BY TENPO, BUMON"))
            Assert.Equal({"H2552MH"}, p.Rows("SELECT DISTINCT PGMID FROM ZAIRI WHERE S_DATE = 20240430"))
            Assert.Equal({"1,10,777,777,777"}, p.Rows(ZairiOf & "20240331"))
        End Using
    End Sub

    ' Job 7: every output first wants last month's ZAIRI rows; after F9 the output goes on.
    <Fact>
    Public Sub Outputs_WantPreviousMonthStock_GoOnAfterF9()
        Using p As New Prog(Base & "
INSERT INTO SYOHN (KAISYA, TENPO, BUMON, CD, NM, DKIN, SDKIN, BUDUMI_PKIN, BUDUMI_KIN) VALUES (1, 1, 10, 1001, '緑茶', 60, 100, 70, 30);
INSERT INTO TANRI VALUES (1, 1, 20240420);
INSERT INTO ZAITZ (KAISYA, S_DATE, TENPO, BUMON, JAN, TAKOSU, TYKOSU) VALUES (1, 20240420, 1, 10, 1001, 10, 10);
")
            Const NoData As String = "先月のデータがありません。在庫集計を行ってください。"
            p.Run(Sub()
                      Dates("2024/05/01", "2024/05/31")
                      For Each k In {Keys.F5, Keys.F6, Keys.F7, Keys.F8}
                          Prog.Press(k)
                      Next
                      Assert.Equal({NoData, NoData, NoData, NoData}, p.Messages)
                      Assert.Null(p.Preview)
                      Prog.Press(Keys.F9)
                      Prog.Press(Keys.F5)
                  End Sub)
            Assert.Equal({NoData, NoData, NoData, NoData, "前月の在庫データを登録しました", "月末在庫データを保存しますか？"}, p.Messages)
            ' F9 wrote 10 counted x 100 = 1000 for store 1 dept 10; the preview (店舗別: one row per store)
            ' shows it as opening and, with no movement in May, closing stock
            Dim r = p.Preview.Rows.Cast(Of DataRow)().Single()
            Assert.Equal({1D, 1000D, 1000D}, {CDec(r("TENPO_CD")), CDec(r("ST_SDKIN")), CDec(r("ET_SDKIN"))})
        End Using
    End Sub

    ' Job 8: after an output, Yes to 月末在庫データを保存しますか？ writes ZAIRI for the To date, replacing earlier rows.
    <Fact>
    Public Sub StockSave_WritesZairiForToDate()
        Using p As New Prog(Base & "
INSERT INTO SYOHN (KAISYA, TENPO, BUMON, CD, NM, DKIN, SDKIN, BUDUMI_PKIN, BUDUMI_KIN) VALUES (1, 1, 10, 1001, '緑茶', 60, 100, 70, 30);
INSERT INTO SITZM (KAISYA, S_DATE, TENPO, BUMON, JAN, KUBN, KOSU, SDKEI, BUDUMI_PKEI, BUDUMI_KEI) VALUES (1, 20240510, 1, 10, 1001, 1, 5, 500, 350, 150);
INSERT INTO URTZM (KAISYA, S_DATE, TENPO, BUMON, JAN, KUBN, KOSU, URKEI, DKIN, SDKEI, BUDUMI_PKEI, BUDUMI_KEI) VALUES (1, 20240515, 1, 10, 1001, 1, 2, 300, 60, 200, 140, 60);
" & ZairiCols & "(1, 20240430, 1, 10, 1000, 700, 300, 50, 20), (1, 20240531, 1, 10, 1, 1, 1, 1, 1), (2, 20240430, 1, 10, 5000, 5000, 5000, 5000, 5000);")
            Const SavedOf As String = "SELECT TENPO, BUMON, ZAI_SDKIN, ZAI_DUMIPKIN, ZAI_DUMIKIN, RIEKI_DUMIPKIN, RIEKI_DUMIKIN FROM ZAIRI WHERE S_DATE = 20240531 ORDER BY TENPO, BUMON"
            ' store 1 dept 10: opening 1000/700/300 (company 2's row of that store and department is not its own);
            '  May: bought 5, sold 2 -> 3 x (100/70/30) = 300/210/90
            '  stock 1300 / 910 / 390; profit P = 50 + 700 + 350 bought - 910 = 190, E = 20 + 300 + 150 - 390 = 80
            ' every other store x department pair (2 x 2 in range) gets a row of zeros; the old 20240531 row is replaced
            Dim saved = {"1,10,1300,910,390,190,80", "1,20,0,0,0,0,0", "2,10,0,0,0,0,0", "2,20,0,0,0,0,0"}
            p.SaveStock = True
            p.Run(Sub()
                      Dates("2024/05/01", "2024/05/31")
                      Prog.Press(Keys.F5)
                  End Sub)
            Assert.Equal({"月末在庫データを保存しますか？", "在庫データを登録しました"}, p.Messages)
            Assert.Equal(saved, p.Rows(SavedOf))
            Assert.Equal({"1,10,1000,700,300"}, p.Rows(ZairiOf & "20240430 AND KAISYA = 1"))
            ' Department 10 alone, from 05/11: May's movements still count from 05/01 on the 04/30 stock,
            ' and the rows of department 20 stay as they were.
            p.Run(Sub()
                      Prog.Type(Prog.Screen().txt部門To, "10")
                      Dates("2024/05/11", "2024/05/31")
                      Prog.Press(Keys.F5)
                  End Sub)
            Assert.Equal(4, p.Messages.Count)
            Assert.Equal(saved, p.Rows(SavedOf))
        End Using
    End Sub

    ' Job 9: a wrong box sets the error flag and shows its note (or message 17); every output and F9 then
    ' stop with message 17 until the box is put right.
    <Fact>
    Public Sub InputErrors_StopEveryOutputUntilPutRight()
        Using p As New Prog(Base)
            Const Msg17 As String = "入力に誤りがあります。確認してください。"
            p.Run(Sub()
                      Dim s = Prog.Screen()
                      Dates("2024/05/01", "2024/05/31")
                      Dim cases = {
                          Tuple.Create(CType(s.txt店舗From, TextBox), "abc", "0", "店舗を設定してください。　０－９９９９９"),
                          Tuple.Create(CType(s.txt部門To, TextBox), "-1", "9999", "部門を設定してください。　０－９９９９"),
                          Tuple.Create(CType(s.txt日付From, TextBox), "2024/02/30", "2024/05/01", "日付を設定してください。"),
                          Tuple.Create(CType(s.txt日付To, TextBox), "2024/04/30", "2024/05/31", Msg17)}   ' From after To
                      For Each c In cases
                          Prog.Type(c.Item1, c.Item2)
                          Assert.True(s.mblnERR_On, c.Item2)
                          Assert.Contains(c.Item4, Prog.Texts(s.CntFP))
                          For Each k In {Keys.F5, Keys.F6, Keys.F7, Keys.F8, Keys.F9}
                              s.CntFP.mcntFPstrMsg = "" : s.CntFP.cntsubFP_Disp(5)   ' blank the line: each key must show 17 itself
                              Prog.Press(k)
                              Assert.Contains(Msg17, Prog.Texts(s.CntFP))
                          Next
                          Assert.Empty(p.Messages)
                          Assert.Empty(p.Seen)
                          Prog.Type(c.Item1, c.Item3)
                          Assert.False(s.mblnERR_On, c.Item3)
                      Next
                      Prog.Press(Keys.F5)          ' now past the input check, on to the stock check
                      Assert.Equal({"先月のデータがありません。在庫集計を行ってください。"}, p.Messages)
                  End Sub)
        End Using
    End Sub

End Class
