' Builds the Oracle SQL for a report on each TENPO and BUMON pair in the ranges typed on
' gFrmプリント範囲. For each pair it gives an opening amount from the ZAIRI snapshot, period amounts
' from SITZM, IDOTZ and URTZM, and a computed closing amount. fncSQL作成 first builds an item-level
' inline view, ET_ZAIKO, that turns per-JAN quantities into closing values, then embeds it as the
' last source of a department-level detail query. When a print-option flag is set, the finished
' detail text is wrapped again in a per-TENPO summary query. Each text goes into its own
' OracleCommand with one bound company parameter, and the list is returned for the caller to run.
#Region "Imports"

Imports System.Text
Imports Oracle.DataAccess.Client

#End Region

Partial Public Class InventoryReportForm
    Inherits Form


#Region "SQL作成 H2552"

    ''' <summary>
    ''' Returns one or two OracleCommands holding SQL text only, with no connection assigned. All
    ''' filter values but the opening-stock company (:P_KAISYA) are spliced into the text as literals.
    ''' The company code gintIni会社 is repeated in every subquery because each one reads its own table.
    ''' </summary>
    Private Function fncSQL作成() As List(Of OracleCommand)

        ' Receives the detail command first and, optionally, the summary command second, so index
        ' 0 is always the detail query.
        Dim lstSQL As New List(Of OracleCommand)
        ' Reused for both commands; reassigning it after the first Add leaves the command already
        ' in the list unchanged.
        Dim objCmd As OracleCommand

        ' DateTime.Parse reads the From text with the current culture and throws a FormatException
        ' if it cannot be parsed, before any SQL is built; only its year and month are used below.
        Dim FromData As DateTime = DateTime.Parse(gFrmプリント範囲.txt日付From.Text)
        Dim w_PrevDate As DateTime
        Dim w_strStartDate As String
        Dim w_Date As DateTime

        ' Stepping to day 1 and then back one day gives the last day of the month before the From
        ' month, so any From day within the same month leads to the same date for gobj日付管理.
        w_Date = New DateTime(FromData.Year, FromData.Month, 1)
        w_PrevDate = w_Date.AddDays(-1)

        '年月範囲
        With gobj日付管理
            ' Start and end are both set to the same 8-digit yyyyMMdd integer; CInt of that text
            ' fits easily in an Int32.
            .mintStartDate = CInt(w_PrevDate.ToString("yyyyMMdd"))
            .mintEndDate = CInt(w_PrevDate.ToString("yyyyMMdd"))
            ' Both calls run only after both fields are set, and this method uses nothing they
            ' produce except mintEnd月日付 below.
            .Fnc日付範囲取得()
            .Fnc年月範囲取得()
            ' This is read back from mintEnd月日付, not from w_PrevDate. Its slashes are stripped
            ' again in the ZAIRI condition, so ZAIRI.S_DATE is compared with a plain 8-digit number.
            w_strStartDate = Format(.mintEnd月日付, "0000/00/00")
        End With

        '抽出範囲
        Dim w_str店舗From As String = Val(gFrmプリント範囲.txt店舗From.Text).ToString
        ' Val reads the leading number of the text and returns 0 for empty or non-numeric input,
        ' so an empty box becomes 0, and an empty To with a positive From makes that BETWEEN match
        ' nothing. The Double result is turned back into plain digits for splicing.
        Dim w_str店舗To As String = Val(gFrmプリント範囲.txt店舗To.Text).ToString
        ' The department bounds follow the same rule, and the same two strings filter BUMON in
        ' every subquery of both queries.
        Dim w_str部門From As String = Val(gFrmプリント範囲.txt部門From.Text).ToString
        Dim w_str部門To As String = Val(gFrmプリント範囲.txt部門To.Text).ToString
        ' Only slashes are removed, so yyyy/MM/dd text becomes an 8-digit number comparable with
        ' the numeric S_DATE columns; any other separator stops Val at that character and leaves
        ' only the digits before it.
        Dim w_str日付From As String = Val(gFrmプリント範囲.txt日付From.Text.Replace("/", "")).ToString
        ' The To date is inclusive, because every date filter below uses BETWEEN.
        Dim w_str日付To As String = Val(gFrmプリント範囲.txt日付To.Text.Replace("/", "")).ToString

        ' ETCommandText holds the ET_ZAIKO inline view, which rolls per-item closing values up to
        ' one row per TENPO and BUMON.
        Dim ETCommandText As New StringBuilder

        ' This opening parenthesis is closed only by the ") ET_ZAIKO" appended after the GROUP BY.
        ETCommandText.Append("(SELECT " & vbCrLf)
        ETCommandText.Append("  NVL(ZAIKO.TENPO,0) TENPO, " & vbCrLf)
        ETCommandText.Append("  NVL(ZAIKO.BUMON,0) BUMON, " & vbCrLf)
        ' Gross margin is summed from the item-level URI rows, so only sales of JANs that have a
        ' ZAIKO row reach ARARI.
        ETCommandText.Append("  SUM(NVL(URI.ARARI,0)) ARARI ," & vbCrLf)
        ' Closing quantity per item is SIIRE + IDO − URI + FRI + TANA, each wrapped in NVL because
        ' the outer joins leave missing movements NULL, multiplied by SDKIN. Example: SIIRE 10,
        ' IDO 2, URI 7, FRI −1, TANA 0 gives 4, and with SDKIN 150 the item adds 600 to ET_SDKIN.
        ETCommandText.Append("  SUM(NVL(NVL(SIIRE.KOSU,0) + NVL(IDO.KOSU,0) - NVL(URI.KOSU,0) + NVL(FRI.KOSU,0) + NVL(TANA.KOSU,0),0) * NVL(ZAIKO.SDKIN,0)) ET_SDKIN ," & vbCrLf)
        ' The same quantity times BUDUMI_PKIN, which ZAIKO already forces to 0 when SDKIN is 0.
        ETCommandText.Append("  SUM(NVL(NVL(SIIRE.KOSU,0) + NVL(IDO.KOSU,0) - NVL(URI.KOSU,0) + NVL(FRI.KOSU,0) + NVL(TANA.KOSU,0),0) * NVL(ZAIKO.BUDUMI_PKIN,0)) ET_DUMIP ," & vbCrLf)
        ETCommandText.Append("  SUM(NVL(NVL(SIIRE.KOSU,0) + NVL(IDO.KOSU,0) - NVL(URI.KOSU,0) + NVL(FRI.KOSU,0) + NVL(TANA.KOSU,0),0) * NVL(ZAIKO.BUDUMI_KIN,0)) ET_DUMIE " & vbCrLf)
        ETCommandText.Append("FROM " & vbCrLf)


        ' ZAIOSQL holds the FROM list and join conditions of ET_ZAIKO and is spliced into
        ' ETCommandText after its FROM keyword.
        Dim ZAIOSQL As New StringBuilder

        'ZAIKO 在庫
        ZAIOSQL.Append("(SELECT " & vbCrLf)
        ' ZAIKO, from SYOHN, drives the item-level view: every SYOHN row in the company, TENPO and
        ' BUMON ranges yields a row, and movements with no matching SYOHN row are left out.
        ZAIOSQL.Append("  SYOHN.TENPO," & vbCrLf)
        ZAIOSQL.Append("  SYOHN.BUMON," & vbCrLf)
        ' CD is aliased as JAN so that the join keys below line up with the movement
        ' subqueries.
        ZAIOSQL.Append("  SYOHN.CD JAN," & vbCrLf)
        ZAIOSQL.Append("  SYOHN.DKIN," & vbCrLf)
        ZAIOSQL.Append("  SYOHN.SDKIN," & vbCrLf)
        ' When SDKIN is 0, or NULL so that the test is not true, both BUDUMI values become 0, and
        ' such items add nothing to ET_DUMIP or ET_DUMIE whatever their quantity.
        ZAIOSQL.Append("   CASE WHEN SYOHN.SDKIN <> 0 THEN SYOHN.BUDUMI_PKIN" & vbCrLf)
        ZAIOSQL.Append("   ELSE 0 END AS BUDUMI_PKIN," & vbCrLf)
        ZAIOSQL.Append("   CASE WHEN SYOHN.SDKIN <> 0 THEN SYOHN.BUDUMI_KIN" & vbCrLf)
        ZAIOSQL.Append("   ELSE 0 END AS BUDUMI_KIN " & vbCrLf)
        ZAIOSQL.Append("FROM " & vbCrLf)
        ZAIOSQL.Append("  SYOHN " & vbCrLf)
        ZAIOSQL.Append("WHERE " & vbCrLf)
        ' The company code is spliced in as a literal here and in every other subquery except the
        ' ZAIRI snapshot, which uses the bound :P_KAISYA.
        ZAIOSQL.Append("  SYOHN.KAISYA = " & gintIni会社.ToString & "  AND" & vbCrLf)
        ZAIOSQL.Append("  SYOHN.TENPO BETWEEN " & w_str店舗From & " AND " & w_str店舗To & "  AND" & vbCrLf)
        ZAIOSQL.Append("  SYOHN.BUMON BETWEEN " & w_str部門From & " AND " & w_str部門To & vbCrLf)
        ZAIOSQL.Append(") ZAIKO, " & vbCrLf)

        '仕入
        ZAIOSQL.Append("(SELECT" & vbCrLf)
        ' SIIRE sums purchase quantity per TENPO, BUMON and JAN; the GROUP BY gives at most one
        ' row per key, so the outer join never duplicates a ZAIKO row.
        ZAIOSQL.Append("  SITZM.TENPO," & vbCrLf)
        ZAIOSQL.Append("  SITZM.BUMON," & vbCrLf)
        ZAIOSQL.Append("  SITZM.JAN," & vbCrLf)
        ZAIOSQL.Append("  SUM(SITZM.KOSU) KOSU" & vbCrLf)
        ZAIOSQL.Append("FROM" & vbCrLf)
        ZAIOSQL.Append("  SITZM" & vbCrLf)
        ZAIOSQL.Append("WHERE" & vbCrLf)
        ZAIOSQL.Append("  SITZM.KAISYA = " & gintIni会社.ToString & "  AND" & vbCrLf)
        ' The item-level purchase quantity includes KUBN 11 and 12 as well as 1 and 2. The
        ' department amounts SIIRE and SIIREHEN use only 1 and 2.
        ZAIOSQL.Append("  SITZM.KUBN IN (1,2,11,12)  AND " & vbCrLf)
        ' Only rows with DELDATE 0 are counted, here and in every SITZM, IDOTZ, ZAITZ and URTZM
        ' subquery of both queries.
        ZAIOSQL.Append("  SITZM.DELDATE = 0  AND " & vbCrLf)
        ZAIOSQL.Append("  SITZM.TENPO BETWEEN " & w_str店舗From & " AND " & w_str店舗To & "  AND" & vbCrLf)
        ZAIOSQL.Append("  SITZM.BUMON BETWEEN " & w_str部門From & " AND " & w_str部門To & "  AND" & vbCrLf)
        ' S_DATE is compared as a number with the 8-digit From and To values, inclusive at both
        ' ends.
        ZAIOSQL.Append("  SITZM.S_DATE BETWEEN " & w_str日付From & " AND " & w_str日付To & vbCrLf)
        ZAIOSQL.Append("GROUP BY SITZM.TENPO,SITZM.BUMON,SITZM.JAN ) SIIRE," & vbCrLf)

        '移動
        ZAIOSQL.Append("(SELECT" & vbCrLf)
        ' IDO adds KUBN 1 and 2 quantities together with the same sign, so the closing quantity
        ' takes each KOSU as stored for both values.
        ZAIOSQL.Append("  IDOTZ.TENPO," & vbCrLf)
        ZAIOSQL.Append("  IDOTZ.BUMON," & vbCrLf)
        ZAIOSQL.Append("  IDOTZ.JAN," & vbCrLf)
        ZAIOSQL.Append("  SUM(IDOTZ.KOSU) KOSU" & vbCrLf)
        ZAIOSQL.Append("FROM" & vbCrLf)
        ZAIOSQL.Append("  IDOTZ" & vbCrLf)
        ZAIOSQL.Append("WHERE" & vbCrLf)
        ZAIOSQL.Append("  IDOTZ.KAISYA = " & gintIni会社.ToString & "  AND" & vbCrLf)
        ZAIOSQL.Append("  IDOTZ.KUBN IN (1,2) AND " & vbCrLf)
        ZAIOSQL.Append("  IDOTZ.DELDATE = 0 AND " & vbCrLf)
        ZAIOSQL.Append("  IDOTZ.TENPO BETWEEN " & w_str店舗From & " AND " & w_str店舗To & "  AND" & vbCrLf)
        ZAIOSQL.Append("  IDOTZ.BUMON BETWEEN " & w_str部門From & " AND " & w_str部門To & "  AND" & vbCrLf)
        ZAIOSQL.Append("  IDOTZ.S_DATE BETWEEN " & w_str日付From & " AND " & w_str日付To & vbCrLf)
        ZAIOSQL.Append("GROUP BY IDOTZ.TENPO,IDOTZ.BUMON,IDOTZ.JAN ) IDO," & vbCrLf)


        '不足日計
        ZAIOSQL.Append("(SELECT" & vbCrLf)
        ' FRI reads IDOTZ a second time. IDO takes KUBN 1 and 2 and FRI takes KUBN 11 and 12, so
        ' no IDOTZ row is counted in both.
        ZAIOSQL.Append("  IDOTZ.TENPO," & vbCrLf)
        ZAIOSQL.Append("  IDOTZ.BUMON," & vbCrLf)
        ZAIOSQL.Append("  IDOTZ.JAN," & vbCrLf)
        ZAIOSQL.Append("  SUM(IDOTZ.KOSU) KOSU" & vbCrLf)
        ZAIOSQL.Append("FROM" & vbCrLf)
        ZAIOSQL.Append("  IDOTZ" & vbCrLf)
        ZAIOSQL.Append("WHERE" & vbCrLf)
        ZAIOSQL.Append("  IDOTZ.KAISYA = " & gintIni会社.ToString & "  AND" & vbCrLf)
        ' FRI takes FRKUBN 1, 11, 90 and 99 into the closing quantity. KUZUSI below takes
        ' only KUBN 11 with FRKUBN 91, and it feeds KUZUSIP and KUZUSIE, not the closing stock.
        ZAIOSQL.Append("  IDOTZ.KUBN IN (11,12) AND " & vbCrLf)
        ZAIOSQL.Append("  IDOTZ.FRKUBN IN (1,11,90,99) AND " & vbCrLf)
        ZAIOSQL.Append("  IDOTZ.DELDATE = 0 AND " & vbCrLf)
        ZAIOSQL.Append("  IDOTZ.TENPO BETWEEN " & w_str店舗From & " AND " & w_str店舗To & "  AND" & vbCrLf)
        ZAIOSQL.Append("  IDOTZ.BUMON BETWEEN " & w_str部門From & " AND " & w_str部門To & "  AND" & vbCrLf)
        ZAIOSQL.Append("  IDOTZ.S_DATE BETWEEN " & w_str日付From & " AND " & w_str日付To & vbCrLf)
        ZAIOSQL.Append("GROUP BY IDOTZ.TENPO,IDOTZ.BUMON,IDOTZ.JAN ) FRI," & vbCrLf)

        '棚卸調整
        ZAIOSQL.Append("(SELECT" & vbCrLf)
        ' TANA sums the stocktake difference per item, and the closing quantity adds it.
        ZAIOSQL.Append("  ZAITZ.TENPO," & vbCrLf)
        ZAIOSQL.Append("  ZAITZ.BUMON," & vbCrLf)
        ZAIOSQL.Append("  ZAITZ.JAN," & vbCrLf)
        ' Example: TAKOSU 8 and TYKOSU 10 give −2, lowering the item's closing quantity by 2.
        ZAIOSQL.Append("  SUM(ZAITZ.TAKOSU - ZAITZ.TYKOSU) KOSU" & vbCrLf)
        ZAIOSQL.Append("FROM" & vbCrLf)
        ZAIOSQL.Append("  ZAITZ," & vbCrLf)
        ' TANAD picks the latest count date within the report range for each store. Only ZAITZ
        ' rows dated exactly that day are counted, so earlier counts in the same range are
        ' ignored. The join on TANAD.CD has no (+), so a store with no count in range gets no TANA
        ' rows, and its adjustment becomes 0 through NVL.
        ZAIOSQL.Append("(SELECT" & vbCrLf)
        ZAIOSQL.Append("  TANRI.CD," & vbCrLf)
        ' NVL turns a NULL maximum into 0, and a TANA_DATE of 0 then matches only ZAITZ rows whose
        ' S_DATE is 0.
        ZAIOSQL.Append(" NVL( MAX(TANRI.TAN_DATE),0) TANA_DATE" & vbCrLf)
        ZAIOSQL.Append("FROM" & vbCrLf)
        ZAIOSQL.Append("  TANRI" & vbCrLf)
        ZAIOSQL.Append("WHERE" & vbCrLf)
        ZAIOSQL.Append("  TANRI.KAISYA = " & gintIni会社.ToString & "  AND" & vbCrLf)
        ' TANRI is filtered by the TENPO range only; the BUMON range is applied to ZAITZ below.
        ZAIOSQL.Append("  TANRI.CD BETWEEN " & w_str店舗From & " AND " & w_str店舗To & "  AND" & vbCrLf)
        ZAIOSQL.Append("  TANRI.TAN_DATE BETWEEN " & w_str日付From & " AND " & w_str日付To & vbCrLf)
        ZAIOSQL.Append("GROUP BY TANRI.CD) TANAD " & vbCrLf)
        ZAIOSQL.Append("WHERE" & vbCrLf)
        ZAIOSQL.Append("  ZAITZ.KAISYA = " & gintIni会社.ToString & "  AND" & vbCrLf)
        ZAIOSQL.Append("  ZAITZ.DELDATE = 0 AND " & vbCrLf)
        ZAIOSQL.Append("  ZAITZ.TENPO = TANAD.CD AND" & vbCrLf)
        ZAIOSQL.Append("  ZAITZ.BUMON BETWEEN " & w_str部門From & " AND " & w_str部門To & "  AND" & vbCrLf)
        ZAIOSQL.Append("  ZAITZ.S_DATE = TANAD.TANA_DATE " & vbCrLf)
        ZAIOSQL.Append("GROUP BY ZAITZ.TENPO,ZAITZ.BUMON,ZAITZ.JAN ) TANA," & vbCrLf)

        '売上
        ZAIOSQL.Append("(SELECT" & vbCrLf)
        ' URI sums margin, sales amount and quantity per item for KUBN 1 and 2; its KOSU is the
        ' one subtracted in the closing quantity.
        ZAIOSQL.Append("  URTZM.TENPO," & vbCrLf)
        ZAIOSQL.Append("  URTZM.BUMON," & vbCrLf)
        ZAIOSQL.Append("  URTZM.JAN," & vbCrLf)
        ' Margin uses each sales row's own DKIN: URKEI 1000, KOSU 5 and DKIN 120 give 400.
        ZAIOSQL.Append("  SUM(URTZM.URKEI - URTZM.KOSU * URTZM.DKIN) ARARI," & vbCrLf)
        ZAIOSQL.Append("  SUM(URTZM.URKEI) URKEI," & vbCrLf)
        ZAIOSQL.Append("  SUM(URTZM.KOSU) KOSU" & vbCrLf)
        ZAIOSQL.Append("FROM" & vbCrLf)
        ZAIOSQL.Append("  URTZM" & vbCrLf)
        ZAIOSQL.Append("WHERE" & vbCrLf)
        ZAIOSQL.Append("  URTZM.KAISYA = " & gintIni会社.ToString & "  AND" & vbCrLf)
        ' KUBN 1 and 2 rows are both summed, and both are subtracted from the closing quantity
        ' with the same sign.
        ZAIOSQL.Append("  URTZM.KUBN IN (1,2) AND" & vbCrLf)
        ZAIOSQL.Append("  URTZM.DELDATE = 0 AND" & vbCrLf)
        ZAIOSQL.Append("  URTZM.TENPO BETWEEN " & w_str店舗From & " AND " & w_str店舗To & "  AND" & vbCrLf)
        ZAIOSQL.Append("  URTZM.BUMON BETWEEN " & w_str部門From & " AND " & w_str部門To & "  AND" & vbCrLf)
        ZAIOSQL.Append("  URTZM.S_DATE BETWEEN " & w_str日付From & " AND " & w_str日付To & vbCrLf)
        ZAIOSQL.Append("GROUP BY URTZM.TENPO,URTZM.BUMON,URTZM.JAN) URI" & vbCrLf)

        'JOIN条件
        ZAIOSQL.Append("WHERE" & vbCrLf)
        ' The (+) on the movement side makes each condition an Oracle outer join, keeping ZAIKO
        ' rows that have no movement. All three keys of a source need the (+), since one condition
        ' without it turns that join into an inner join and drops items with no movement.
        ZAIOSQL.Append("  ZAIKO.TENPO = SIIRE.TENPO(+) AND" & vbCrLf)
        ZAIOSQL.Append("  ZAIKO.BUMON = SIIRE.BUMON(+) AND" & vbCrLf)
        ZAIOSQL.Append("  ZAIKO.JAN = SIIRE.JAN(+) AND" & vbCrLf)
        ZAIOSQL.Append("  ZAIKO.TENPO = IDO.TENPO(+) AND" & vbCrLf)
        ZAIOSQL.Append("  ZAIKO.BUMON = IDO.BUMON(+) AND" & vbCrLf)
        ZAIOSQL.Append("  ZAIKO.JAN = IDO.JAN(+) AND" & vbCrLf)
        ZAIOSQL.Append("  ZAIKO.TENPO = FRI.TENPO(+) AND" & vbCrLf)
        ZAIOSQL.Append("  ZAIKO.BUMON = FRI.BUMON(+) AND" & vbCrLf)
        ZAIOSQL.Append("  ZAIKO.JAN = FRI.JAN(+) AND" & vbCrLf)
        ZAIOSQL.Append("  ZAIKO.TENPO = TANA.TENPO(+) AND" & vbCrLf)
        ZAIOSQL.Append("  ZAIKO.BUMON = TANA.BUMON(+) AND" & vbCrLf)
        ZAIOSQL.Append("  ZAIKO.JAN = TANA.JAN(+) AND" & vbCrLf)
        ZAIOSQL.Append("  ZAIKO.TENPO = URI.TENPO(+) AND" & vbCrLf)
        ZAIOSQL.Append("  ZAIKO.BUMON = URI.BUMON(+) AND" & vbCrLf)
        ZAIOSQL.Append("  ZAIKO.JAN = URI.JAN(+) " & vbCrLf)
        ' At this point ETCommandText reads "(SELECT … FROM" followed by the six sources and their
        ' joins.
        ETCommandText.Append(ZAIOSQL.ToString)
        ETCommandText.Append("GROUP BY" & vbCrLf)
        ' No trailing comma: ET_ZAIKO has to be the last item in the detail query's FROM list,
        ' which is why it is appended after BMURI, whose text ends in a comma.
        ETCommandText.Append("  ZAIKO.TENPO,ZAIKO.BUMON ) ET_ZAIKO" & vbCrLf)

        ' SJCommandText builds the detail query, one row per TENPO and BUMON pair with opening,
        ' period and closing amounts.
        Dim SJCommandText As New StringBuilder

        SJCommandText.Append("SELECT" & vbCrLf)
        ' In Oracle an empty string literal is NULL, so NVL with '' leaves a missing name NULL.
        SJCommandText.Append("NVL(ZAIKO.TENPO,0) TENPO_CD," & vbCrLf)
        SJCommandText.Append("NVL(ZAIKO.TENPO_NM,'') TENPO_NM," & vbCrLf)
        SJCommandText.Append("NVL(ZAIKO.BUMON,0) BUMON_CD," & vbCrLf)
        SJCommandText.Append("NVL(ZAIKO.BUMON_NM,'') BUMON_NM," & vbCrLf)
        SJCommandText.Append("NVL(ZAIKO.ZAI_SDKIN,0) ST_SDKIN," & vbCrLf)
        SJCommandText.Append("NVL(ZAIKO.ZAI_DUMIPKIN,0) ST_DUMIP," & vbCrLf)
        SJCommandText.Append("NVL(ZAIKO.ZAI_DUMIKIN,0) ST_DUMIE," & vbCrLf)
        SJCommandText.Append("NVL(SIIRE.SDKIN,0) SIIRE," & vbCrLf)
        ' Negated in this column only: a stored SDKIN of 300 shows as −300, and −300 as 300. IDODE
        ' below is handled the same way.
        SJCommandText.Append("NVL(SIIREHEN.SDKIN,0) * (-1) SIIREHEN," & vbCrLf)
        SJCommandText.Append("NVL(IDOIR.SDKIN,0) IDOIRI," & vbCrLf)
        SJCommandText.Append("NVL(IDODE.SDKIN,0) * (-1) IDODE," & vbCrLf)
        ' SIIREHEN and IDODE are sign-flipped only in their own columns. DUMIP and
        ' DUMIE add the four sources as stored, without that flip.
        SJCommandText.Append("NVL(NVL(SIIRE.DUMIPKIN,0) + NVL(SIIREHEN.DUMIPKIN,0) + NVL(IDOIR.DUMIPKIN,0) + NVL(IDODE.DUMIPKIN,0),0) DUMIP," & vbCrLf)
        ' KUZUSI amounts are always negated in their own columns and enter no other total.
        SJCommandText.Append("(NVL(KUZUSI.DUMIPKIN,0) * (-1)) KUZUSIP," & vbCrLf)
        SJCommandText.Append("NVL(NVL(SIIRE.DUMIKIN,0) + NVL(SIIREHEN.DUMIKIN,0) + NVL(IDOIR.DUMIKIN,0) + NVL(IDODE.DUMIKIN,0),0) DUMIE," & vbCrLf)
        SJCommandText.Append("(NVL(KUZUSI.DUMIKIN,0) * (-1)) KUZUSIE," & vbCrLf)
        ' URI is KUBN 1 sales as stored; URIHEN is KUBN 2 sales negated.
        SJCommandText.Append("NVL(URI.URKIN,0) URI," & vbCrLf)
        SJCommandText.Append("NVL(NVL(URIHEN.URKIN,0) * (-1),0) URIHEN," & vbCrLf)
        ' ARARI comes from the item-level view, not from the department-level URI and URIHEN
        ' sources.
        SJCommandText.Append("NVL(ET_ZAIKO.ARARI,0) ARARI," & vbCrLf)
        ' Closing value is the item-level value, minus JAN 0 sales at cost, plus JAN 0 transfers,
        ' plus the opening snapshot. Example: ET 5000, BMURI 300, BMIDO 100 and ZAI_SDKIN 20000
        ' give 24800. The DUMIP and DUMIE columns follow the same pattern.
        SJCommandText.Append("(NVL(ET_ZAIKO.ET_SDKIN,0) - NVL(BMURI.SDKIN,0) + NVL(BMIDO.SDKIN,0)) + NVL(ZAIKO.ZAI_SDKIN,0) ET_SDKIN," & vbCrLf)
        SJCommandText.Append("(NVL(ET_ZAIKO.ET_DUMIP,0) - NVL(BMURI.DUMIPKIN,0) + NVL(BMIDO.DUMIPKIN,0)) + NVL(ZAIKO.ZAI_DUMIPKIN,0) ET_DUMIP," & vbCrLf)
        SJCommandText.Append("(NVL(ET_ZAIKO.ET_DUMIE,0) - NVL(BMURI.DUMIKIN,0) + NVL(BMIDO.DUMIKIN,0)) + NVL(ZAIKO.ZAI_DUMIKIN,0) ET_DUMIE," & vbCrLf)
        ' RIEKI values pass through from the opening snapshot unchanged.
        SJCommandText.Append("NVL(ZAIKO.RIEKI_DUMIPKIN,0) RIEKI_DUMIP," & vbCrLf)
        SJCommandText.Append("NVL(ZAIKO.RIEKI_DUMIKIN,0) RIEKI_DUMIE" & vbCrLf)
        SJCommandText.Append("FROM" & vbCrLf)
        ' The inner view ZAIKO supplies the rows of the detail query: the TENPO and BUMON pairs
        ' with their opening amounts.
        SJCommandText.Append("(SELECT " & vbCrLf)
        SJCommandText.Append("  TENPO.CD TENPO," & vbCrLf)
        SJCommandText.Append("  TENPO.NM TENPO_NM," & vbCrLf)
        SJCommandText.Append("  BUMON.CD BUMON," & vbCrLf)
        SJCommandText.Append("  BUMON.NM BUMON_NM," & vbCrLf)
        SJCommandText.Append("  NVL(MZAIKO.ZAI_SDKIN,0) ZAI_SDKIN," & vbCrLf)
        SJCommandText.Append("  NVL(MZAIKO.ZAI_DUMIPKIN,0) ZAI_DUMIPKIN," & vbCrLf)
        SJCommandText.Append("  NVL(MZAIKO.ZAI_DUMIKIN,0) ZAI_DUMIKIN," & vbCrLf)
        SJCommandText.Append("  NVL(MZAIKO.RIEKI_DUMIPKIN,0) RIEKI_DUMIPKIN," & vbCrLf)
        SJCommandText.Append("  NVL(MZAIKO.RIEKI_DUMIKIN,0) RIEKI_DUMIKIN" & vbCrLf)
        SJCommandText.Append("FROM " & vbCrLf)
        ' BUMON and TENPO have no join condition between them, so every department in range is
        ' paired with every store in range. MZAIKO is then outer-joined onto each pair,
        ' and pairs without an opening snapshot get 0 through NVL.
        SJCommandText.Append("  BUMON,TENPO, " & vbCrLf)
        ' MZAIKO reads the ZAIRI snapshot for the single S_DATE taken from gobj日付管理, limited to
        ' the same TENPO and BUMON ranges.
        SJCommandText.Append("  (SELECT " & vbCrLf)
        SJCommandText.Append("    ZAIRI.BUMON, " & vbCrLf)
        SJCommandText.Append("    ZAIRI.TENPO, " & vbCrLf)
        SJCommandText.Append("    NVL(ZAIRI.ZAI_SDKIN,0) ZAI_SDKIN, " & vbCrLf)
        SJCommandText.Append("    NVL(ZAIRI.ZAI_DUMIPKIN,0) ZAI_DUMIPKIN, " & vbCrLf)
        SJCommandText.Append("    NVL(ZAIRI.ZAI_DUMIKIN,0) ZAI_DUMIKIN, " & vbCrLf)
        SJCommandText.Append("    NVL(ZAIRI.RIEKI_DUMIPKIN,0) RIEKI_DUMIPKIN, " & vbCrLf)
        SJCommandText.Append("    NVL(ZAIRI.RIEKI_DUMIKIN,0) RIEKI_DUMIKIN " & vbCrLf)
        SJCommandText.Append("  FROM " & vbCrLf)
        SJCommandText.Append("    ZAIRI " & vbCrLf)
        SJCommandText.Append("  WHERE " & vbCrLf)
        ' This is the only bind variable in the text, and each command below adds a P_KAISYA
        ' parameter for it.
        SJCommandText.Append("    ZAIRI.KAISYA = :P_KAISYA AND " & vbCrLf)
        SJCommandText.Append("    ZAIRI.S_DATE = " & w_strStartDate.Replace("/", "") & " AND " & vbCrLf)
        SJCommandText.Append("    ZAIRI.TENPO BETWEEN " & w_str店舗From & " AND " & w_str店舗To & "  AND" & vbCrLf)
        SJCommandText.Append("    ZAIRI.BUMON BETWEEN " & w_str部門From & " AND " & w_str部門To & vbCrLf)
        SJCommandText.Append("   ) MZAIKO " & vbCrLf)
        SJCommandText.Append("WHERE " & vbCrLf)
        ' BUMON and TENPO rows are limited to the company and the typed ranges before they are
        ' paired, which bounds the number of detail rows.
        SJCommandText.Append("  BUMON.KAISYA = " & gintIni会社.ToString & " AND " & vbCrLf)
        SJCommandText.Append("  BUMON.CD BETWEEN " & w_str部門From & " AND " & w_str部門To & " AND " & vbCrLf)
        ' Both BUMON and TENPO carry the (+) toward MZAIKO, so a pair with no snapshot row still
        ' appears with NULL snapshot columns, which the NVLs above turn into 0.
        SJCommandText.Append("  BUMON.CD = MZAIKO.BUMON(+) AND " & vbCrLf)
        SJCommandText.Append("  TENPO.KAISYA = " & gintIni会社.ToString & " AND " & vbCrLf)
        SJCommandText.Append("  TENPO.CD BETWEEN " & w_str店舗From & " AND " & w_str店舗To & "  AND" & vbCrLf)
        SJCommandText.Append("  TENPO.CD = MZAIKO.TENPO(+) " & vbCrLf)
        SJCommandText.Append(") ZAIKO, " & vbCrLf)

        '仕入
        SJCommandText.Append("(SELECT" & vbCrLf)
        SJCommandText.Append("  SITZM.TENPO," & vbCrLf)
        SJCommandText.Append("  SITZM.BUMON," & vbCrLf)
        ' KUBN is grouped on but fixed to 1 by the WHERE, so the view still has at most one row
        ' per TENPO and BUMON and does not multiply ZAIKO rows. The same holds for SIIREHEN,
        ' IDODE, IDOIR, URI and URIHEN.
        SJCommandText.Append("  SITZM.KUBN," & vbCrLf)
        ' SDKEI, BUDUMI_PKEI and BUDUMI_KEI are summed as stored; no quantity times price is
        ' computed at this level.
        SJCommandText.Append("  SUM(SITZM.SDKEI) SDKIN," & vbCrLf)
        SJCommandText.Append("  SUM(SITZM.BUDUMI_PKEI) DUMIPKIN," & vbCrLf)
        SJCommandText.Append("  SUM(SITZM.BUDUMI_KEI) DUMIKIN " & vbCrLf)
        SJCommandText.Append("FROM" & vbCrLf)
        SJCommandText.Append("  SITZM" & vbCrLf)
        SJCommandText.Append("WHERE" & vbCrLf)
        SJCommandText.Append("  SITZM.KAISYA = " & gintIni会社.ToString & "  AND" & vbCrLf)
        SJCommandText.Append("  SITZM.KUBN = 1 AND " & vbCrLf)
        SJCommandText.Append("  SITZM.DELDATE = 0 AND " & vbCrLf)
        SJCommandText.Append("  SITZM.TENPO BETWEEN " & w_str店舗From & " AND " & w_str店舗To & "  AND" & vbCrLf)
        SJCommandText.Append("  SITZM.BUMON BETWEEN " & w_str部門From & " AND " & w_str部門To & "  AND" & vbCrLf)
        SJCommandText.Append("  SITZM.S_DATE BETWEEN " & w_str日付From & " AND " & w_str日付To & vbCrLf)
        SJCommandText.Append("GROUP BY SITZM.TENPO,SITZM.BUMON,SITZM.KUBN) SIIRE," & vbCrLf)

        '仕入返品
        SJCommandText.Append("(SELECT" & vbCrLf)
        ' SIIREHEN reads SITZM rows with KUBN 2; the outer SELECT negates only its SDKIN.
        SJCommandText.Append("  SITZM.TENPO," & vbCrLf)
        SJCommandText.Append("  SITZM.BUMON," & vbCrLf)
        SJCommandText.Append("  SITZM.KUBN," & vbCrLf)
        SJCommandText.Append("  SUM(SITZM.SDKEI) SDKIN," & vbCrLf)
        SJCommandText.Append("  SUM(SITZM.BUDUMI_PKEI) DUMIPKIN," & vbCrLf)
        SJCommandText.Append("  SUM(SITZM.BUDUMI_KEI) DUMIKIN " & vbCrLf)
        SJCommandText.Append("FROM" & vbCrLf)
        SJCommandText.Append("  SITZM" & vbCrLf)
        SJCommandText.Append("WHERE" & vbCrLf)
        SJCommandText.Append("  SITZM.KAISYA = " & gintIni会社.ToString & "  AND" & vbCrLf)
        SJCommandText.Append("  SITZM.KUBN = 2 AND " & vbCrLf)
        SJCommandText.Append("  SITZM.DELDATE = 0 AND " & vbCrLf)
        SJCommandText.Append("  SITZM.TENPO BETWEEN " & w_str店舗From & " AND " & w_str店舗To & "  AND" & vbCrLf)
        SJCommandText.Append("  SITZM.BUMON BETWEEN " & w_str部門From & " AND " & w_str部門To & "  AND" & vbCrLf)
        SJCommandText.Append("  SITZM.S_DATE BETWEEN " & w_str日付From & " AND " & w_str日付To & vbCrLf)
        SJCommandText.Append("GROUP BY SITZM.TENPO,SITZM.BUMON,SITZM.KUBN) SIIREHEN," & vbCrLf)

        '店内移動
        SJCommandText.Append("(SELECT" & vbCrLf)
        ' IDODE reads IDOTZ rows with KUBN 1 and is negated in the outer SELECT.
        SJCommandText.Append("  IDOTZ.TENPO," & vbCrLf)
        SJCommandText.Append("  IDOTZ.BUMON," & vbCrLf)
        SJCommandText.Append("  IDOTZ.KUBN," & vbCrLf)
        SJCommandText.Append("  SUM(IDOTZ.SDKEI) SDKIN," & vbCrLf)
        SJCommandText.Append("  SUM(IDOTZ.BUDUMI_PKEI) DUMIPKIN," & vbCrLf)
        SJCommandText.Append("  SUM(IDOTZ.BUDUMI_KEI) DUMIKIN" & vbCrLf)
        SJCommandText.Append("FROM" & vbCrLf)
        SJCommandText.Append("  IDOTZ" & vbCrLf)
        SJCommandText.Append("WHERE" & vbCrLf)
        SJCommandText.Append("  IDOTZ.KAISYA = " & gintIni会社.ToString & "  AND" & vbCrLf)
        SJCommandText.Append("  IDOTZ.KUBN = 1 AND " & vbCrLf)
        SJCommandText.Append("  IDOTZ.DELDATE = 0 AND " & vbCrLf)
        SJCommandText.Append("  IDOTZ.TENPO BETWEEN " & w_str店舗From & " AND " & w_str店舗To & "  AND" & vbCrLf)
        SJCommandText.Append("  IDOTZ.BUMON BETWEEN " & w_str部門From & " AND " & w_str部門To & "  AND" & vbCrLf)
        SJCommandText.Append("  IDOTZ.S_DATE BETWEEN " & w_str日付From & " AND " & w_str日付To & vbCrLf)
        SJCommandText.Append("GROUP BY IDOTZ.TENPO,IDOTZ.BUMON,IDOTZ.KUBN) IDODE," & vbCrLf)

        '店内移動
        SJCommandText.Append("(SELECT" & vbCrLf)
        ' IDOIR reads IDOTZ rows with KUBN 2, and its SDKIN is shown as stored.
        SJCommandText.Append("  IDOTZ.TENPO," & vbCrLf)
        SJCommandText.Append("  IDOTZ.BUMON," & vbCrLf)
        SJCommandText.Append("  IDOTZ.KUBN," & vbCrLf)
        SJCommandText.Append("  SUM(IDOTZ.SDKEI) SDKIN," & vbCrLf)
        SJCommandText.Append("  SUM(IDOTZ.BUDUMI_PKEI) DUMIPKIN," & vbCrLf)
        SJCommandText.Append("  SUM(IDOTZ.BUDUMI_KEI) DUMIKIN" & vbCrLf)
        SJCommandText.Append("FROM" & vbCrLf)
        SJCommandText.Append("  IDOTZ" & vbCrLf)
        SJCommandText.Append("WHERE" & vbCrLf)
        SJCommandText.Append("  IDOTZ.KAISYA = " & gintIni会社.ToString & "  AND" & vbCrLf)
        SJCommandText.Append("  IDOTZ.KUBN = 2 AND " & vbCrLf)
        SJCommandText.Append("  IDOTZ.DELDATE = 0 AND " & vbCrLf)
        SJCommandText.Append("  IDOTZ.TENPO BETWEEN " & w_str店舗From & " AND " & w_str店舗To & "  AND" & vbCrLf)
        SJCommandText.Append("  IDOTZ.BUMON BETWEEN " & w_str部門From & " AND " & w_str部門To & "  AND" & vbCrLf)
        SJCommandText.Append("  IDOTZ.S_DATE BETWEEN " & w_str日付From & " AND " & w_str日付To & vbCrLf)
        SJCommandText.Append("GROUP BY IDOTZ.TENPO,IDOTZ.BUMON,IDOTZ.KUBN) IDOIR," & vbCrLf)

        '店内移動部門
        SJCommandText.Append("(SELECT" & vbCrLf)
        ' BMIDO groups only by TENPO and BUMON, and its sums are added to the three closing
        ' columns.
        SJCommandText.Append("  IDOTZ.TENPO," & vbCrLf)
        SJCommandText.Append("  IDOTZ.BUMON," & vbCrLf)
        SJCommandText.Append("  SUM(IDOTZ.SDKEI) SDKIN," & vbCrLf)
        SJCommandText.Append("  SUM(IDOTZ.BUDUMI_PKEI) DUMIPKIN," & vbCrLf)
        SJCommandText.Append("  SUM(IDOTZ.BUDUMI_KEI) DUMIKIN" & vbCrLf)
        SJCommandText.Append("FROM" & vbCrLf)
        SJCommandText.Append("  IDOTZ" & vbCrLf)
        SJCommandText.Append("WHERE" & vbCrLf)
        SJCommandText.Append("  IDOTZ.KAISYA = " & gintIni会社.ToString & "  AND" & vbCrLf)
        SJCommandText.Append("  IDOTZ.KUBN IN (1,2)  AND " & vbCrLf)
        ' Rows with JAN = 0 are summed here on their own for the ET_SDKIN adjustment. IDOIR and
        ' IDODE have no JAN filter, so they include these rows too.
        SJCommandText.Append("  IDOTZ.JAN = 0  AND " & vbCrLf)
        SJCommandText.Append("  IDOTZ.DELDATE = 0 AND " & vbCrLf)
        SJCommandText.Append("  IDOTZ.TENPO BETWEEN " & w_str店舗From & " AND " & w_str店舗To & "  AND" & vbCrLf)
        SJCommandText.Append("  IDOTZ.BUMON BETWEEN " & w_str部門From & " AND " & w_str部門To & "  AND" & vbCrLf)
        SJCommandText.Append("  IDOTZ.S_DATE BETWEEN " & w_str日付From & " AND " & w_str日付To & vbCrLf)
        SJCommandText.Append("GROUP BY IDOTZ.TENPO,IDOTZ.BUMON) BMIDO," & vbCrLf)

        '店内移動 不足
        SJCommandText.Append("(SELECT" & vbCrLf)
        ' KUZUSI sums only the two BUDUMI amounts, so it has no SDKIN and touches no closing
        ' column.
        SJCommandText.Append("  IDOTZ.TENPO," & vbCrLf)
        SJCommandText.Append("  IDOTZ.BUMON," & vbCrLf)
        SJCommandText.Append("  SUM(IDOTZ.BUDUMI_PKEI) DUMIPKIN," & vbCrLf)
        SJCommandText.Append("  SUM(IDOTZ.BUDUMI_KEI) DUMIKIN" & vbCrLf)
        SJCommandText.Append("FROM" & vbCrLf)
        SJCommandText.Append("  IDOTZ" & vbCrLf)
        SJCommandText.Append("WHERE" & vbCrLf)
        SJCommandText.Append("  IDOTZ.KAISYA = " & gintIni会社.ToString & "  AND" & vbCrLf)
        SJCommandText.Append("  IDOTZ.KUBN  = 11 AND " & vbCrLf)
        SJCommandText.Append("  IDOTZ.FRKUBN  = 91 AND " & vbCrLf)
        SJCommandText.Append("  IDOTZ.DELDATE  = 0 AND " & vbCrLf)
        SJCommandText.Append("  IDOTZ.TENPO BETWEEN " & w_str店舗From & " AND " & w_str店舗To & "  AND" & vbCrLf)
        SJCommandText.Append("  IDOTZ.BUMON BETWEEN " & w_str部門From & " AND " & w_str部門To & "  AND" & vbCrLf)
        SJCommandText.Append("  IDOTZ.S_DATE BETWEEN " & w_str日付From & " AND " & w_str日付To & vbCrLf)
        SJCommandText.Append("GROUP BY IDOTZ.TENPO,IDOTZ.BUMON) KUZUSI," & vbCrLf)

        '売上
        SJCommandText.Append("(SELECT" & vbCrLf)
        ' URI totals KUBN 1 sales amounts per pair with no JAN filter, so JAN 0 rows are included
        ' here.
        SJCommandText.Append("  URTZM.TENPO," & vbCrLf)
        SJCommandText.Append("  URTZM.BUMON," & vbCrLf)
        SJCommandText.Append("  URTZM.KUBN," & vbCrLf)
        SJCommandText.Append("  SUM(URTZM.URKEI) URKIN " & vbCrLf)
        SJCommandText.Append("FROM" & vbCrLf)
        SJCommandText.Append("  URTZM" & vbCrLf)
        SJCommandText.Append("WHERE" & vbCrLf)
        SJCommandText.Append("  URTZM.KAISYA = " & gintIni会社.ToString & "  AND" & vbCrLf)
        SJCommandText.Append("  URTZM.KUBN = 1 AND" & vbCrLf)
        SJCommandText.Append("  URTZM.DELDATE = 0 AND" & vbCrLf)
        SJCommandText.Append("  URTZM.TENPO BETWEEN " & w_str店舗From & " AND " & w_str店舗To & "  AND" & vbCrLf)
        SJCommandText.Append("  URTZM.BUMON BETWEEN " & w_str部門From & " AND " & w_str部門To & "  AND" & vbCrLf)
        SJCommandText.Append("  URTZM.S_DATE BETWEEN " & w_str日付From & " AND " & w_str日付To & vbCrLf)
        SJCommandText.Append("GROUP BY URTZM.TENPO,URTZM.BUMON,URTZM.KUBN) URI ," & vbCrLf)

        '売上返品
        SJCommandText.Append("(SELECT" & vbCrLf)
        ' URIHEN totals KUBN 2 sales amounts per pair and is negated in the outer SELECT.
        SJCommandText.Append("  URTZM.TENPO," & vbCrLf)
        SJCommandText.Append("  URTZM.BUMON," & vbCrLf)
        SJCommandText.Append("  URTZM.KUBN," & vbCrLf)
        SJCommandText.Append("  SUM(URTZM.URKEI) URKIN " & vbCrLf)
        SJCommandText.Append("FROM" & vbCrLf)
        SJCommandText.Append("  URTZM" & vbCrLf)
        SJCommandText.Append("WHERE" & vbCrLf)
        SJCommandText.Append("  URTZM.KAISYA = " & gintIni会社.ToString & "  AND" & vbCrLf)
        SJCommandText.Append("  URTZM.KUBN = 2 AND" & vbCrLf)
        SJCommandText.Append("  URTZM.DELDATE = 0 AND" & vbCrLf)
        SJCommandText.Append("  URTZM.TENPO BETWEEN " & w_str店舗From & " AND " & w_str店舗To & "  AND" & vbCrLf)
        SJCommandText.Append("  URTZM.BUMON BETWEEN " & w_str部門From & " AND " & w_str部門To & "  AND" & vbCrLf)
        SJCommandText.Append("  URTZM.S_DATE BETWEEN " & w_str日付From & " AND " & w_str日付To & vbCrLf)
        SJCommandText.Append("GROUP BY URTZM.TENPO,URTZM.BUMON,URTZM.KUBN) URIHEN ," & vbCrLf)

        '売上部門計
        SJCommandText.Append("(SELECT" & vbCrLf)
        ' BMURI takes the cost amounts SDKEI and the BUDUMI sums, not URKEI, and the closing
        ' columns subtract them.
        SJCommandText.Append("  URTZM.TENPO," & vbCrLf)
        SJCommandText.Append("  URTZM.BUMON," & vbCrLf)
        SJCommandText.Append("  SUM(NVL(URTZM.SDKEI,0)) SDKIN, " & vbCrLf)
        SJCommandText.Append("  SUM(NVL(URTZM.BUDUMI_PKEI,0)) DUMIPKIN, " & vbCrLf)
        SJCommandText.Append("  SUM(NVL(URTZM.BUDUMI_KEI,0)) DUMIKIN " & vbCrLf)
        SJCommandText.Append("FROM" & vbCrLf)
        SJCommandText.Append("  URTZM" & vbCrLf)
        SJCommandText.Append("WHERE" & vbCrLf)
        SJCommandText.Append("  URTZM.KAISYA = " & gintIni会社.ToString & "  AND" & vbCrLf)
        ' Sales rows with JAN = 0, both KUBN 1 and 2, are summed at cost for the closing-stock
        ' adjustment in ET_SDKIN.
        SJCommandText.Append("  URTZM.JAN = 0 AND" & vbCrLf)
        SJCommandText.Append("  URTZM.KUBN IN (1,2) AND" & vbCrLf)
        SJCommandText.Append("  URTZM.DELDATE = 0 AND" & vbCrLf)
        SJCommandText.Append("  URTZM.TENPO BETWEEN " & w_str店舗From & " AND " & w_str店舗To & "  AND" & vbCrLf)
        SJCommandText.Append("  URTZM.BUMON BETWEEN " & w_str部門From & " AND " & w_str部門To & "  AND" & vbCrLf)
        SJCommandText.Append("  URTZM.S_DATE BETWEEN " & w_str日付From & " AND " & w_str日付To & vbCrLf)
        SJCommandText.Append("GROUP BY URTZM.TENPO,URTZM.BUMON) BMURI ," & vbCrLf)



        ' The ET_ZAIKO text goes in last, completing the FROM list before the WHERE.
        SJCommandText.Append(ETCommandText.ToString)

        SJCommandText.Append("WHERE" & vbCrLf)
        ' Every department-level source and ET_ZAIKO is outer-joined on both BUMON and TENPO. Each
        ' gives at most one row per pair, so each ZAIKO pair yields at most one detail row.
        SJCommandText.Append("  ZAIKO.BUMON = SIIRE.BUMON(+) AND" & vbCrLf)
        SJCommandText.Append("  ZAIKO.BUMON = SIIREHEN.BUMON(+) AND" & vbCrLf)
        SJCommandText.Append("  ZAIKO.BUMON = IDOIR.BUMON(+) AND" & vbCrLf)
        SJCommandText.Append("  ZAIKO.BUMON = IDODE.BUMON(+) AND" & vbCrLf)
        SJCommandText.Append("  ZAIKO.BUMON = BMIDO.BUMON(+) AND" & vbCrLf)
        SJCommandText.Append("  ZAIKO.BUMON = KUZUSI.BUMON(+) AND" & vbCrLf)
        SJCommandText.Append("  ZAIKO.BUMON = URI.BUMON(+) AND " & vbCrLf)
        SJCommandText.Append("  ZAIKO.BUMON = URIHEN.BUMON(+) AND " & vbCrLf)
        SJCommandText.Append("  ZAIKO.BUMON = BMURI.BUMON(+) AND " & vbCrLf)
        SJCommandText.Append("  ZAIKO.BUMON = ET_ZAIKO.BUMON(+) AND " & vbCrLf)
        SJCommandText.Append("  ZAIKO.TENPO = SIIRE.TENPO(+) AND" & vbCrLf)
        SJCommandText.Append("  ZAIKO.TENPO = SIIREHEN.TENPO(+) AND" & vbCrLf)
        SJCommandText.Append("  ZAIKO.TENPO = IDOIR.TENPO(+) AND" & vbCrLf)
        SJCommandText.Append("  ZAIKO.TENPO = IDODE.TENPO(+) AND" & vbCrLf)
        SJCommandText.Append("  ZAIKO.TENPO = BMIDO.TENPO(+) AND" & vbCrLf)
        SJCommandText.Append("  ZAIKO.TENPO = KUZUSI.TENPO(+) AND" & vbCrLf)
        SJCommandText.Append("  ZAIKO.TENPO = URI.TENPO(+) AND " & vbCrLf)
        SJCommandText.Append("  ZAIKO.TENPO = URIHEN.TENPO(+) AND " & vbCrLf)
        SJCommandText.Append("  ZAIKO.TENPO = BMURI.TENPO(+) AND " & vbCrLf)
        SJCommandText.Append("  ZAIKO.TENPO = ET_ZAIKO.TENPO(+) AND " & vbCrLf)
        ' A store and department pair is dropped only when all eight listed amounts are zero or
        ' missing. ARARI, DUMIP, DUMIE, KUZUSI and the JAN 0 department amounts are not tested, so
        ' a pair where only those are non-zero does not appear. These appends carry no line break.
        ' The closing parenthesis is what separates the condition from ORDER BY, so anything
        ' inserted here must start with a space.
        SJCommandText.Append("  ( NVL(SIIRE.SDKIN,0) != 0 OR NVL(SIIREHEN.SDKIN,0) != 0 OR")
        SJCommandText.Append(" NVL(IDOIR.SDKIN,0) != 0 OR NVL(IDODE.SDKIN,0) != 0 OR")
        SJCommandText.Append(" NVL(URI.URKIN,0) != 0 OR NVL(URIHEN.URKIN,0) != 0 OR")
        SJCommandText.Append(" NVL(ZAIKO.ZAI_SDKIN,0) != 0 OR NVL(ET_ZAIKO.ET_SDKIN,0) != 0 )")
        ' Detail rows come out ordered by TENPO, then BUMON.
        SJCommandText.Append("ORDER BY ZAIKO.TENPO,ZAIKO.BUMON " & vbCrLf)

        objCmd = New OracleCommand(SJCommandText.ToString)
        ' BindByName makes ODP.NET match :P_KAISYA by name rather than by position.
        objCmd.BindByName = True
        ' Binds the same gintIni会社 value that is spliced as text elsewhere, so the snapshot and
        ' the movements read one company.
        objCmd.Parameters.Add("P_KAISYA", OracleDbType.Int32, gintIni会社, ParameterDirection.Input)
        lstSQL.Add(objCmd)


        ' The summary command is built only when the mblnchkNm1_Chk flag of the 品種 entry is True;
        ' otherwise the list holds the detail command alone.
        If gudtラジオボックス項目Data(eラジオボタン印字項目.品種).mblnchkNm1_Chk Then

            Dim SSJCommandText As New StringBuilder

            ' Sums every detail column over all BUMON rows of a TENPO, giving one row per TENPO.
            SSJCommandText.Append("SELECT" & vbCrLf)
            SSJCommandText.Append("ZAISYU.TENPO_CD," & vbCrLf)
            SSJCommandText.Append("ZAISYU.TENPO_NM," & vbCrLf)
            SSJCommandText.Append("SUM(ZAISYU.ST_SDKIN) ST_SDKIN," & vbCrLf)
            SSJCommandText.Append("SUM(ZAISYU.ST_DUMIP) ST_DUMIP," & vbCrLf)
            SSJCommandText.Append("SUM(ZAISYU.ST_DUMIE) ST_DUMIE," & vbCrLf)
            SSJCommandText.Append("SUM(ZAISYU.SIIRE) SIIRE," & vbCrLf)
            SSJCommandText.Append("SUM(ZAISYU.SIIREHEN) SIIREHEN," & vbCrLf)
            SSJCommandText.Append("SUM(ZAISYU.IDOIRI) IDOIRI," & vbCrLf)
            SSJCommandText.Append("SUM(ZAISYU.IDODE) IDODE," & vbCrLf)
            SSJCommandText.Append("SUM(ZAISYU.DUMIP) DUMIP," & vbCrLf)
            SSJCommandText.Append("SUM(ZAISYU.KUZUSIP) KUZUSIP," & vbCrLf)
            SSJCommandText.Append("SUM(ZAISYU.DUMIE) DUMIE," & vbCrLf)
            SSJCommandText.Append("SUM(ZAISYU.KUZUSIE) KUZUSIE," & vbCrLf)
            SSJCommandText.Append("SUM(ZAISYU.URI) URI," & vbCrLf)
            SSJCommandText.Append("SUM(ZAISYU.URIHEN) URIHEN," & vbCrLf)
            SSJCommandText.Append("SUM(ZAISYU.ARARI) ARARI," & vbCrLf)
            SSJCommandText.Append("SUM(ZAISYU.ET_SDKIN) ET_SDKIN," & vbCrLf)
            SSJCommandText.Append("SUM(ZAISYU.ET_DUMIP) ET_DUMIP," & vbCrLf)
            SSJCommandText.Append("SUM(ZAISYU.ET_DUMIE) ET_DUMIE," & vbCrLf)
            SSJCommandText.Append("SUM(ZAISYU.RIEKI_DUMIP) RIEKI_DUMIP," & vbCrLf)
            SSJCommandText.Append("SUM(ZAISYU.RIEKI_DUMIE) RIEKI_DUMIE" & vbCrLf)
            ' Opens the inline view that wraps the finished detail text.
            SSJCommandText.Append("FROM (" & vbCrLf)
            ' The whole detail query, ORDER BY included, becomes an inline view. The outer query
            ' refers to its column aliases (TENPO_CD, ST_SDKIN and the rest), so renaming a column
            ' in the detail SELECT must be mirrored here. The final order comes only from the ORDER
            ' BY below.
            SSJCommandText.Append(SJCommandText.ToString)
            SSJCommandText.Append(" ) ZAISYU  " & vbCrLf)

            ' Grouping includes TENPO_NM, so a TENPO_CD whose detail rows carry different names
            ' would give separate rows.
            SSJCommandText.Append("GROUP BY ZAISYU.TENPO_CD,ZAISYU.TENPO_NM  " & vbCrLf)
            SSJCommandText.Append("ORDER BY ZAISYU.TENPO_CD " & vbCrLf)


            ' The summary text still contains the detail's :P_KAISYA, so this command needs its
            ' own P_KAISYA parameter.
            objCmd = New OracleCommand(SSJCommandText.ToString)
            objCmd.BindByName = True
            objCmd.Parameters.Add("P_KAISYA", OracleDbType.Int32, gintIni会社, ParameterDirection.Input)
            lstSQL.Add(objCmd)

        End If

        ' The caller receives one or two commands, depending on the flag above.
        Return lstSQL

    End Function

#End Region

End Class
