' Saves inventory data by building a list of Oracle commands and running them inside a modal
' dialog, reporting progress on gFrmプリント範囲's panel. Progress slot 1 is set to 1 before the run and
' reset to 0 whichever way the dialog closes.
Partial Public Class InventoryReportForm
    Inherits Form

    '------------------------------------------------------------------------------
    '機能：在庫保存処理
    '引数：なし
    '戻値：なし
    '備考：
    '------------------------------------------------------------------------------
    Private Sub sub在庫保存処理()

        '進行状況表示
        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(0) = 5
            .CntFP.mcntFPintPbar(1) = 1
            .CntFP.cntsubFP_Disp(6)
        End With

        'メッセージ取得
        With gobjCommDB
            ' The message is replaced only when FncGET_MSG returns True; otherwise mode 5 shows
            ' whatever mcntFPstrMsg already held.
            If .FncGET_MSG(37, 37) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With

        'メッセージ表示
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        '在庫データ削除SQL、在庫データ作成SQLを作成
        Dim ObjSqlListWk As List(Of Oracle.DataAccess.Client.OracleCommand) = Me.fnc在庫保存SQL作成()

        'SQL実行
        Dim gfrm在庫集計 As mFrm在庫集計 = New mFrm在庫集計(gobjCommDB, gstrIniオラクル, gstrPGMID, ObjSqlListWk)
        With gfrm在庫集計
            ' Only an OK result refocuses the store field and reports success.
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                If gFrmプリント範囲.txt店舗From.Enabled = True Then
                    gFrmプリント範囲.txt店舗From.Focus()
                End If
                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
                MsgBox("在庫データを登録しました")
            Else
                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
            End If
            ' Forms shown with ShowDialog are not disposed on close, so this call releases it.
            .Dispose()
        End With


    End Sub

End Class
