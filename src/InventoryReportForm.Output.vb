' Runs the function keys of the print-range form for a report whose data can be saved as month-end
' stock. Each output key (display, immediate print, PDF, CSV) calls fnc実行条件チェック first, then
' subプリント実行処理, which runs the SQL from fncSQL作成 through the mFrm集計中 dialog. That dialog fills
' gdtbMain, and also gdtbMain2 when the first radio-box item's check is on; the row count is set
' into mdecRec_Cnt. The chosen table then goes to mFrmRptPrint or ExportCsv, the user is offered
' sub在庫保存処理, and both tables are disposed. Messages come from gobjCommDB.FncGET_MSG and are shown
' through the form's CntFP area.
Option Strict Off
Option Explicit On

Imports clsSYSTM
Imports clsTANTO
Imports clsTENPO
Imports clsBUMON

Partial Public Class InventoryReportForm
    Inherits System.Windows.Forms.Form

    '******************************************************************************
    '* 機能      : プリント範囲のイベント処理(再定義）
    '******************************************************************************
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)
        ' Dispatches the print-range form's function keys. Keys not listed only reset the progress
        ' bar and message.
        Dim ans As System.Windows.Forms.DialogResult
        ' One report dialog is created per key press. Each output case shows it at most once and
        ' then drops the reference.
        Dim objMSG As New mFrmRptPrint
        Dim intSaveDialog As Integer
        Dim strMS904 As String = "月末在庫データを保存しますか？"
        Dim frm As FrmH2552MH_設定


        ' Every key first resets the CntFP area. Setting a progress value is paired with
        ' cntsubFP_Disp(6), and setting the message is paired with cntsubFP_Disp(5), so each
        ' change is redrawn.
        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(0) = 20
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = "" '※
            .CntFP.cntsubFP_Disp(5)

            Select Case e
                '常に印字する場合の設定
                Case C_F設定
                    ' The settings dialog is modal, so cntsubFP_Disp(1) only runs after it closes.
                    frm = New FrmH2552MH_設定
                    frm.ShowDialog()
                    frm = Nothing
                    .CntFP.cntsubFP_Disp(1)
                Case C_F終了
                    '担当者コード退避
                    glngIni担当者 = .glngIni担当者
                    .Close()

                    Me.Close()
                Case C_F印刷 '表示
                    '実行条件チェック処理
                    If fnc実行条件チェック() = False Then Exit Sub

                    ' The tables are disposed in Finally, so they are released even when fetching,
                    ' the dialog or the stock save throws.
                    Try

                        '印刷データ取得処理
                        subプリント実行処理(gdtbMain, gdtbMain2)

                        ' With no rows, subプリント実行処理 has already shown message 15, so only the
                        ' screen reset below runs.
                        If mdecRec_Cnt > 0 Then
                            ' The print type is set before the shared dialog is shown: 1 here for
                            ' display, 2 for immediate print, 3 for PDF.
                            gintPrintType = 1
                            ' A checked first radio-box item selects the second table, which
                            ' subプリント実行処理 fills only in that case.
                            If gudtラジオボックス項目Data(1).mblnchkNm1_Chk = True Then
                                objMSG.gobjDT = gdtbMain2
                            Else
                                objMSG.gobjDT = gdtbMain
                            End If
                            objMSG.ShowDialog()
                            objMSG = Nothing

                            ' The default button is No (Button2), so pressing Enter does not save
                            ' stock.
                            ans = MessageBox.Show(strMS904, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                            If ans = System.Windows.Forms.DialogResult.Yes Then
                                '在庫保存処理
                                Call sub在庫保存処理()
                            End If

                        End If

                        '処理後　画面初期化
                        .CntFP.mcntFPintPbar(1) = 0
                        .CntFP.cntsubFP_Disp(6)

                        .CntFP.mcntFPstrMsg = "" '※
                        .CntFP.cntsubFP_Disp(5)
                    Finally
                        If gdtbMain IsNot Nothing Then gdtbMain.Dispose()
                        If gdtbMain2 IsNot Nothing Then gdtbMain2.Dispose()
                    End Try

                Case C_F即印刷 '即印字
                    '実行条件チェック処理
                    If fnc実行条件チェック() = False Then Exit Sub

                    Try

                        '印刷データ取得処理
                        subプリント実行処理(gdtbMain, gdtbMain2)

                        If mdecRec_Cnt > 0 Then
                            'プレビューデータ取得処理
                            gintPrintType = 2
                            ' This is the same table choice as the display case, written as an
                            ' inline If.
                            objMSG.gobjDT = If(gudtラジオボックス項目Data(1).mblnchkNm1_Chk, gdtbMain2, gdtbMain)
                            With gobjCommDB
                                If .FncGET_MSG(24, 24) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            ' Refresh paints message 24 before the modal dialog blocks this
                            ' thread.
                            gFrmプリント範囲.CntFP.Refresh()
                            objMSG.ShowDialog()
                            objMSG = Nothing

                            '処理終了メッセージ
                            With gobjCommDB
                                ' Message 25 is stored here but only redrawn at the
                                ' cntsubFP_Disp(5) call after the save question.
                                If .FncGET_MSG(25, 25) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With

                            ans = MessageBox.Show(strMS904, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                            If ans = System.Windows.Forms.DialogResult.Yes Then
                                '在庫保存処理
                                Call sub在庫保存処理()
                            End If
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                        End If

                    Finally
                        If gdtbMain IsNot Nothing Then gdtbMain.Dispose()
                        If gdtbMain2 IsNot Nothing Then gdtbMain2.Dispose()
                    End Try


                Case C_FＰＤＦ 'ＰＤＦ出力
                    '実行条件チェック処理
                    If fnc実行条件チェック() = False Then Exit Sub

                    Try

                        '印刷データ取得処理
                        subプリント実行処理(gdtbMain, gdtbMain2)

                        If mdecRec_Cnt > 0 Then
                            With gobjCommDB
                                If .FncGET_MSG(28, 28) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                            'ＰＤＦファイル作成・ＰＤＦ出力処理
                            intSaveDialog = subPDFFile_Out()

                            If intSaveDialog = 0 Then
                                gintPrintType = 3
                                objMSG.gobjDT = If(gudtラジオボックス項目Data(1).mblnchkNm1_Chk, gdtbMain2, gdtbMain)
                                objMSG.ShowDialog()
                                objMSG = Nothing
                            End If
                            ' The save question is asked whatever the PDF status, so a cancelled
                            ' or failed PDF still offers to save stock.
                            ans = MessageBox.Show(strMS904, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                            If ans = System.Windows.Forms.DialogResult.Yes Then
                                '在庫保存処理
                                Call sub在庫保存処理()
                            End If

                            .CntFP.mcntFPintPbar(0) = 20
                            .CntFP.mcntFPintPbar(1) = 0
                            .CntFP.cntsubFP_Disp(6)
                            .CntFP.cntsubFP_Disp(5)
                        Else
                            ' With no data, only the message is cleared; the progress bar was
                            ' already reset by subプリント実行処理.
                            .CntFP.mcntFPstrMsg = "" '※
                            .CntFP.cntsubFP_Disp(5)

                        End If
                    Finally
                        If gdtbMain IsNot Nothing Then gdtbMain.Dispose()
                        If gdtbMain2 IsNot Nothing Then gdtbMain2.Dispose()
                    End Try

                Case C_FＣＳＶ 'CSVファイル書き出し
                    '実行条件チェック処理
                    If fnc実行条件チェック() = False Then Exit Sub

                    Try

                        '印刷データ取得処理
                        subプリント実行処理(gdtbMain, gdtbMain2)

                        If mdecRec_Cnt > 0 Then
                            ' The CSV gets the same table choice as the report dialogs. The
                            ' progress bar is reset only when rows were written.
                            If gudtラジオボックス項目Data(1).mblnchkNm1_Chk = True Then
                                'ＣＳＶ書出し処理
                                ExportCsv(gdtbMain2)
                            Else
                                'ＣＳＶ書出し処理
                                ExportCsv(gdtbMain)
                            End If

                            ans = MessageBox.Show(strMS904, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                            If ans = System.Windows.Forms.DialogResult.Yes Then
                                '在庫保存処理
                                Call sub在庫保存処理()
                            End If

                            .CntFP.mcntFPintPbar(0) = 20
                            .CntFP.mcntFPintPbar(1) = 0
                            .CntFP.cntsubFP_Disp(6)
                            .CntFP.cntsubFP_Disp(5)
                        End If
                    Finally

                        If gdtbMain IsNot Nothing Then gdtbMain.Dispose()
                        If gdtbMain2 IsNot Nothing Then gdtbMain2.Dispose()

                    End Try

                Case C_F在庫集計
                    ' An input error, an empty or invalid date among them, stops the aggregation with
                    ' message 17 as it stops the outputs, before the From date is parsed.
                    If .mblnERR_On = True Then
                        If gobjCommDB.FncGET_MSG(17, 17) = True Then .CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                        .CntFP.cntsubFP_Disp(5)
                        Exit Sub
                    End If
                    Try
                        ' Aggregation skips fnc実行条件チェック and the data fetch, so only the error flag
                        ' is checked and only gdtbMain is disposed.
                        Call sub在庫集計処理(gdtbMain)

                        '処理後　画面初期化
                        .CntFP.mcntFPstrMsg = "" '※
                        .CntFP.cntsubFP_Disp(5)

                    Finally

                        If gdtbMain IsNot Nothing Then gdtbMain.Dispose()

                    End Try

            End Select
        End With
        e = 0
    End Sub
    '******************************************************************************
    '* 機能      : 実行条件チェック
    '* 戻り値    : TRUE    データ有り
    '*           : FALSE   データ無し
    '******************************************************************************
    Private Function fnc実行条件チェック() As Boolean
        ' Returns False when the form has an input error or when neither chk1_1 nor chk1_2 is
        ' ticked. Both cases show message 17. Otherwise it returns whatever fnc在庫確認処理 returns for
        ' gdtbMain.
        Dim iRet As Boolean

        iRet = True

        With gFrmプリント範囲
            If .mblnERR_On = True Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                iRet = False
                Exit Function
            ' At least one of the two checkboxes must be on; with both off there is nothing to
            ' output.
            ElseIf .chk1_1.Checked = False And .chk1_2.Checked = False Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                iRet = False
                Exit Function
            End If
        End With

        iRet = fnc在庫確認処理(gdtbMain)

        Return iRet
    End Function


    '********************************************************************************
    '機能          :PDFファイルの保存先を指定する
    '
    '返り値        :0       保存先が決まった時（ＰＤＦを書き出す）
    '               0以外     それ以外（キャンセル・使用中・エラー）
    '********************************************************************************
    Private Function subPDFFile_Out() As Integer

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し" '書出名設定
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH '書込パス設定
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF" '書出し時に取得したファイル名の最後にチェック文字がない場合自動で付ける値を設定
        ' The save dialog and the write status are handled inside gobjCommDB. Only
        ' mintCSV_Write_Status is read back.
        gobjCommDB.pfcCSV_Write_Main() 'PDF出力
        Dim intPDF_Write_Sts As Integer = gobjCommDB.mintCSV_Write_Status 'PDF出力ステータス取得


        '書出ステータス(0:書出OK 1:キャンセル 2:書出中ファイル使用中 3:書出エラー(名称文字数オーバーなど))
        If intPDF_Write_Sts = 0 Then
            'PDFファイルを書き出す時
            With gobjCommDB
                ' Status 0 shows message 29, 1 shows 22, 2 shows 23, and any other value shows 20.
                If .FncGET_MSG(29, 29) = True Then

                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        ElseIf intPDF_Write_Sts = 1 Then
            'PDFファイル書き込みがキャンセルされた時

            With gobjCommDB
                If .FncGET_MSG(22, 22) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        ElseIf intPDF_Write_Sts = 2 Then
            'PDF書き込み実行時にファイルが使用中だった時

            With gobjCommDB
                If .FncGET_MSG(23, 23) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        Else
            'PDF書き込み時に何らかのエラー

            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End If
        ' The raw write status is returned. The caller writes the PDF on 0 only; every other value
        ' (cancelled, in use, error) writes nothing.
        Return intPDF_Write_Sts
    End Function
    '******************************************************************************
    '* 機能      : 印刷データ取得
    '******************************************************************************
    Private Sub subプリント実行処理(ByRef objDT As System.Data.DataTable, ByRef objDT2 As System.Data.DataTable)
        ' Fetches the report data. On OK from the aggregation dialog, objDT receives its first
        ' table and objDT2 its second when the radio-box check is on. mdecRec_Cnt is set from the
        ' first table's row count.
        Dim objFrm集計 As mFrm集計中
        Dim iRecCntMDI As Integer
        Dim lstSQL As List(Of Oracle.DataAccess.Client.OracleCommand)

        With gFrmプリント範囲
            ' Progress index 0 is set to 5 and index 1 moves through 1, 4 and 3 around the query,
            ' each redrawn with cntsubFP_Disp(6).
            .CntFP.mcntFPintPbar(0) = 5
            .CntFP.mcntFPintPbar(1) = 1
            .CntFP.cntsubFP_Disp(6)
            With gobjCommDB
                If .FncGET_MSG(37, 37) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With
            lstSQL = fncSQL作成()
            ' The count is cleared before the dialog runs. If the dialog returns anything but OK,
            ' the count stays 0 and the no-data path below is taken.
            mdecRec_Cnt = 0
            .CntFP.mcntFPintPbar(1) = 4
            .CntFP.cntsubFP_Disp(6)
            ' The commands are passed to the dialog together with gobjCommDB, gstrIniオラクル and
            ' gstrPGMID. The tables are read back from glstDT.
            objFrm集計 = New mFrm集計中(gobjCommDB, gstrIniオラクル, gstrPGMID, lstSQL)
            If objFrm集計.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                objDT = objFrm集計.glstDT(0)
                mdecRec_Cnt = objDT.Rows.Count
                If gudtラジオボックス項目Data(1).mblnchkNm1_Chk = True Then
                    ' When the check is off, objDT2 keeps whatever it held before this call.
                    objDT2 = objFrm集計.glstDT(1)
                End If
            End If
            .CntFP.mcntFPintPbar(1) = 3
            .CntFP.cntsubFP_Disp(6)
            iRecCntMDI = 0
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)
            ' For example, OK with 0 rows, or a cancelled dialog, shows message 15 in a message
            ' box. With 12 rows, the count becomes 12 and the caller goes on to output.
            If mdecRec_Cnt = 0 Then
                With gobjCommDB
                    If .FncGET_MSG(15, 15) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                ' Focus returns to the From store box only when it is enabled.
                If .txt店舗From.Enabled = True Then
                    .txt店舗From.Focus()
                End If
                .CntFP.mcntFPintPbar(1) = 0
                .CntFP.cntsubFP_Disp(6)
            End If
        End With
    End Sub

End Class
