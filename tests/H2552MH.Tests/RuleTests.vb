''' <summary>The rules the jobs rest on: closing-period dates, outer joins, ZAIRI replaced not duplicated, 中断, failed queries.</summary>
Public Class RuleTests

    ' cls共通.mCls日付管理: first and last day of the closing period holding StartDate..EndDate.
    ' Closing day 20: a period runs from the 21st to the 20th; 0 or 28 and over: the calendar month.
    <Theory>
    <InlineData(20, 20240425, 20240425, 20240421, 20240520)>   ' after the 20th: 04/21–05/20
    <InlineData(20, 20240420, 20240420, 20240321, 20240420)>   ' the closing day itself ends its period
    <InlineData(20, 20240110, 20240110, 20231221, 20240120)>   ' across the year end
    <InlineData(20, 20240105, 20240325, 20231221, 20240420)>   ' start's period start .. end's period end
    <InlineData(0, 20240215, 20240215, 20240201, 20240229)>    ' month end, leap February
    <InlineData(31, 20230215, 20230215, 20230201, 20230228)>
    <InlineData(28, 20240410, 20240410, 20240401, 20240430)>
    Public Sub ClosingPeriod_FirstAndLastDay(closing As Integer, startDate As Integer, endDate As Integer, first As Integer, last As Integer)
        Dim d As New cls共通.mCls日付管理 With {.mint締日 = closing, .mintStartDate = startDate, .mintEndDate = endDate}
        d.Fnc日付範囲取得()
        Assert.Equal({first, last}, {d.mintStart月日付, d.mintEnd月日付})
        d.Fnc年月範囲取得()
        Assert.Equal({first, last}, {d.mintStart月日付, d.mintEnd月日付})
    End Sub

    ' The report (F5, 部門別) joins every product of a department to its movements with outer joins:
    ' a product with only a stocktake difference and no other movement still counts in the closing stock.
    <Fact>
    Public Sub Report_OuterJoinKeepsProductWithoutMovement()
        Using p As New Prog(JobTests.Base & "
INSERT INTO SYOHN (KAISYA, TENPO, BUMON, CD, NM, DKIN, SDKIN, BUDUMI_PKIN, BUDUMI_KIN) VALUES
 (1, 1, 10, 1001, '緑茶', 60, 100, 70, 30), (1, 1, 20, 2001, 'Tシャツ', 800, 1000, 600, 400);
INSERT INTO SITZM (KAISYA, S_DATE, TENPO, BUMON, JAN, KUBN, KOSU, SDKEI, BUDUMI_PKEI, BUDUMI_KEI) VALUES (1, 20240510, 1, 10, 1001, 1, 5, 500, 350, 150);
INSERT INTO TANRI VALUES (1, 1, 20240520);
INSERT INTO ZAITZ (KAISYA, S_DATE, TENPO, BUMON, JAN, TAKOSU, TYKOSU) VALUES (1, 20240520, 1, 20, 2001, 4, 5);
" & JobTests.ZairiCols & "(1, 20240430, 1, 10, 1000, 700, 300, 0, 0), (1, 20240430, 1, 20, 3000, 1800, 1200, 0, 0), (2, 20240430, 1, 10, 5000, 5000, 5000, 0, 0);")
            p.Run(Sub()
                      Prog.Screen().Controls.OfType(Of GroupBox)().Single(Function(g) g.Visible).Controls.OfType(Of RadioButton)().Single(Function(r) r.Text = "部門別").Checked = True
                      JobTests.Dates("2024/05/01", "2024/05/31")
                      Prog.Press(Keys.F5)
                  End Sub)
            ' dept 10: opening 1000/700/300 + 5 bought x (100/70/30) = 1500 / 1050 / 450
            ' dept 20: opening 3000/1800/1200 + count 4 - book 5 = -1 x (1000/600/400) = 2000 / 1200 / 800
            ' store 2 has nothing, so no row; company 2's stock of store 1 dept 10 is not company 1's
            Dim rows = p.Preview.Rows.Cast(Of DataRow)().Select(Function(r) String.Join(",", {"TENPO_CD", "BUMON_CD", "ST_SDKIN", "SIIRE", "ET_SDKIN", "ET_DUMIP", "ET_DUMIE"}.Select(Function(c) CDec(r(c)).ToString("0.####"))))
            Assert.Equal({"1,10,1000,500,1500,1050,450", "1,20,3000,0,2000,1200,800"}, rows)
        End Using
    End Sub

    ' F9 deletes the month's ZAIRI rows of the stores and departments in range before it inserts: pressed twice
    ' it leaves one row per store and department, and rows of other stores, departments or months stay as they were.
    <Fact>
    Public Sub F9_ReplacesZairiRowsNotDuplicates()
        Using p As New Prog(JobTests.Base & "
INSERT INTO SYOHN (KAISYA, TENPO, BUMON, CD, NM, DKIN, SDKIN, BUDUMI_PKIN, BUDUMI_KIN) VALUES
 (1, 1, 10, 1001, '緑茶', 60, 100, 70, 30), (1, 2, 10, 1001, '緑茶', 60, 100, 70, 30);
INSERT INTO TANRI VALUES (1, 1, 20240420), (1, 2, 20240420);
INSERT INTO ZAITZ (KAISYA, S_DATE, TENPO, BUMON, JAN, TAKOSU, TYKOSU) VALUES (1, 20240420, 1, 10, 1001, 10, 10), (1, 20240420, 2, 10, 1001, 6, 6);
" & JobTests.ZairiCols & "(1, 20240430, 2, 10, 111, 111, 111, 0, 0), (1, 20240430, 1, 20, 222, 222, 222, 0, 0), (1, 20240331, 1, 10, 777, 777, 777, 0, 0);")
            p.Run(Sub()
                      Prog.Type(Prog.Screen().txt店舗From, "1")
                      Prog.Type(Prog.Screen().txt店舗To, "1")
                      Prog.Type(Prog.Screen().txt部門To, "10")
                      JobTests.Dates("2024/05/01", "2024/05/31")
                      Prog.Press(Keys.F9)
                      Prog.Press(Keys.F9)
                  End Sub)
            Assert.Equal({"前月の在庫データを登録しました", "前月の在庫データを登録しました"}, p.Messages)
            ' store 1: counted 10 x 100/70/30, once; its dept 20 (out of range) keeps its 222; store 2 (out of range)
            ' keeps its 111 rather than 6 x 100
            Assert.Equal({"1,10,1000,700,300", "1,20,222,222,222", "2,10,111,111,111"}, p.Rows(JobTests.ZairiOf & "20240430 ORDER BY TENPO, BUMON"))
            Assert.Equal({"1,10,777,777,777"}, p.Rows(JobTests.ZairiOf & "20240331"))
        End Using
    End Sub

    ' mFrm在庫集計: 中断 pressed while F9's commands run stops before the next command; the result is Cancel
    ' and the month is not rebuilt.
    <Fact>
    Public Sub StockCommands_CancelStopsBeforeNextCommand()
        Using p As New Prog(JobTests.Base & "
INSERT INTO SYOHN (KAISYA, TENPO, BUMON, CD, NM, DKIN, SDKIN, BUDUMI_PKIN, BUDUMI_KIN) VALUES (1, 1, 10, 1001, '緑茶', 60, 100, 70, 30);
INSERT INTO TANRI VALUES (1, 1, 20240420);
INSERT INTO ZAITZ (KAISYA, S_DATE, TENPO, BUMON, JAN, TAKOSU, TYKOSU) VALUES (1, 20240420, 1, 10, 1001, 10, 10);
")
            Dim result As DialogResult
            p.Run(Sub()
                      JobTests.Dates("2024/05/01", "2024/05/31")
                      Dim cmds = Prog.CallMethod(Prog.Field(p, "mainForm"), "fnc在庫集計SQL作成")
                      Using f As New mFrm在庫集計(CType(Prog.M("gobjCommDB"), clsCommDB.mclsCommDB), CStr(Prog.M("gstrIniオラクル")), "H2552MH", cmds)
                          Dim cancel = CType(Prog.Field(f, "btnCancel"), Button)
                          ' posted twice: clicked from the message loop once the form runs its commands
                          AddHandler f.Load, Sub() f.BeginInvoke(New MethodInvoker(Sub() f.BeginInvoke(New MethodInvoker(AddressOf cancel.PerformClick))))
                          result = f.ShowDialog()
                      End Using
                  End Sub)
            Assert.Equal(DialogResult.Cancel, result)
            Assert.Equal({"処理中断が宣言されました."}, p.Messages)
            Assert.Empty(p.Rows(JobTests.ZairiOf & "20240430"))
        End Using
    End Sub

    ' mclsDbDataAccess.pfcGetTbl: a failed query returns Nothing, also when a parameter has no value to log.
    <Fact>
    Public Sub GetTbl_FailedQueryWithUnsetParameter_ReturnsNothing()
        Using p As New Prog(JobTests.Base)
            Dim db As New mclsDbDataAccess(New clsCommDB.mclsCommDB, "Data Source=" & p.DbFile, "H2552MH")
            Assert.True(db.pfcOpen())
            Dim cmd As New Oracle.DataAccess.Client.OracleCommand("SELECT NM FROM NOSUCH WHERE CD = :CD")
            cmd.Parameters.Add("CD", Oracle.DataAccess.Client.OracleDbType.Int32, Nothing, ParameterDirection.Input)
            Assert.Null(db.pfcGetTbl(cmd))
            db.pfcClose()
        End Using
    End Sub

End Class
