Option Strict Off
Option Explicit On

Imports Oracle.DataAccess.Client
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf
Imports System.Text

Partial Public Class InventoryReportForm
    Inherits Form

    ''' <summary>
    ''' Returns two commands that must run in list order: the DELETE clears the target date's ZAIRI
    ''' rows, then the INSERT rebuilds them. The INSERT does not check for existing rows, so running
    ''' it alone or twice duplicates the totals.
    ''' </summary>
    Private Function fnc在庫保存SQL作成() As List(Of OracleCommand)
        'SQL作成
        Dim lstrSQL_DEL As StringBuilder
        ' lobjOraDB_DEL and lobjOraCmd are the two commands this method builds. They are added to
        ' lst_lobjOraDBList in that order, DELETE first and INSERT second.
        Dim lobjOraDB_DEL As OracleCommand
        Dim lobjOraCmd As OracleCommand
        Dim lstrSQL_ZAI As StringBuilder
        ' lstrSUB holds the item-level FROM list and its join conditions. lstrSQL_ZAI_ET wraps it
        ' into the ET_ZAIKO inline view, and lstrSQL_ZAI then appends that view as its last FROM
        ' item.
        Dim lstrSUB As StringBuilder
        Dim lstrSQL_ZAI_ET As StringBuilder
        ' ldtmStartDate holds the last day of the month before the From month. It is passed to
        ' gobj日付管理 to locate the opening ZAIRI rows, and plus one day it becomes P_SDATE_FROM.
        Dim ldtmStartDate As Date
        Dim ldtm日付From As Date
        Dim strZAIRIStartDate As String

        Dim lst_lobjOraDBList As New List(Of OracleCommand)

        ' lint対象日付 is concatenated into both the DELETE text and the INSERT text rather than bound
        ' as a parameter.
        Dim lint対象日付 As Integer

        ' The To date text with slashes removed, "yyyy/MM/dd" becoming the integer yyyyMMdd, is
        ' both the S_DATE to delete and the S_DATE written. CInt throws if the text is not numeric
        ' after that.
        lint対象日付 = CInt(gFrmプリント範囲.txt日付To.Text.Replace("/", ""))

        ' Only the year and month of the From date are used, so 2017/07/15 and 2017/07/01 give the
        ' same window and the same opening balance. Date.Parse throws on text that is not a date,
        ' and nothing in this method catches it.
        ldtm日付From = Date.Parse(gFrmプリント範囲.txt日付From.Text)
        ' The first day of the From month minus one day gives the last day of the previous month,
        ' which crosses into the previous year for a January From. Movements are counted from the
        ' day after it, the first day of the From month, so a From later in the month skips none.
        ldtmStartDate = New Date(ldtm日付From.Year, ldtm日付From.Month, 1).AddDays(-1)

        ' Start and end are both set to that one day before the two gobj日付管理 calls, as
        ' fnc在庫確認SQL作成 and fnc在庫集計SQL作成 also do. mintEnd月日付 therefore names the same S_DATE that
        ' those methods check and write, so the MZAIKO opening balance below reads the rows
        ' written by fnc在庫集計SQL作成.
        With gobj日付管理
            ' The yyyyMMdd string is assigned as it is, relying on Option Strict Off for any
            ' conversion. The two other methods pass it through CInt first.
            .mintStartDate = ldtmStartDate.ToString("yyyyMMdd")
            .mintEndDate = ldtmStartDate.ToString("yyyyMMdd")
            .Fnc日付範囲取得()
            .Fnc年月範囲取得()
            ' Format inserts slashes into the eight-digit number, so a value such as 20170630
            ' becomes 2017/06/30. The Replace at ZAIRI.S_DATE strips them again.
            strZAIRIStartDate = Format(.mintEnd月日付, "0000/00/00")
        End With

        '-- 在庫が存在していた更新を取消すためにデリートを発行する
        lstrSQL_DEL = New StringBuilder
        ' Company and target date are concatenated into the text. The store and department ranges
        ' are bound, the same ones the INSERT rebuilds.
        lstrSQL_DEL.Append("DELETE FROM ZAIRI " & vbNewLine)
        lstrSQL_DEL.Append("WHERE " & vbNewLine)
        ' S_DATE here is the To date, not a month end, so each run replaces the rows saved for
        ' that exact To date. For example, To 2017/07/20 deletes S_DATE 20170720 within the
        ' company, store and department ranges, and leaves rows for other dates alone.
        lstrSQL_DEL.Append("S_DATE = " & lint対象日付 & " AND " & vbNewLine)
        lstrSQL_DEL.Append("KAISYA = " & gintIni会社.ToString & " AND " & vbNewLine)
        ' The ranges are bound as the raw text of the fields, not passed through Val as
        ' fnc在庫集計SQL作成 does. The INSERT binds the same text, so the delete and the rebuild cover
        ' the same stores and departments.
        lstrSQL_DEL.Append("TENPO BETWEEN :P_TENPO_FROM AND :P_TENPO_TO AND " & vbNewLine)
        lstrSQL_DEL.Append("BUMON BETWEEN :P_BUMON_FROM AND :P_BUMON_TO")

        ' The command gets no connection here. This method only builds the list, and sub在庫保存処理
        ' hands the whole list to mFrm在庫集計.
        lobjOraDB_DEL = New OracleCommand(lstrSQL_DEL.ToString)

        ' Named binding lets each parameter added once serve every placeholder of that name.
        ' Positional binding would need one parameter per occurrence.
        lobjOraDB_DEL.BindByName = True
        lobjOraDB_DEL.Parameters.Add("P_TENPO_FROM", OracleDbType.Varchar2, gFrmプリント範囲.txt店舗From.Text, ParameterDirection.Input)
        lobjOraDB_DEL.Parameters.Add("P_TENPO_TO", OracleDbType.Varchar2, gFrmプリント範囲.txt店舗To.Text, ParameterDirection.Input)
        lobjOraDB_DEL.Parameters.Add("P_BUMON_FROM", OracleDbType.Varchar2, gFrmプリント範囲.txt部門From.Text, ParameterDirection.Input)
        lobjOraDB_DEL.Parameters.Add("P_BUMON_TO", OracleDbType.Varchar2, gFrmプリント範囲.txt部門To.Text, ParameterDirection.Input)

        ' This is index 0 of the list, and sub在庫保存処理 passes the list on in this order.
        lst_lobjOraDBList.Add(lobjOraDB_DEL)

        '在庫期首在庫数の作成
        lstrSUB = New StringBuilder
        ' This item-level ZAIKO lists every SYOHN item in the store and department ranges, one row
        ' per store, department and code. It is the driving table to which every movement subquery
        ' below is outer-joined.
        lstrSUB.Append("(SELECT " & vbNewLine)
        lstrSUB.Append("  SYOHN.TENPO," & vbNewLine)
        lstrSUB.Append("  SYOHN.BUMON," & vbNewLine)
        ' CD is aliased to JAN so it can be matched against the JAN columns of the movement
        ' subqueries in the joins.
        lstrSUB.Append("  SYOHN.CD JAN," & vbNewLine)
        ' DKIN feeds only ARARI in ET_ZAIKO. SDKIN and the two margin columns are what value the
        ' net quantity.
        lstrSUB.Append("  SYOHN.DKIN," & vbNewLine)
        lstrSUB.Append("  SYOHN.SDKIN," & vbNewLine)
        ' Unit margins are zeroed when SDKIN is 0, so such items add nothing to ET_DUMIP or
        ' ET_DUMIE even when they have movements.
        lstrSUB.Append("  CASE WHEN SYOHN.SDKIN <> 0 THEN SYOHN.BUDUMI_PKIN" & vbNewLine)
        lstrSUB.Append("  ELSE 0 END AS BUDUMI_PKIN," & vbNewLine)
        lstrSUB.Append("  CASE WHEN SYOHN.SDKIN <> 0 THEN SYOHN.BUDUMI_KIN" & vbNewLine)
        lstrSUB.Append("  ELSE 0 END AS BUDUMI_KIN " & vbNewLine)
        lstrSUB.Append("FROM " & vbNewLine)
        lstrSUB.Append("  SYOHN " & vbNewLine)
        lstrSUB.Append("WHERE " & vbNewLine)
        lstrSUB.Append("  SYOHN.KAISYA = " & gintIni会社.ToString & "  AND" & vbNewLine)
        lstrSUB.Append("  SYOHN.TENPO BETWEEN :P_TENPO_FROM AND :P_TENPO_TO  AND" & vbNewLine)
        lstrSUB.Append("  SYOHN.BUMON BETWEEN :P_BUMON_FROM AND :P_BUMON_TO" & vbNewLine)
        lstrSUB.Append(") ZAIKO, " & vbNewLine)
        '仕入の集計
        lstrSUB.Append("(SELECT" & vbNewLine)
        lstrSUB.Append("  SITZM.TENPO," & vbNewLine)
        lstrSUB.Append("  SITZM.BUMON," & vbNewLine)
        lstrSUB.Append("  SITZM.JAN," & vbNewLine)
        lstrSUB.Append("  SUM(SITZM.KOSU) KOSU" & vbNewLine)
        lstrSUB.Append("FROM" & vbNewLine)
        lstrSUB.Append("  SITZM" & vbNewLine)
        lstrSUB.Append("WHERE" & vbNewLine)
        lstrSUB.Append("  SITZM.KAISYA = " & gintIni会社.ToString & "  AND" & vbNewLine)
        ' DELDATE = 0 keeps only undeleted rows. The same filter is applied to every movement
        ' table here.
        lstrSUB.Append("  SITZM.KUBN IN (1,2,11,12)  AND " & vbNewLine)
        lstrSUB.Append("  SITZM.DELDATE = 0  AND " & vbNewLine)
        lstrSUB.Append("  SITZM.TENPO BETWEEN :P_TENPO_FROM AND :P_TENPO_TO  AND" & vbNewLine)
        lstrSUB.Append("  SITZM.BUMON BETWEEN :P_BUMON_FROM AND :P_BUMON_TO  AND" & vbNewLine)
        ' BETWEEN includes both ends, so the window runs from the first day of the From month
        ' through the To date. For From 2017/07/15 and To 2017/07/20 it covers 20170701 to
        ' 20170720, unlike the strict bounds used in fnc在庫集計SQL作成.
        lstrSUB.Append("  SITZM.S_DATE BETWEEN :P_SDATE_FROM AND :P_SDATE_TO" & vbNewLine)
        lstrSUB.Append("GROUP BY SITZM.TENPO,SITZM.BUMON,SITZM.JAN ) SIIRE," & vbNewLine)
        '移動入の集計
        lstrSUB.Append("(SELECT" & vbNewLine)
        lstrSUB.Append("  IDOTZ.TENPO," & vbNewLine)
        lstrSUB.Append("  IDOTZ.BUMON," & vbNewLine)
        lstrSUB.Append("  IDOTZ.JAN," & vbNewLine)
        lstrSUB.Append("  SUM(IDOTZ.KOSU) KOSU" & vbNewLine)
        lstrSUB.Append("FROM" & vbNewLine)
        lstrSUB.Append("  IDOTZ" & vbNewLine)
        lstrSUB.Append("WHERE" & vbNewLine)
        lstrSUB.Append("  IDOTZ.KAISYA = " & gintIni会社.ToString & "  AND" & vbNewLine)
        lstrSUB.Append("  IDOTZ.KUBN IN (1,2) AND " & vbNewLine)
        lstrSUB.Append("  IDOTZ.DELDATE = 0 AND " & vbNewLine)
        lstrSUB.Append("  IDOTZ.TENPO BETWEEN :P_TENPO_FROM AND :P_TENPO_TO  AND" & vbNewLine)
        lstrSUB.Append("  IDOTZ.BUMON BETWEEN :P_BUMON_FROM AND :P_BUMON_TO  AND" & vbNewLine)
        lstrSUB.Append("  IDOTZ.S_DATE BETWEEN :P_SDATE_FROM AND :P_SDATE_TO" & vbNewLine)
        lstrSUB.Append("GROUP BY IDOTZ.TENPO,IDOTZ.BUMON,IDOTZ.JAN ) IDO," & vbNewLine)
        '振替出の集計
        lstrSUB.Append("(SELECT" & vbNewLine)
        lstrSUB.Append("  IDOTZ.TENPO," & vbNewLine)
        lstrSUB.Append("  IDOTZ.BUMON," & vbNewLine)
        lstrSUB.Append("  IDOTZ.JAN," & vbNewLine)
        lstrSUB.Append("  SUM(IDOTZ.KOSU) KOSU" & vbNewLine)
        lstrSUB.Append("FROM" & vbNewLine)
        lstrSUB.Append("  IDOTZ" & vbNewLine)
        lstrSUB.Append("WHERE" & vbNewLine)
        lstrSUB.Append("  IDOTZ.KAISYA = " & gintIni会社.ToString & "  AND" & vbNewLine)
        lstrSUB.Append("  IDOTZ.KUBN IN (11,12) AND " & vbNewLine)
        ' Transfer-out counts only these FRKUBN codes and adds KOSU unchanged in the net quantity.
        lstrSUB.Append("  IDOTZ.FRKUBN IN (1,11,90,99) AND " & vbNewLine)
        lstrSUB.Append("  IDOTZ.DELDATE = 0 AND " & vbNewLine)
        lstrSUB.Append("  IDOTZ.TENPO BETWEEN :P_TENPO_FROM AND :P_TENPO_TO  AND" & vbNewLine)
        lstrSUB.Append("  IDOTZ.BUMON BETWEEN :P_BUMON_FROM AND :P_BUMON_TO  AND" & vbNewLine)
        lstrSUB.Append("  IDOTZ.S_DATE BETWEEN :P_SDATE_FROM AND :P_SDATE_TO" & vbNewLine)
        lstrSUB.Append("GROUP BY IDOTZ.TENPO,IDOTZ.BUMON,IDOTZ.JAN ) FRI," & vbNewLine)
        '棚卸増減の集計
        lstrSUB.Append("(SELECT" & vbNewLine)
        lstrSUB.Append("  ZAITZ.TENPO," & vbNewLine)
        lstrSUB.Append("  ZAITZ.BUMON," & vbNewLine)
        lstrSUB.Append("  ZAITZ.JAN," & vbNewLine)
        ' Stocktake difference per item is TAKOSU minus TYKOSU, summed over the selected stocktake
        ' date.
        lstrSUB.Append("  SUM(ZAITZ.TAKOSU - ZAITZ.TYKOSU) KOSU" & vbNewLine)
        lstrSUB.Append("FROM" & vbNewLine)
        lstrSUB.Append("  ZAITZ," & vbNewLine)
        ' Picks the latest stocktake date per store within the range. Only ZAITZ rows on that one
        ' date are counted, so earlier stocktakes in the same range are ignored, and stores with
        ' no stocktake in the range add no TANA rows.
        lstrSUB.Append("(SELECT" & vbNewLine)
        lstrSUB.Append("  TANRI.CD," & vbNewLine)
        ' Grouping by TANRI.CD gives one stocktake date per store, so the ZAITZ match on TANA_DATE
        ' cannot multiply rows across several dates.
        lstrSUB.Append(" NVL( MAX(TANRI.TAN_DATE),0) TANA_DATE" & vbNewLine)
        lstrSUB.Append("FROM" & vbNewLine)
        lstrSUB.Append("  TANRI" & vbNewLine)
        lstrSUB.Append("WHERE" & vbNewLine)
        lstrSUB.Append("  TANRI.KAISYA = " & gintIni会社.ToString & "  AND" & vbNewLine)
        lstrSUB.Append("  TANRI.CD BETWEEN :P_TENPO_FROM AND :P_TENPO_TO  AND" & vbNewLine)
        lstrSUB.Append("  TANRI.TAN_DATE BETWEEN :P_SDATE_FROM AND :P_SDATE_TO" & vbNewLine)
        lstrSUB.Append("GROUP BY TANRI.CD) TANAD " & vbNewLine)
        lstrSUB.Append("WHERE" & vbNewLine)
        lstrSUB.Append("  ZAITZ.KAISYA = " & gintIni会社.ToString & "  AND" & vbNewLine)
        lstrSUB.Append("  ZAITZ.DELDATE = 0 AND " & vbNewLine)
        lstrSUB.Append("  ZAITZ.TENPO = TANAD.CD AND" & vbNewLine)
        lstrSUB.Append("  ZAITZ.BUMON BETWEEN :P_BUMON_FROM AND :P_BUMON_TO  AND" & vbNewLine)
        lstrSUB.Append("  ZAITZ.S_DATE = TANAD.TANA_DATE " & vbNewLine)
        lstrSUB.Append("GROUP BY ZAITZ.TENPO,ZAITZ.BUMON,ZAITZ.JAN ) TANA," & vbNewLine)
        '売上の集計
        lstrSUB.Append("(SELECT" & vbNewLine)
        lstrSUB.Append("  URTZM.TENPO," & vbNewLine)
        lstrSUB.Append("  URTZM.BUMON," & vbNewLine)
        lstrSUB.Append("  URTZM.JAN," & vbNewLine)
        lstrSUB.Append("  SUM(URTZM.URKEI) URKEI," & vbNewLine)
        lstrSUB.Append("  SUM(URTZM.KOSU) KOSU" & vbNewLine)
        lstrSUB.Append("FROM" & vbNewLine)
        lstrSUB.Append("  URTZM" & vbNewLine)
        lstrSUB.Append("WHERE" & vbNewLine)
        lstrSUB.Append("  URTZM.KAISYA = " & gintIni会社.ToString & "  AND" & vbNewLine)
        lstrSUB.Append("  URTZM.KUBN IN (1,2) AND" & vbNewLine)
        lstrSUB.Append("  URTZM.DELDATE = 0 AND" & vbNewLine)
        lstrSUB.Append("  URTZM.TENPO BETWEEN :P_TENPO_FROM AND :P_TENPO_TO  AND" & vbNewLine)
        lstrSUB.Append("  URTZM.BUMON BETWEEN :P_BUMON_FROM AND :P_BUMON_TO  AND" & vbNewLine)
        lstrSUB.Append("  URTZM.S_DATE BETWEEN :P_SDATE_FROM AND :P_SDATE_TO" & vbNewLine)
        lstrSUB.Append("GROUP BY URTZM.TENPO,URTZM.BUMON,URTZM.JAN) URI" & vbNewLine)
        lstrSUB.Append("WHERE" & vbNewLine)
        ' Oracle (+) outer joins keep every SYOHN item. Movements for an item with no SYOHN row in
        ' the range are dropped from the quantity valuation.
        lstrSUB.Append("  ZAIKO.TENPO = SIIRE.TENPO(+) AND" & vbNewLine)
        lstrSUB.Append("  ZAIKO.BUMON = SIIRE.BUMON(+) AND" & vbNewLine)
        lstrSUB.Append("  ZAIKO.JAN = SIIRE.JAN(+) AND" & vbNewLine)
        lstrSUB.Append("  ZAIKO.TENPO = IDO.TENPO(+) AND" & vbNewLine)
        lstrSUB.Append("  ZAIKO.BUMON = IDO.BUMON(+) AND" & vbNewLine)
        lstrSUB.Append("  ZAIKO.JAN = IDO.JAN(+) AND" & vbNewLine)
        lstrSUB.Append("  ZAIKO.TENPO = FRI.TENPO(+) AND" & vbNewLine)
        lstrSUB.Append("  ZAIKO.BUMON = FRI.BUMON(+) AND" & vbNewLine)
        lstrSUB.Append("  ZAIKO.JAN = FRI.JAN(+) AND" & vbNewLine)
        lstrSUB.Append("  ZAIKO.TENPO = TANA.TENPO(+) AND" & vbNewLine)
        lstrSUB.Append("  ZAIKO.BUMON = TANA.BUMON(+) AND" & vbNewLine)
        lstrSUB.Append("  ZAIKO.JAN = TANA.JAN(+) AND" & vbNewLine)
        lstrSUB.Append("  ZAIKO.TENPO = URI.TENPO(+) AND" & vbNewLine)
        lstrSUB.Append("  ZAIKO.BUMON = URI.BUMON(+) AND" & vbNewLine)
        lstrSUB.Append("  ZAIKO.JAN = URI.JAN(+) " & vbNewLine)

        lstrSQL_ZAI_ET = New StringBuilder

        ' ET_ZAIKO values the window's movements item by item at the current SYOHN prices, then
        ' rolls them up per store and department.
        lstrSQL_ZAI_ET.Append("(SELECT " & vbNewLine)
        ' NVL maps a null store or department key to 0, matching the NVL applied to the
        ' department-level ZAIKO keys in the outer SELECT.
        lstrSQL_ZAI_ET.Append("  NVL(ZAIKO.TENPO,0) TENPO, " & vbNewLine)
        lstrSQL_ZAI_ET.Append("  NVL(ZAIKO.BUMON,0) BUMON, " & vbNewLine)
        ' ARARI is the sales amount minus the sales quantity priced at DKIN. For example, URKEI
        ' 1000 for 5 units with DKIN 150 gives 1000 - 750 = 250.
        lstrSQL_ZAI_ET.Append("  SUM(NVL(URI.URKEI,0) - NVL(URI.KOSU,0) * NVL(ZAIKO.DKIN,0)) ARARI ," & vbNewLine)
        ' Net quantity is purchases + transfers in - sales + transfer-out + stocktake difference.
        ' Only sales are subtracted, so FRI and TANA must carry their own sign in KOSU. Example:
        ' (10 + 2 - 5 - 1 - 1) x SDKIN 100 = 500. The inner NVLs turn unmatched outer-join rows
        ' into 0 so one missing source does not null the whole row.
        lstrSQL_ZAI_ET.Append("  SUM(NVL(NVL(SIIRE.KOSU,0) + NVL(IDO.KOSU,0) - NVL(URI.KOSU,0) + NVL(FRI.KOSU,0) + NVL(TANA.KOSU,0),0) * NVL(ZAIKO.SDKIN,0)) ET_SDKIN ," & vbNewLine)
        ' This uses the same net quantity as ET_SDKIN, priced at BUDUMI_PKIN, and the next line
        ' prices it at BUDUMI_KIN. All three quantity expressions must change together.
        lstrSQL_ZAI_ET.Append("  SUM(NVL(NVL(SIIRE.KOSU,0) + NVL(IDO.KOSU,0) - NVL(URI.KOSU,0) + NVL(FRI.KOSU,0) + NVL(TANA.KOSU,0),0) * NVL(ZAIKO.BUDUMI_PKIN,0)) ET_DUMIP ," & vbNewLine)
        lstrSQL_ZAI_ET.Append("  SUM(NVL(NVL(SIIRE.KOSU,0) + NVL(IDO.KOSU,0) - NVL(URI.KOSU,0) + NVL(FRI.KOSU,0) + NVL(TANA.KOSU,0),0) * NVL(ZAIKO.BUDUMI_KIN,0)) ET_DUMIE " & vbNewLine)
        lstrSQL_ZAI_ET.Append("FROM " & vbNewLine)
        lstrSQL_ZAI_ET.Append(lstrSUB.ToString)
        lstrSQL_ZAI_ET.Append("GROUP BY" & vbNewLine)
        ' Rolled up to store and department so it joins one-to-one with the other department-level
        ' subqueries in the outer query.
        lstrSQL_ZAI_ET.Append("  ZAIKO.TENPO,ZAIKO.BUMON ) ET_ZAIKO" & vbNewLine)


        lstrSQL_ZAI = New StringBuilder

        ' There are sixteen target columns, two more than fnc在庫集計SQL作成 writes: RIEKI_DUMIPKIN and
        ' RIEKI_DUMIKIN. The SELECT below maps to them by position, so its column order must match
        ' this list.
        lstrSQL_ZAI.Append("INSERT INTO ZAIRI " & vbNewLine)
        lstrSQL_ZAI.Append("(KAISYA,S_DATE,TENPO,BUMON,ZAI_SDKIN,ZAI_DUMIPKIN,ZAI_DUMIKIN,RIEKI_DUMIPKIN, ")
        lstrSQL_ZAI.Append("RIEKI_DUMIKIN,SETDATE,HENDATE,DELDATE,KOSDATE,KOSTIME,TNMTNO,PGMID)" & vbNewLine)
        lstrSQL_ZAI.Append("SELECT" & vbNewLine)
        lstrSQL_ZAI.Append(gintIni会社.ToString & " KAISYA," & vbNewLine)
        ' This is the same lint対象日付 the DELETE uses, so the rows just removed are the ones
        ' recreated here.
        lstrSQL_ZAI.Append(lint対象日付 & " S_DATE," & vbNewLine)
        ' TENPO and BUMON come from the department-level ZAIKO cross product, so every store and
        ' department pair in range gets a row.
        lstrSQL_ZAI.Append("NVL(ZAIKO.TENPO,0) TENPO," & vbNewLine)
        lstrSQL_ZAI.Append("NVL(ZAIKO.BUMON,0) BUMON," & vbNewLine)
        ' Closing stock at SDKIN equals the opening ZAIRI balance plus the item-level valuation,
        ' minus JAN 0 sales, plus JAN 0 transfers. For example, opening 10000, ET_SDKIN 500, BMURI
        ' 200 and BMIDO 50 give 10350. The next two lines repeat this for the two margin amounts.
        lstrSQL_ZAI.Append("ZAIKO.ZAI_SDKIN + (NVL(ET_ZAIKO.ET_SDKIN,0) - NVL(BMURI.SDKIN,0) + NVL(BMIDO.SDKIN,0)) ZAI_SDKIN," & vbNewLine)
        lstrSQL_ZAI.Append("ZAIKO.ZAI_DUMIPKIN + (NVL(ET_ZAIKO.ET_DUMIP,0) - NVL(BMURI.DUMIPKIN,0) + NVL(BMIDO.DUMIPKIN,0)) ZAI_DUMIPKIN," & vbNewLine)
        lstrSQL_ZAI.Append("ZAIKO.ZAI_DUMIKIN + (NVL(ET_ZAIKO.ET_DUMIE,0) - NVL(BMURI.DUMIKIN,0) + NVL(BMIDO.DUMIKIN,0)) ZAI_DUMIKIN," & vbNewLine)
        ' Profit equals the previous RIEKI, plus the opening ZAI, plus the four recorded purchase
        ' and transfer amounts, plus KUZUSI, minus the closing ZAI_DUMIPKIN, which is rebuilt
        ' inline here. For example, RIEKI 0, opening 1000, the four amounts totalling 250, KUZUSI
        ' 20 and closing 900 give 370. A change to the ZAI_DUMIPKIN expression must be copied
        ' here.
        lstrSQL_ZAI.Append("NVL(NVL(ZAIKO.RIEKI_DUMIPKIN,0) + NVL(ZAIKO.ZAI_DUMIPKIN,0) + NVL(NVL(SIIRE.DUMIPKIN,0) + NVL(SIIREHEN.DUMIPKIN,0) + NVL(IDOIR.DUMIPKIN,0) + NVL(IDODE.DUMIPKIN,0),0) + NVL(KUZUSI.DUMIPKIN,0) - (ZAIKO.ZAI_DUMIPKIN + (NVL(ET_ZAIKO.ET_DUMIP,0) - NVL(BMURI.DUMIPKIN,0) + NVL(BMIDO.DUMIPKIN,0))),0) RIEKI_DUMIPKIN," & vbNewLine)
        ' This is the same calculation for the BUDUMI_KIN side, and it must mirror the ZAI_DUMIKIN
        ' expression above it.
        lstrSQL_ZAI.Append("NVL(NVL(ZAIKO.RIEKI_DUMIKIN,0) + NVL(ZAIKO.ZAI_DUMIKIN,0) + NVL(NVL(SIIRE.DUMIKIN,0) + NVL(SIIREHEN.DUMIKIN,0) + NVL(IDOIR.DUMIKIN,0) + NVL(IDODE.DUMIKIN,0),0) + NVL(KUZUSI.DUMIKIN,0) - (ZAIKO.ZAI_DUMIKIN + (NVL(ET_ZAIKO.ET_DUMIE,0) - NVL(BMURI.DUMIKIN,0) + NVL(BMIDO.DUMIKIN,0))),0) RIEKI_DUMIKIN," & vbNewLine)
        ' SETDATE takes the session date, and the change, delete and correction date and time
        ' fields start at 0 for a fresh row.
        lstrSQL_ZAI.Append(gobjCommDB.mintSYSDATE.ToString & " SETDATE, " & vbNewLine)
        lstrSQL_ZAI.Append("0 HENDATE, " & vbNewLine)
        lstrSQL_ZAI.Append("0 DELDATE, " & vbNewLine)
        lstrSQL_ZAI.Append("0 KOSDATE, " & vbNewLine)
        lstrSQL_ZAI.Append("0 KOSTIME, " & vbNewLine)
        ' TNMTNO and PGMID come from process-wide values. PGMID is placed in single quotes as a
        ' string literal.
        lstrSQL_ZAI.Append(gintIni端末.ToString & " TNMTNO," & vbNewLine)
        lstrSQL_ZAI.Append("'" & gstrPGMID & "' PGMID " & vbNewLine)
        lstrSQL_ZAI.Append("FROM" & vbNewLine)
        ' This ZAIKO is the cross product of every department and store in range, so each store
        ' and department pair gets exactly one row even with no previous balance or movements. It
        ' is a different subquery from the item-level ZAIKO inside ET_ZAIKO, which is scoped to
        ' that inline view.
        lstrSQL_ZAI.Append("(SELECT " & vbNewLine)
        lstrSQL_ZAI.Append("  TENPO.CD TENPO," & vbNewLine)
        lstrSQL_ZAI.Append("  TENPO.NM TENPO_NM," & vbNewLine)
        lstrSQL_ZAI.Append("  BUMON.CD BUMON," & vbNewLine)
        lstrSQL_ZAI.Append("  BUMON.NM BUMON_NM," & vbNewLine)
        ' NVL gives a pair with no previous-month ZAIRI row an opening balance and profit of 0, so
        ' that pair starts from zero instead of dropping out.
        lstrSQL_ZAI.Append("  NVL(MZAIKO.ZAI_SDKIN,0) ZAI_SDKIN," & vbNewLine)
        lstrSQL_ZAI.Append("  NVL(MZAIKO.ZAI_DUMIPKIN,0) ZAI_DUMIPKIN," & vbNewLine)
        lstrSQL_ZAI.Append("  NVL(MZAIKO.ZAI_DUMIKIN,0) ZAI_DUMIKIN," & vbNewLine)
        lstrSQL_ZAI.Append("  NVL(MZAIKO.RIEKI_DUMIPKIN,0) RIEKI_DUMIPKIN," & vbNewLine)
        lstrSQL_ZAI.Append("  NVL(MZAIKO.RIEKI_DUMIKIN,0) RIEKI_DUMIKIN" & vbNewLine)
        lstrSQL_ZAI.Append("FROM " & vbNewLine)
        lstrSQL_ZAI.Append("  BUMON,TENPO, " & vbNewLine)
        lstrSQL_ZAI.Append("  (SELECT " & vbNewLine)
        lstrSQL_ZAI.Append("    ZAIRI.BUMON, " & vbNewLine)
        lstrSQL_ZAI.Append("    ZAIRI.TENPO, " & vbNewLine)
        lstrSQL_ZAI.Append("    NVL(ZAIRI.ZAI_SDKIN,0) ZAI_SDKIN, " & vbNewLine)
        lstrSQL_ZAI.Append("    NVL(ZAIRI.ZAI_DUMIPKIN,0) ZAI_DUMIPKIN, " & vbNewLine)
        lstrSQL_ZAI.Append("    NVL(ZAIRI.ZAI_DUMIKIN,0) ZAI_DUMIKIN, " & vbNewLine)
        lstrSQL_ZAI.Append("    NVL(ZAIRI.RIEKI_DUMIPKIN,0) RIEKI_DUMIPKIN, " & vbNewLine)
        lstrSQL_ZAI.Append("    NVL(ZAIRI.RIEKI_DUMIKIN,0) RIEKI_DUMIKIN " & vbNewLine)
        lstrSQL_ZAI.Append("  FROM " & vbNewLine)
        lstrSQL_ZAI.Append("    ZAIRI " & vbNewLine)
        lstrSQL_ZAI.Append("  WHERE " & vbNewLine)
        ' Company is bound as P_KAISYA, an Int32, only here. Every other company condition is
        ' concatenated from gintIni会社.
        lstrSQL_ZAI.Append("    ZAIRI.KAISYA = :P_KAISYA AND " & vbNewLine)
        ' This is the previous month's S_DATE from gobj日付管理, with the slashes removed. For a From
        ' date in July, it reads the rows saved for the June month end as the opening balance.
        lstrSQL_ZAI.Append("    ZAIRI.S_DATE = " & strZAIRIStartDate.Replace("/", "") & " AND " & vbNewLine)
        lstrSQL_ZAI.Append("    ZAIRI.TENPO BETWEEN :P_TENPO_FROM AND :P_TENPO_TO  AND" & vbNewLine)
        lstrSQL_ZAI.Append("    ZAIRI.BUMON BETWEEN :P_BUMON_FROM AND :P_BUMON_TO" & vbNewLine)
        lstrSQL_ZAI.Append("   ) MZAIKO " & vbNewLine)
        lstrSQL_ZAI.Append("WHERE " & vbNewLine)
        lstrSQL_ZAI.Append("  BUMON.KAISYA = " & gintIni会社.ToString & " AND " & vbNewLine)
        lstrSQL_ZAI.Append("  BUMON.CD BETWEEN :P_BUMON_FROM AND :P_BUMON_TO AND " & vbNewLine)
        ' Both conditions on MZAIKO are outer joins, so each BUMON and TENPO combination survives
        ' whether or not an opening row exists for it.
        lstrSQL_ZAI.Append("  BUMON.CD = MZAIKO.BUMON(+) AND " & vbNewLine)
        lstrSQL_ZAI.Append("  TENPO.KAISYA = " & gintIni会社.ToString & "  AND" & vbNewLine)
        lstrSQL_ZAI.Append("  TENPO.CD BETWEEN :P_TENPO_FROM AND :P_TENPO_TO  AND" & vbNewLine)
        lstrSQL_ZAI.Append("  TENPO.CD = MZAIKO.TENPO(+) " & vbNewLine)
        lstrSQL_ZAI.Append(") ZAIKO, " & vbNewLine)
        ' SIIRE takes KUBN 1 and SIIREHEN below takes KUBN 2, both at their recorded SDKEI and
        ' margin totals per store and department. Their margin amounts are added into the RIEKI
        ' columns.
        lstrSQL_ZAI.Append("(SELECT" & vbNewLine)
        lstrSQL_ZAI.Append("  SITZM.TENPO," & vbNewLine)
        lstrSQL_ZAI.Append("  SITZM.BUMON," & vbNewLine)
        lstrSQL_ZAI.Append("  SUM(SITZM.SDKEI) SDKIN," & vbNewLine)
        lstrSQL_ZAI.Append("  SUM(SITZM.BUDUMI_PKEI) DUMIPKIN," & vbNewLine)
        lstrSQL_ZAI.Append("  SUM(SITZM.BUDUMI_KEI) DUMIKIN " & vbNewLine)
        lstrSQL_ZAI.Append("FROM" & vbNewLine)
        lstrSQL_ZAI.Append("  SITZM" & vbNewLine)
        lstrSQL_ZAI.Append("WHERE" & vbNewLine)
        lstrSQL_ZAI.Append("  SITZM.KAISYA = " & gintIni会社.ToString & "  AND" & vbNewLine)
        lstrSQL_ZAI.Append("  SITZM.KUBN = 1 AND " & vbNewLine)
        lstrSQL_ZAI.Append("  SITZM.DELDATE = 0 AND " & vbNewLine)
        lstrSQL_ZAI.Append("  SITZM.TENPO BETWEEN :P_TENPO_FROM AND :P_TENPO_TO  AND" & vbNewLine)
        lstrSQL_ZAI.Append("  SITZM.BUMON BETWEEN :P_BUMON_FROM AND :P_BUMON_TO  AND" & vbNewLine)
        lstrSQL_ZAI.Append("  SITZM.S_DATE BETWEEN :P_SDATE_FROM AND :P_SDATE_TO" & vbNewLine)
        lstrSQL_ZAI.Append("GROUP BY SITZM.TENPO,SITZM.BUMON) SIIRE," & vbNewLine)
        lstrSQL_ZAI.Append("(SELECT" & vbNewLine)
        lstrSQL_ZAI.Append("  SITZM.TENPO," & vbNewLine)
        lstrSQL_ZAI.Append("  SITZM.BUMON," & vbNewLine)
        lstrSQL_ZAI.Append("  SUM(SITZM.SDKEI) SDKIN," & vbNewLine)
        lstrSQL_ZAI.Append("  SUM(SITZM.BUDUMI_PKEI) DUMIPKIN," & vbNewLine)
        lstrSQL_ZAI.Append("  SUM(SITZM.BUDUMI_KEI) DUMIKIN " & vbNewLine)
        lstrSQL_ZAI.Append("FROM" & vbNewLine)
        lstrSQL_ZAI.Append("  SITZM" & vbNewLine)
        lstrSQL_ZAI.Append("WHERE" & vbNewLine)
        lstrSQL_ZAI.Append("  SITZM.KAISYA = " & gintIni会社.ToString & "  AND" & vbNewLine)
        lstrSQL_ZAI.Append("  SITZM.KUBN = 2 AND " & vbNewLine)
        lstrSQL_ZAI.Append("  SITZM.DELDATE = 0 AND " & vbNewLine)
        lstrSQL_ZAI.Append("  SITZM.TENPO BETWEEN :P_TENPO_FROM AND :P_TENPO_TO  AND" & vbNewLine)
        lstrSQL_ZAI.Append("  SITZM.BUMON BETWEEN :P_BUMON_FROM AND :P_BUMON_TO  AND" & vbNewLine)
        lstrSQL_ZAI.Append("  SITZM.S_DATE BETWEEN :P_SDATE_FROM AND :P_SDATE_TO" & vbNewLine)
        lstrSQL_ZAI.Append("GROUP BY SITZM.TENPO,SITZM.BUMON) SIIREHEN," & vbNewLine)
        ' IDOIR takes KUBN 2 and IDODE below takes KUBN 1. The recorded margin totals of both are
        ' added into the RIEKI columns.
        lstrSQL_ZAI.Append("(SELECT" & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.TENPO," & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.BUMON," & vbNewLine)
        lstrSQL_ZAI.Append("  SUM(IDOTZ.SDKEI) SDKIN," & vbNewLine)
        lstrSQL_ZAI.Append("  SUM(IDOTZ.BUDUMI_PKEI) DUMIPKIN," & vbNewLine)
        lstrSQL_ZAI.Append("  SUM(IDOTZ.BUDUMI_KEI) DUMIKIN" & vbNewLine)
        lstrSQL_ZAI.Append("FROM" & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ" & vbNewLine)
        lstrSQL_ZAI.Append("WHERE" & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.KAISYA = " & gintIni会社.ToString & "  AND" & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.KUBN = 2 AND " & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.DELDATE = 0 AND " & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.TENPO BETWEEN :P_TENPO_FROM AND :P_TENPO_TO  AND" & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.BUMON BETWEEN :P_BUMON_FROM AND :P_BUMON_TO  AND" & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.S_DATE BETWEEN :P_SDATE_FROM AND :P_SDATE_TO" & vbNewLine)
        lstrSQL_ZAI.Append("GROUP BY IDOTZ.TENPO,IDOTZ.BUMON) IDOIR," & vbNewLine)
        lstrSQL_ZAI.Append("(SELECT" & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.TENPO," & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.BUMON," & vbNewLine)
        lstrSQL_ZAI.Append("  SUM(IDOTZ.SDKEI) SDKIN," & vbNewLine)
        lstrSQL_ZAI.Append("  SUM(IDOTZ.BUDUMI_PKEI) DUMIPKIN," & vbNewLine)
        lstrSQL_ZAI.Append("  SUM(IDOTZ.BUDUMI_KEI) DUMIKIN" & vbNewLine)
        lstrSQL_ZAI.Append("FROM" & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ" & vbNewLine)
        lstrSQL_ZAI.Append("WHERE" & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.KAISYA = " & gintIni会社.ToString & "  AND" & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.KUBN = 1 AND " & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.DELDATE = 0 AND " & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.TENPO BETWEEN :P_TENPO_FROM AND :P_TENPO_TO  AND" & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.BUMON BETWEEN :P_BUMON_FROM AND :P_BUMON_TO  AND" & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.S_DATE BETWEEN :P_SDATE_FROM AND :P_SDATE_TO" & vbNewLine)
        lstrSQL_ZAI.Append("GROUP BY IDOTZ.TENPO,IDOTZ.BUMON) IDODE," & vbNewLine)
        lstrSQL_ZAI.Append("(SELECT" & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.TENPO," & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.BUMON," & vbNewLine)
        lstrSQL_ZAI.Append("  SUM(IDOTZ.SDKEI) SDKIN," & vbNewLine)
        lstrSQL_ZAI.Append("  SUM(IDOTZ.BUDUMI_PKEI) DUMIPKIN," & vbNewLine)
        lstrSQL_ZAI.Append("  SUM(IDOTZ.BUDUMI_KEI) DUMIKIN" & vbNewLine)
        lstrSQL_ZAI.Append("FROM" & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ" & vbNewLine)
        lstrSQL_ZAI.Append("WHERE" & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.KAISYA = " & gintIni会社.ToString & "  AND" & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.KUBN IN (1,2) AND " & vbNewLine)
        ' Only rows with JAN = 0 are taken here, at their recorded amounts, alongside the
        ' item-level quantity valuation in ET_ZAIKO.
        lstrSQL_ZAI.Append("  IDOTZ.JAN = 0 AND " & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.DELDATE = 0 AND " & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.TENPO BETWEEN :P_TENPO_FROM AND :P_TENPO_TO  AND" & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.BUMON BETWEEN :P_BUMON_FROM AND :P_BUMON_TO  AND" & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.S_DATE BETWEEN :P_SDATE_FROM AND :P_SDATE_TO" & vbNewLine)
        lstrSQL_ZAI.Append("GROUP BY IDOTZ.TENPO,IDOTZ.BUMON) BMIDO," & vbNewLine)
        lstrSQL_ZAI.Append("(SELECT" & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.TENPO," & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.BUMON," & vbNewLine)
        lstrSQL_ZAI.Append("  SUM(IDOTZ.BUDUMI_PKEI) DUMIPKIN," & vbNewLine)
        lstrSQL_ZAI.Append("  SUM(IDOTZ.BUDUMI_KEI) DUMIKIN" & vbNewLine)
        lstrSQL_ZAI.Append("FROM" & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ" & vbNewLine)
        lstrSQL_ZAI.Append("WHERE" & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.KAISYA = " & gintIni会社.ToString & "  AND" & vbNewLine)
        ' KUZUSI is KUBN 11 with FRKUBN 91, a code outside the FRI list (1, 11, 90, 99). It has no
        ' SDKIN and feeds only the profit columns.
        lstrSQL_ZAI.Append("  IDOTZ.KUBN  = 11 AND " & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.FRKUBN  = 91 AND " & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.DELDATE  = 0 AND " & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.TENPO BETWEEN :P_TENPO_FROM AND :P_TENPO_TO  AND" & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.BUMON BETWEEN :P_BUMON_FROM AND :P_BUMON_TO  AND" & vbNewLine)
        lstrSQL_ZAI.Append("  IDOTZ.S_DATE BETWEEN :P_SDATE_FROM AND :P_SDATE_TO" & vbNewLine)
        lstrSQL_ZAI.Append("GROUP BY IDOTZ.TENPO,IDOTZ.BUMON) KUZUSI," & vbNewLine)
        ' URI is grouped per store and department like every outer-joined subquery here, so its
        ' join adds at most one match per ZAIKO row.
        lstrSQL_ZAI.Append("(SELECT" & vbNewLine)
        lstrSQL_ZAI.Append("  URTZM.TENPO," & vbNewLine)
        lstrSQL_ZAI.Append("  URTZM.BUMON," & vbNewLine)
        lstrSQL_ZAI.Append("  SUM(URTZM.URKEI) URKIN " & vbNewLine)
        lstrSQL_ZAI.Append("FROM" & vbNewLine)
        lstrSQL_ZAI.Append("  URTZM" & vbNewLine)
        lstrSQL_ZAI.Append("WHERE" & vbNewLine)
        lstrSQL_ZAI.Append("  URTZM.KAISYA = " & gintIni会社.ToString & "  AND" & vbNewLine)
        lstrSQL_ZAI.Append("  URTZM.KUBN IN (1,2) AND" & vbNewLine)
        lstrSQL_ZAI.Append("  URTZM.DELDATE = 0 AND" & vbNewLine)
        lstrSQL_ZAI.Append("  URTZM.TENPO BETWEEN :P_TENPO_FROM AND :P_TENPO_TO  AND" & vbNewLine)
        lstrSQL_ZAI.Append("  URTZM.BUMON BETWEEN :P_BUMON_FROM AND :P_BUMON_TO  AND" & vbNewLine)
        lstrSQL_ZAI.Append("  URTZM.S_DATE BETWEEN :P_SDATE_FROM AND :P_SDATE_TO" & vbNewLine)
        lstrSQL_ZAI.Append("GROUP BY URTZM.TENPO,URTZM.BUMON) URI ," & vbNewLine)
        ' BMURI takes only JAN 0 sales, at their recorded SDKEI and margin totals. These are
        ' subtracted in the three ZAI columns, alongside the item-level valuation.
        lstrSQL_ZAI.Append("(SELECT" & vbNewLine)
        lstrSQL_ZAI.Append("  URTZM.TENPO," & vbNewLine)
        lstrSQL_ZAI.Append("  URTZM.BUMON," & vbNewLine)
        lstrSQL_ZAI.Append("  SUM(URTZM.SDKEI) SDKIN, " & vbNewLine)
        lstrSQL_ZAI.Append("  SUM(URTZM.BUDUMI_PKEI) DUMIPKIN, " & vbNewLine)
        lstrSQL_ZAI.Append("  SUM(URTZM.BUDUMI_KEI) DUMIKIN " & vbNewLine)
        lstrSQL_ZAI.Append("FROM" & vbNewLine)
        lstrSQL_ZAI.Append("  URTZM" & vbNewLine)
        lstrSQL_ZAI.Append("WHERE" & vbNewLine)
        lstrSQL_ZAI.Append("  URTZM.KAISYA = " & gintIni会社.ToString & "  AND" & vbNewLine)
        lstrSQL_ZAI.Append("  URTZM.KUBN IN (1,2) AND" & vbNewLine)
        lstrSQL_ZAI.Append("  URTZM.JAN = 0 AND" & vbNewLine)
        lstrSQL_ZAI.Append("  URTZM.DELDATE = 0 AND" & vbNewLine)
        lstrSQL_ZAI.Append("  URTZM.TENPO BETWEEN :P_TENPO_FROM AND :P_TENPO_TO  AND" & vbNewLine)
        lstrSQL_ZAI.Append("  URTZM.BUMON BETWEEN :P_BUMON_FROM AND :P_BUMON_TO  AND" & vbNewLine)
        lstrSQL_ZAI.Append("  URTZM.S_DATE BETWEEN :P_SDATE_FROM AND :P_SDATE_TO" & vbNewLine)
        lstrSQL_ZAI.Append("GROUP BY URTZM.TENPO,URTZM.BUMON) BMURI ," & vbNewLine)
        ' ET_ZAIKO must stay the last FROM item. The previous subquery ends with a comma and this
        ' text ends with its alias and no comma.
        lstrSQL_ZAI.Append(lstrSQL_ZAI_ET.ToString)
        lstrSQL_ZAI.Append("WHERE" & vbNewLine)
        ' Every join is outer and every subquery is grouped by store and department, so each ZAIKO
        ' row yields exactly one inserted row and none is duplicated.
        lstrSQL_ZAI.Append("  ZAIKO.BUMON = SIIRE.BUMON(+) AND" & vbNewLine)
        lstrSQL_ZAI.Append("  ZAIKO.BUMON = SIIREHEN.BUMON(+) AND" & vbNewLine)
        lstrSQL_ZAI.Append("  ZAIKO.BUMON = IDOIR.BUMON(+) AND" & vbNewLine)
        lstrSQL_ZAI.Append("  ZAIKO.BUMON = IDODE.BUMON(+) AND" & vbNewLine)
        lstrSQL_ZAI.Append("  ZAIKO.BUMON = KUZUSI.BUMON(+) AND" & vbNewLine)
        lstrSQL_ZAI.Append("  ZAIKO.BUMON = URI.BUMON(+) AND " & vbNewLine)
        lstrSQL_ZAI.Append("  ZAIKO.BUMON = BMURI.BUMON(+) AND " & vbNewLine)
        lstrSQL_ZAI.Append("  ZAIKO.BUMON = BMIDO.BUMON(+) AND " & vbNewLine)
        lstrSQL_ZAI.Append("  ZAIKO.BUMON = ET_ZAIKO.BUMON(+) AND " & vbNewLine)
        lstrSQL_ZAI.Append("  ZAIKO.TENPO = SIIRE.TENPO(+) AND" & vbNewLine)
        lstrSQL_ZAI.Append("  ZAIKO.TENPO = SIIREHEN.TENPO(+) AND" & vbNewLine)
        lstrSQL_ZAI.Append("  ZAIKO.TENPO = IDOIR.TENPO(+) AND" & vbNewLine)
        lstrSQL_ZAI.Append("  ZAIKO.TENPO = IDODE.TENPO(+) AND" & vbNewLine)
        lstrSQL_ZAI.Append("  ZAIKO.TENPO = KUZUSI.TENPO(+) AND" & vbNewLine)
        lstrSQL_ZAI.Append("  ZAIKO.TENPO = URI.TENPO(+) AND " & vbNewLine)
        lstrSQL_ZAI.Append("  ZAIKO.TENPO = BMURI.TENPO(+) AND " & vbNewLine)
        lstrSQL_ZAI.Append("  ZAIKO.TENPO = BMIDO.TENPO(+) AND " & vbNewLine)
        lstrSQL_ZAI.Append("  ZAIKO.TENPO = ET_ZAIKO.TENPO(+) " & vbNewLine)
        ' ORDER BY only sets the order in which rows are handed to the INSERT.
        lstrSQL_ZAI.Append("ORDER BY ZAIKO.TENPO,ZAIKO.BUMON " & vbNewLine)


        ' Seven parameters feed every placeholder in the nested subqueries through BindByName. The
        ' date bounds are yyyyMMdd (the first day of the From month, and the To text with slashes
        ' removed) to compare against S_DATE.
        lobjOraCmd = New OracleCommand(lstrSQL_ZAI.ToString)
        lobjOraCmd.BindByName = True
        ' The store and department bounds are the field text as typed, the same values the DELETE
        ' binds.
        lobjOraCmd.Parameters.Add("P_TENPO_FROM", OracleDbType.Varchar2, gFrmプリント範囲.txt店舗From.Text, ParameterDirection.Input)
        lobjOraCmd.Parameters.Add("P_TENPO_TO", OracleDbType.Varchar2, gFrmプリント範囲.txt店舗To.Text, ParameterDirection.Input)
        lobjOraCmd.Parameters.Add("P_BUMON_FROM", OracleDbType.Varchar2, gFrmプリント範囲.txt部門From.Text, ParameterDirection.Input)
        lobjOraCmd.Parameters.Add("P_BUMON_TO", OracleDbType.Varchar2, gFrmプリント範囲.txt部門To.Text, ParameterDirection.Input)
        ' This is the first day of the From month, ldtmStartDate plus one day. From 2017/07/15
        ' gives 20170701.
        lobjOraCmd.Parameters.Add("P_SDATE_FROM", OracleDbType.Varchar2, ldtmStartDate.AddDays(1).ToString("yyyyMMdd"), ParameterDirection.Input)
        ' This is the To text with the slashes removed, the same digits as lint対象日付 but kept as a
        ' string.
        lobjOraCmd.Parameters.Add("P_SDATE_TO", OracleDbType.Varchar2, gFrmプリント範囲.txt日付To.Text.Replace("/", ""), ParameterDirection.Input)
        ' P_KAISYA is used only by the MZAIKO filter. BindByName matches it by name even though it
        ' is added last.
        lobjOraCmd.Parameters.Add("P_KAISYA", OracleDbType.Int32, gintIni会社, ParameterDirection.Input)

        ' The INSERT is added after the DELETE, and the list is returned without being executed
        ' here.
        lst_lobjOraDBList.Add(lobjOraCmd)

        Return lst_lobjOraDBList

    End Function

End Class
