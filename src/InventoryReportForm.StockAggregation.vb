' Checks whether ZAIRI already holds a prior-month stock summary for the company and for the store
' and department ranges on gFrmプリント範囲, and builds the commands that rebuild it. The check and the
' rebuild derive the same S_DATE key from the From date: the day before the first of its month
' goes through gobj日付管理, and mintEnd月日付 becomes the key. fnc在庫確認処理 runs a SELECT through
' fncSQL_Read_Exec and only asks whether rows came back. sub在庫集計処理 gets a DELETE and an
' INSERT…SELECT from fnc在庫集計SQL作成 and passes them to an mFrm在庫集計 dialog. Range boxes are read
' through Val, so blank text becomes 0.
Imports System.Text
Imports Oracle.DataAccess.Client

Partial Public Class InventoryReportForm
    Inherits System.Windows.Forms.Form

    '------------------------------------------------------------------------------------
    '2.4.1.3.F11	在庫確認処理
    '2.4.1.3.F11.Ｃ 在庫確認処理							
    '機能	
    '指定された月（指定された開始年月日の前月）の在庫集計が実行されていることを保証し
    '以下の条件すべてを満たしていればTrueを返す 実行されていない場合はFalse
    '１−１」　ZAIRIテーブルにデータが存在する
    '前月のS_DATE値は開始日付の当月月初の前日の値
    Private Function fnc在庫確認処理(ByRef objDT As DataTable) As Boolean
        ' The existence result is returned through the function name, and the prompt to run stock
        ' aggregation appears only when it is False. A query that threw also comes back False from
        ' fncSQL_Read_Exec, so it shows the same prompt.
        fnc在庫確認処理 = fnc在庫確認SQL作成()
        If fnc在庫確認処理 = False Then
            MsgBox("先月のデータがありません。在庫集計を行ってください。")
        End If

    End Function
    '指定された日付範囲の開始年月日の前月のZAIRI(在庫テーブル)にデータが存在するか?

    Private Function fnc在庫確認SQL作成() As Boolean
        Dim mstrCom As New StringBuilder
        ' DateTime.Parse follows the current culture. If the From text does not parse, this line
        ' throws before any SQL is built, and nothing in this method catches it.
        Dim dDateFrom As Date = System.DateTime.Parse(gFrmプリント範囲.txt日付From.Text)
        Dim d初日 As New DateTime(dDateFrom.Year, dDateFrom.Month, 1)
        Dim d月初開始前日 As Date
        Dim str前月SDATE_Before As String
        Dim str前月SDATE As String

        ' Worked example: a From date of 15 March gives d初日 of 1 March and d月初開始前日 of the last day
        ' of February. CInt then turns its yyyyMMdd string into both mintStartDate and
        ' mintEndDate.
        d月初開始前日 = d初日.AddDays(-1)

        str前月SDATE_Before = d月初開始前日.ToString("yyyyMMdd")
        gobj日付管理.mintStartDate = CInt(str前月SDATE_Before)
        gobj日付管理.mintEndDate = CInt(str前月SDATE_Before)
        ' The S_DATE key is read from mintEnd月日付 after these two calls, so both dates must be set
        ' before the calls run.
        gobj日付管理.Fnc日付範囲取得()
        gobj日付管理.Fnc年月範囲取得()
        ' The "0000/00/00" pattern pads the number to eight digits with separators. Every use
        ' strips the slashes again, so the SQL compares S_DATE with a bare eight-digit number.
        str前月SDATE = Format(gobj日付管理.mintEnd月日付, "0000/00/00")

        '先月の在庫データが存在するか?
        'SELECT
        'TENPO, BUMON
        'FROM
        'ZAIRI
        'WHERE 
        'S_DATE = 20170702   前月のS_DATE
        'AND KAISYA = 1
        'AND TENPO BETWEEN 10 and 99
        'AND BUMON BETWEEN 10 and 99
        mstrCom.Append("SELECT " & vbCrLf)
        mstrCom.Append(" TENPO, " & vbCrLf)
        mstrCom.Append(" BUMON " & vbCrLf)
        mstrCom.Append("FROM " & vbCrLf)
        mstrCom.Append("  ZAIRI " & vbCrLf)
        mstrCom.Append("WHERE " & vbCrLf)
        ' Values are concatenated into the text rather than bound. Each condition line ends in AND
        ' so that the S_DATE line closes the WHERE.
        mstrCom.Append("  KAISYA = " & gintIni会社.ToString & " AND " & vbCrLf)
        ' Val reads the leading number of the text and gives 0 for blank text. An empty To box
        ' therefore produces BETWEEN n AND 0, which matches no rows when n is above 0.
        mstrCom.Append("  TENPO BETWEEN " & Val(gFrmプリント範囲.txt店舗From.Text).ToString & " AND " & Val(gFrmプリント範囲.txt店舗To.Text).ToString & "  AND" & vbCrLf)
        mstrCom.Append("  BUMON BETWEEN " & Val(gFrmプリント範囲.txt部門From.Text).ToString & " AND " & Val(gFrmプリント範囲.txt部門To.Text).ToString & "  AND" & vbCrLf)
        '
        mstrCom.Append("  S_DATE = " & str前月SDATE.Replace("/", "") & vbCrLf)


        ' True only says that at least one ZAIRI row exists for that key within the ranges. The
        ' amounts in those rows are not looked at.
        Return fncSQL_Read_Exec(mstrCom.ToString)

    End Function
    '------------------------------------------------------------------------------------

    '2.4.1.3.F12	在庫集計処理
    '	2.4.1.3.F12.Ｃ 在庫集計処理					
    '処理終了後、結果を画面に表示する。
    Private Sub sub在庫集計処理(ByRef objDT As DataTable)
        ' Drives the rebuild: it updates the bar's progress values and status message, builds the
        ' command list, then shows mFrm在庫集計 modally with that list. None of the commands are
        ' executed in this method, which reacts only to the dialog's result.
        Dim objFrm As mFrm在庫集計
        Dim mListCom As List(Of OracleCommand)

        With gFrmプリント範囲
            ' Index 0 is set to 5. Index 1 is stepped to 1, then 4, then back to 0 on either
            ' dialog result, with cntsubFP_Disp(6) after each change.
            .CntFP.mcntFPintPbar(0) = 5
            .CntFP.mcntFPintPbar(1) = 1
            .CntFP.cntsubFP_Disp(6)
            'ステータスメッセージの表示
            With gobjCommDB
                ' The message text is copied only when message 37 is found. cntsubFP_Disp(5) runs
                ' either way, so otherwise it shows whatever mcntFPstrMsg already held.
                If .FncGET_MSG(37, 37) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With
            ' The SQL is built before the dialog opens. The date and range boxes are read at this
            ' point, and edits made while the dialog is open do not change the commands.
            mListCom = fnc在庫集計SQL作成()
            .CntFP.mcntFPintPbar(1) = 4
            .CntFP.cntsubFP_Disp(6)

            objFrm = New mFrm在庫集計(gobjCommDB, gstrIniオラクル, gstrPGMID, mListCom)
            ' Only OK counts as success. On OK the store From box gets focus if it is enabled and
            ' the completion message is shown; any other result just resets the progress value,
            ' with no message.
            If objFrm.ShowDialog = Windows.Forms.DialogResult.OK Then
                If .txt店舗From.Enabled = True Then
                    .txt店舗From.Focus()
                End If
                MsgBox("前月の在庫データを登録しました")

                .CntFP.mcntFPintPbar(1) = 0
                .CntFP.cntsubFP_Disp(6)
            Else
                .CntFP.mcntFPintPbar(1) = 0
                .CntFP.cntsubFP_Disp(6)
            End If
        End With

    End Sub

    'ZAIRI    KAISYA  S_DATE  TENPO  BUMON  ZAI_SDKIN  ZAI_DUMIPKIN  ZAI_DUMIKIN 
    '  SETDATE  HENDATE  DELDATE          KOSDATE         KOSTIME     TNMTNO       
    'PGMID
    Private Function fnc在庫集計SQL作成() As List(Of OracleCommand)
        ' Returns two OracleCommand objects, the DELETE first and the INSERT second. Both are
        ' created with text only and no connection, so the caller must attach one and run them in
        ' list order. The DELETE clears the rows for the same S_DATE and ranges before the INSERT
        ' writes them again.
        Dim objCom As OracleCommand
        Dim mstrCom As New StringBuilder
        ' These steps repeat those in fnc在庫確認SQL作成, so the key written here is the one the
        ' existence check looks for.
        Dim dDateFrom As Date = System.DateTime.Parse(gFrmプリント範囲.txt日付From.Text)
        Dim d初日 As New DateTime(dDateFrom.Year, dDateFrom.Month, 1)
        Dim d月初開始前日 As Date
        Dim str前月SDATE_Before As String
        Dim str前月SDATE As String

        d月初開始前日 = d初日.AddDays(-1)

        str前月SDATE_Before = d月初開始前日.ToString("yyyyMMdd")
        gobj日付管理.mintStartDate = CInt(str前月SDATE_Before)
        gobj日付管理.mintEndDate = CInt(str前月SDATE_Before)
        gobj日付管理.Fnc日付範囲取得()
        gobj日付管理.Fnc年月範囲取得()
        str前月SDATE = Format(gobj日付管理.mintEnd月日付, "0000/00/00")
        Dim mListCom As New List(Of OracleCommand)

        mstrCom.Append("DELETE FROM ZAIRI " & vbCrLf)
        mstrCom.Append("WHERE " & vbCrLf)
        mstrCom.Append("S_DATE = " & str前月SDATE.Replace("/", "") & " AND " & vbCrLf)
        mstrCom.Append("KAISYA = " & gintIni会社.ToString & " AND " & vbCrLf)
        ' The DELETE limits by the store and department ranges, the same ones the INSERT below
        ' re-creates.
        mstrCom.Append("TENPO BETWEEN " & Val(gFrmプリント範囲.txt店舗From.Text).ToString & " AND " & Val(gFrmプリント範囲.txt店舗To.Text).ToString & " AND " & vbCrLf)
        mstrCom.Append("BUMON BETWEEN :P_BUMON_FROM AND :P_BUMON_TO")
        objCom = New OracleCommand(mstrCom.ToString)
        ' Only the department bounds are bind variables in this statement; everything else is
        ' concatenated literal text. BindByName matches :P_BUMON_FROM and :P_BUMON_TO by name, not
        ' by position.
        objCom.BindByName = True
        ' Val returns a Double, which is bound here as Decimal. Blank text binds 0.
        objCom.Parameters.Add("P_BUMON_FROM", OracleDbType.Decimal, Val(gFrmプリント範囲.txt部門From.Text), ParameterDirection.Input)
        objCom.Parameters.Add("P_BUMON_TO", OracleDbType.Decimal, Val(gFrmプリント範囲.txt部門To.Text), ParameterDirection.Input)
        mListCom.Add(objCom)

        Dim mstrSELECT As New StringBuilder
        Dim mstrSELECTZaitz As New StringBuilder
        '一旦、在庫テーブル(ZAIRI)に登録して、フォームで参照するものとする
        mstrSELECTZaitz.Append("(SELECT" & vbCrLf)
        mstrSELECTZaitz.Append("  TENPO.CD, " & vbCrLf)
        mstrSELECTZaitz.Append("  MAX(NVL(TANRI.TAN_DATE,19000101)) TAN_DATE" & vbCrLf)
        mstrSELECTZaitz.Append("FROM TENPO," & vbCrLf)
        mstrSELECTZaitz.Append("  (SELECT" & vbCrLf)
        mstrSELECTZaitz.Append("    KAISYA,CD,TAN_DATE" & vbCrLf)
        mstrSELECTZaitz.Append("  FROM TANRI" & vbCrLf)
        ' The first day of the From month, as a yyyyMMdd number, bounds the count date here and
        ' every movement below, so the row holds the stock at the end of the previous month.
        mstrSELECTZaitz.Append("  WHERE TANRI.TAN_DATE < " & d初日.ToString("yyyyMMdd") & " ) TANRI" & vbCrLf)
        mstrSELECTZaitz.Append("WHERE" & vbCrLf)
        mstrSELECTZaitz.Append("  TENPO.KAISYA = " & gintIni会社.ToString & " AND" & vbCrLf)
        mstrSELECTZaitz.Append("  TENPO.CD BETWEEN " & Val(gFrmプリント範囲.txt店舗From.Text).ToString & "  AND " & Val(gFrmプリント範囲.txt店舗To.Text).ToString & "  AND" & vbCrLf)
        mstrSELECTZaitz.Append("  TENPO.KAISYA = TANRI.KAISYA(+) AND" & vbCrLf)
        mstrSELECTZaitz.Append("  TENPO.CD = TANRI.CD(+)" & vbCrLf)
        mstrSELECTZaitz.Append("GROUP BY TENPO.CD" & vbCrLf)
        ' The text ends with the alias TENPO and a comma. Wherever it is appended, the next line
        ' supplies the table that shares the FROM list with it.
        mstrSELECTZaitz.Append(") TENPO," & vbCrLf)


        mstrSELECT.Append("SELECT" & vbCrLf)
        ' Apart from the store, the department and the three sums, every output column is a value
        ' built into the text: the company, the month key, SETDATE from gobjCommDB.mintSYSDATE,
        ' zeros, TNMTNO and the quoted PGMID.
        mstrSELECT.Append(gintIni会社.ToString & " KAISYA," & vbCrLf)
        mstrSELECT.Append(str前月SDATE.Replace("/", "") & " S_DATE," & vbCrLf)
        mstrSELECT.Append("NVL(SYOHN.TENPO_CD,'') TENPO_CD," & vbCrLf)
        mstrSELECT.Append("NVL(SYOHN.BUMON,0) BUMON," & vbCrLf)
        ' Per item, quantity is the ZAITZ count plus the SITZM_ZAI, IDOTZ_ZAI and FRI_ZAI totals,
        ' minus URTZM_ZAI, with any missing value read as 0. It is multiplied by a unit value and
        ' summed per store and department. Example: 10 + 5 − 3 + 0 + 2 = 14 units at SDKIN 100
        ' adds 1400 to ZAI_SDKIN. The next two lines apply the same quantity to BUDUMI_PKIN and
        ' BUDUMI_KIN.
        mstrSELECT.Append("SUM(NVL(NVL(NVL(ZAITZ.TAKOSU,0) + NVL(SITZM_ZAI.KOSU,0) - NVL(URTZM_ZAI.KOSU,0) + NVL(IDOTZ_ZAI.KOSU,0) + NVL(FRI_ZAI.KOSU,0),0) * NVL(SYOHN.SDKIN,0),0)) ZAI_SDKIN," & vbCrLf)
        mstrSELECT.Append("SUM(NVL(NVL(NVL(ZAITZ.TAKOSU,0) + NVL(SITZM_ZAI.KOSU,0) - NVL(URTZM_ZAI.KOSU,0) + NVL(IDOTZ_ZAI.KOSU,0) + NVL(FRI_ZAI.KOSU,0),0) * NVL(SYOHN.BUDUMI_PKIN,0),0)) ZAI_DUMIPKIN," & vbCrLf)
        mstrSELECT.Append("SUM(NVL(NVL(NVL(ZAITZ.TAKOSU,0) + NVL(SITZM_ZAI.KOSU,0) - NVL(URTZM_ZAI.KOSU,0) + NVL(IDOTZ_ZAI.KOSU,0) + NVL(FRI_ZAI.KOSU,0),0) * NVL(SYOHN.BUDUMI_KIN,0),0)) ZAI_DUMIKIN," & vbCrLf)
        mstrSELECT.Append(gobjCommDB.mintSYSDATE.ToString & " SETDATE, " & vbCrLf)
        mstrSELECT.Append("0 HENDATE, " & vbCrLf)
        mstrSELECT.Append("0 DELDATE, " & vbCrLf)
        mstrSELECT.Append("0 KOSDATE, " & vbCrLf)
        mstrSELECT.Append("0 KOSTIME, " & vbCrLf)
        mstrSELECT.Append(gintIni端末.ToString & " TNMTNO," & vbCrLf)
        mstrSELECT.Append("'" & gstrPGMID & "' PGMID " & vbCrLf)
        '
        mstrSELECT.Append("FROM" & vbCrLf)
        ' Pairs every store in the range with its SYOHN items in the department range. TENPO_CD,
        ' taken from TENPO, is the key the quantity views join to.
        mstrSELECT.Append("(SELECT TENPO.CD TENPO_CD,TENPO.NM TENPO_NM,SYOHN.* FROM TENPO," & vbCrLf)
        mstrSELECT.Append("  (SELECT " & vbCrLf)
        mstrSELECT.Append("  SYOHN.KAISYA, " & vbCrLf)
        mstrSELECT.Append("  SYOHN.TENPO, " & vbCrLf)
        mstrSELECT.Append("  SYOHN.BUMON, " & vbCrLf)
        mstrSELECT.Append("  SYOHN.CD, " & vbCrLf)
        mstrSELECT.Append("  SYOHN.SDKIN, " & vbCrLf)
        ' An item whose SDKIN is 0 also gets 0 for both BUDUMI values. It therefore adds nothing
        ' to any of the three sums, whatever its quantity.
        mstrSELECT.Append("  CASE WHEN SYOHN.SDKIN <> 0 THEN SYOHN.BUDUMI_PKIN" & vbCrLf)
        mstrSELECT.Append("  ELSE 0 END AS BUDUMI_PKIN," & vbCrLf)
        mstrSELECT.Append("  CASE WHEN SYOHN.SDKIN <> 0 THEN SYOHN.BUDUMI_KIN" & vbCrLf)
        mstrSELECT.Append("  ELSE 0 END AS BUDUMI_KIN " & vbCrLf)
        mstrSELECT.Append("  FROM SYOHN WHERE" & vbCrLf)
        mstrSELECT.Append("  SYOHN.KAISYA = " & gintIni会社.ToString & "  AND" & vbCrLf)
        mstrSELECT.Append("  SYOHN.BUMON BETWEEN " & Val(gFrmプリント範囲.txt部門From.Text).ToString & "  AND " & Val(gFrmプリント範囲.txt部門To.Text).ToString & "  ) SYOHN " & vbCrLf)
        mstrSELECT.Append("WHERE" & vbCrLf)
        mstrSELECT.Append("  TENPO.KAISYA = " & gintIni会社.ToString & "  AND" & vbCrLf)
        mstrSELECT.Append("  TENPO.CD BETWEEN " & Val(gFrmプリント範囲.txt店舗From.Text).ToString & "  AND " & Val(gFrmプリント範囲.txt店舗To.Text).ToString & "  AND" & vbCrLf)
        mstrSELECT.Append("  TENPO.KAISYA = SYOHN.KAISYA AND" & vbCrLf)
        mstrSELECT.Append("  TENPO.CD = SYOHN.TENPO(+) ) SYOHN," & vbCrLf)
        ' Count-day quantities are the ZAITZ rows whose S_DATE equals the store's count date from
        ' the reused view, limited to the department range. These rows are not summed inside the
        ' view.
        mstrSELECT.Append("(SELECT" & vbCrLf)
        mstrSELECT.Append("  ZAITZ.TENPO," & vbCrLf)
        mstrSELECT.Append("  ZAITZ.JAN," & vbCrLf)
        mstrSELECT.Append("  ZAITZ.TAKOSU" & vbCrLf)
        mstrSELECT.Append("FROM" & vbCrLf)
        mstrSELECT.Append(mstrSELECTZaitz.ToString)
        mstrSELECT.Append("  ZAITZ" & vbCrLf)
        mstrSELECT.Append("WHERE" & vbCrLf)
        mstrSELECT.Append("  TENPO.CD = ZAITZ.TENPO AND" & vbCrLf)
        mstrSELECT.Append("  ZAITZ.KAISYA = " & gintIni会社.ToString & "  AND" & vbCrLf)
        mstrSELECT.Append("  ZAITZ.BUMON BETWEEN " & Val(gFrmプリント範囲.txt部門From.Text).ToString & "  AND " & Val(gFrmプリント範囲.txt部門To.Text).ToString & "  AND" & vbCrLf)
        mstrSELECT.Append("  ZAITZ.S_DATE = TENPO.TAN_DATE" & vbCrLf)
        '在庫集計用に集約
        mstrSELECT.Append(") ZAITZ," & vbCrLf)
        ' URTZM_ZAI sums KOSU per store and JAN for KUBN 1 and 2 with DELDATE 0. This total is the
        ' one that is subtracted.
        mstrSELECT.Append("(SELECT" & vbCrLf)
        mstrSELECT.Append("  URTZM.TENPO," & vbCrLf)
        mstrSELECT.Append("  URTZM.JAN," & vbCrLf)
        mstrSELECT.Append("  SUM(URTZM.KOSU) KOSU" & vbCrLf)
        mstrSELECT.Append("FROM" & vbCrLf)
        mstrSELECT.Append(mstrSELECTZaitz.ToString)
        mstrSELECT.Append("  URTZM" & vbCrLf)
        mstrSELECT.Append("WHERE" & vbCrLf)
        mstrSELECT.Append("  TENPO.CD = URTZM.TENPO AND" & vbCrLf)
        mstrSELECT.Append("  URTZM.KAISYA = " & gintIni会社.ToString & "  AND" & vbCrLf)
        mstrSELECT.Append("  URTZM.DELDATE = 0 AND" & vbCrLf)
        ' Movements count only strictly after the count date and strictly before the first day of
        ' the From month. Rows dated on either boundary day are left out, and the purchase and
        ' transfer views use the same window.
        mstrSELECT.Append("  URTZM.S_DATE > TENPO.TAN_DATE AND" & vbCrLf)
        mstrSELECT.Append("  URTZM.KUBN IN (1,2) AND" & vbCrLf)
        mstrSELECT.Append("  URTZM.BUMON BETWEEN " & Val(gFrmプリント範囲.txt部門From.Text).ToString & "  AND " & Val(gFrmプリント範囲.txt部門To.Text).ToString & "  AND" & vbCrLf)
        mstrSELECT.Append("  URTZM.S_DATE < " & d初日.ToString("yyyyMMdd") & vbCrLf)
        mstrSELECT.Append("GROUP BY URTZM.TENPO,URTZM.JAN" & vbCrLf)
        mstrSELECT.Append(") URTZM_ZAI," & vbCrLf)
        ' SITZM_ZAI takes KUBN 1, 2, 11 and 12. Unlike the other quantity views, it has no
        ' department condition.
        mstrSELECT.Append("(SELECT" & vbCrLf)
        mstrSELECT.Append("  SITZM.TENPO," & vbCrLf)
        mstrSELECT.Append("  SITZM.JAN," & vbCrLf)
        mstrSELECT.Append("  SUM(SITZM.KOSU) KOSU" & vbCrLf)
        mstrSELECT.Append("FROM" & vbCrLf)
        mstrSELECT.Append(mstrSELECTZaitz.ToString)
        mstrSELECT.Append("  SITZM" & vbCrLf)
        mstrSELECT.Append("WHERE" & vbCrLf)
        mstrSELECT.Append("  TENPO.CD = SITZM.TENPO AND" & vbCrLf)
        mstrSELECT.Append("  SITZM.KAISYA = " & gintIni会社.ToString & "  AND" & vbCrLf)
        mstrSELECT.Append("  SITZM.DELDATE = 0 AND " & vbCrLf)
        mstrSELECT.Append("  SITZM.KUBN IN (1,2,11,12) AND " & vbCrLf)
        mstrSELECT.Append("  SITZM.S_DATE > TENPO.TAN_DATE AND" & vbCrLf)
        mstrSELECT.Append("  SITZM.S_DATE < " & d初日.ToString("yyyyMMdd") & vbCrLf)
        mstrSELECT.Append("GROUP BY SITZM.TENPO,SITZM.JAN" & vbCrLf)
        mstrSELECT.Append(") SITZM_ZAI," & vbCrLf)
        ' IDOTZ is read twice, with KUBN 1 and 2 here and 11 and 12 in FRI_ZAI. Because the two
        ' sets do not overlap, no IDOTZ row lands in both totals.
        mstrSELECT.Append("(SELECT" & vbCrLf)
        mstrSELECT.Append("  IDOTZ.TENPO," & vbCrLf)
        mstrSELECT.Append("  IDOTZ.JAN," & vbCrLf)
        mstrSELECT.Append("  SUM(IDOTZ.KOSU) KOSU" & vbCrLf)
        mstrSELECT.Append("FROM" & vbCrLf)
        mstrSELECT.Append(mstrSELECTZaitz.ToString)
        '移動元   IDOTZ.KUBN = 1で移動元となっている。（例外は素材、パート、成約 11,12)
        '　　　　従来はすべて移動元　1に一本化していた。
        mstrSELECT.Append("  IDOTZ" & vbCrLf)
        mstrSELECT.Append("WHERE" & vbCrLf)
        mstrSELECT.Append("  TENPO.CD = IDOTZ.TENPO AND" & vbCrLf)
        mstrSELECT.Append("  IDOTZ.DELDATE = 0 AND" & vbCrLf)
        mstrSELECT.Append("  IDOTZ.KUBN IN (1,2) AND" & vbCrLf)
        mstrSELECT.Append("  IDOTZ.KAISYA = " & gintIni会社.ToString & "  AND" & vbCrLf)
        mstrSELECT.Append("  IDOTZ.S_DATE > TENPO.TAN_DATE AND" & vbCrLf)
        mstrSELECT.Append("  IDOTZ.S_DATE < " & d初日.ToString("yyyyMMdd") & vbCrLf)
        mstrSELECT.Append("GROUP BY IDOTZ.TENPO,IDOTZ.JAN" & vbCrLf)
        mstrSELECT.Append(") IDOTZ_ZAI, " & vbCrLf)
        mstrSELECT.Append("(SELECT" & vbCrLf)
        mstrSELECT.Append("  IDOTZ.TENPO," & vbCrLf)
        mstrSELECT.Append("  IDOTZ.JAN," & vbCrLf)
        mstrSELECT.Append("  SUM(IDOTZ.KOSU) KOSU" & vbCrLf)
        mstrSELECT.Append("FROM" & vbCrLf)
        mstrSELECT.Append(mstrSELECTZaitz.ToString)
        mstrSELECT.Append("  IDOTZ" & vbCrLf)
        mstrSELECT.Append("WHERE" & vbCrLf)
        mstrSELECT.Append("  TENPO.CD = IDOTZ.TENPO AND" & vbCrLf)
        mstrSELECT.Append("  IDOTZ.DELDATE = 0 AND" & vbCrLf)
        ' FRI_ZAI also requires FRKUBN to be 1, 11, 90 or 99. IDOTZ rows with KUBN 11 or 12 and
        ' any other FRKUBN enter neither IDOTZ total.
        mstrSELECT.Append("  IDOTZ.KUBN IN (11,12) AND" & vbCrLf)
        mstrSELECT.Append("  IDOTZ.FRKUBN IN (1,11,90,99) AND" & vbCrLf)
        mstrSELECT.Append("  IDOTZ.KAISYA = " & gintIni会社.ToString & "  AND" & vbCrLf)
        mstrSELECT.Append("  IDOTZ.S_DATE > TENPO.TAN_DATE AND" & vbCrLf)
        mstrSELECT.Append("  IDOTZ.S_DATE < " & d初日.ToString("yyyyMMdd") & vbCrLf)
        mstrSELECT.Append("GROUP BY IDOTZ.TENPO,IDOTZ.JAN" & vbCrLf)
        mstrSELECT.Append(") FRI_ZAI " & vbCrLf)
        mstrSELECT.Append("WHERE" & vbCrLf)
        ' The (+) joins keep each SYOHN row. A view with no row for that store and JAN contributes
        ' NULL, which the NVL calls in the sums turn into 0.
        mstrSELECT.Append("  SYOHN.TENPO_CD = ZAITZ.TENPO(+) AND" & vbCrLf)
        mstrSELECT.Append("  SYOHN.CD = ZAITZ.JAN(+) AND" & vbCrLf)
        mstrSELECT.Append("  SYOHN.TENPO_CD = URTZM_ZAI.TENPO(+) AND" & vbCrLf)
        mstrSELECT.Append("  SYOHN.CD = URTZM_ZAI.JAN(+) AND" & vbCrLf)
        mstrSELECT.Append("  SYOHN.TENPO_CD = IDOTZ_ZAI.TENPO(+) AND" & vbCrLf)
        mstrSELECT.Append("  SYOHN.CD = IDOTZ_ZAI.JAN(+) AND" & vbCrLf)
        mstrSELECT.Append("  SYOHN.TENPO_CD = FRI_ZAI.TENPO(+) AND" & vbCrLf)
        mstrSELECT.Append("  SYOHN.CD = FRI_ZAI.JAN(+) AND" & vbCrLf)
        mstrSELECT.Append("  SYOHN.TENPO_CD = SITZM_ZAI.TENPO(+) AND" & vbCrLf)
        mstrSELECT.Append("  SYOHN.CD = SITZM_ZAI.JAN(+)" & vbCrLf)
        ' Grouping by store code and department gives one ZAIRI row per store and department pair.
        mstrSELECT.Append("GROUP BY" & vbCrLf)
        mstrSELECT.Append("  SYOHN.TENPO_CD,SYOHN.BUMON" & vbCrLf)
        mstrSELECT.Append("ORDER BY" & vbCrLf)
        mstrSELECT.Append("  SYOHN.TENPO_CD,SYOHN.BUMON" & vbCrLf)


        Dim mstrINSERT As New StringBuilder
        mstrINSERT.Append("INSERT INTO ZAIRI " & vbCrLf)
        ' This column list must match the SELECT items position by position; for example, TENPO
        ' receives TENPO_CD. Adding a column means changing both lists.
        mstrINSERT.Append("(KAISYA,S_DATE,TENPO,BUMON,ZAI_SDKIN,ZAI_DUMIPKIN,ZAI_DUMIKIN, ")
        mstrINSERT.Append("SETDATE,HENDATE,DELDATE,KOSDATE,KOSTIME,TNMTNO,PGMID)" & vbCrLf)
        mstrINSERT.Append(mstrSELECT.ToString)
        objCom = New OracleCommand(mstrINSERT.ToString)
        objCom.BindByName = True
        ' No parameters are added to the INSERT, because all of its values are already in the
        ' text.
        mListCom.Add(objCom)

        Return mListCom
    End Function

    ''' <summary>
    ''' Runs the query on mcnnMate, which must already be open, and reports only whether the reader
    ''' has at least one row. Any exception is logged with the SQL text through psbログ出力ERR and
    ''' returned as False, the same answer as an empty result.
    ''' </summary>
    Private Function fncSQL_Read_Exec(ByVal strSQL As String) As Boolean

        Dim objCom As New OracleCommand

        Try
            With objCom
                .CommandText = strSQL
                .Connection = mcnnMate
            End With
            '
            Dim objDR As OracleDataReader
            objDR = objCom.ExecuteReader
            If objDR.HasRows = True Then
                fncSQL_Read_Exec = True
            Else
                fncSQL_Read_Exec = False
            End If
            objDR.Close()
            objCom.Dispose()
        Catch ex As Exception
            gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, ex)
            fncSQL_Read_Exec = False
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' A value type whose fields are all String, named after selection items, report headers and a
    ''' printer.
    ''' </summary>
    Public Structure XmlData
        Dim Xml名称 As String
        Dim Xmlタイトル As String
        Dim Xml店舗 As String
        Dim Xml年月 As String
        Dim Xml日付 As String
        Dim Xml大分類 As String
        Dim Xml分類 As String
        Dim Xml部門 As String
        Dim Xml仕入先 As String
        Dim Xmlメーカー As String
        Dim Xml商品 As String
        Dim Xml得意先 As String
        Dim Xml担当者 As String
        Dim Xmlクラス As String
        Dim Xml委託 As String
        Dim Xmlレポート As String
        Dim Xmlレジ As String
        Dim Xml品番 As String
        Dim Xmlカラー As String
        Dim Xmlサイズ As String
        Dim Xml季節 As String
        Dim Xml年月日 As String
        Dim Xml年月日２ As String
        Dim Xml年月日３ As String
        Dim Xml年月日４ As String
        Dim Xmlチェック1 As String
        Dim Xmlチェック2 As String
        Dim Xmlラジオ1 As String
        Dim Xmlラジオ2 As String
        Dim Xmlラジオ3 As String
        Dim Xml帳票ヘッダーA As String
        Dim Xml帳票ヘッダーB As String
        Dim Xml帳票ヘッダーC As String
        Dim Xml帳票ヘッダーD As String
        Dim Xmlプリンター As String
    End Structure
End Class
