' Turns parsed lines of a definition text into the shared item, command-button and report-header
' arrays, answers the print-range form's shown, focus, radio and check callbacks, and exports an
' extracted DataTable to a CSV file. ExportCsv fills the CSV settings on gobjCommDB, calls
' pfcCSV_Write_Main, and on status 0 writes the head, title and column-title lines and then one
' line per row, each through pfcCSV_Write_Item keyed by gstrPGMID. The detail/cumulative radio
' state in gudtラジオボックス項目Data(1) decides whether department columns appear, and it is read by both
' the column-title line and every data line, so the two stay aligned. User messages are fetched by
' number with FncGET_MSG and shown through the form's CntFP control.
Imports GrapeCity.ActiveReports                                 'プレビュー用
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices

Imports Oracle.DataAccess.Client                                'Oracle用
Imports Oracle.DataAccess.Types                                 'Oracle用
Imports cls共通
Imports cls画面                                                 '画面クラス
Imports cntHaedPanel86                                          '帳票パネルUC
Imports cntFkeyPanel86                                          'ファンクションバーUC
Imports clsCommDB
Imports clsSYSTM                                                'システムクラス
Imports clsTENPO                                                '店クラス
Imports clsTANTO                                                '担当者クラス
Imports clsBUMON                                                '部門クラス
Imports clsSNAME                                                '処理名称クラス

Partial Public Class InventoryReportForm
    Inherits System.Windows.Forms.Form

    '****************************************************************************************************
    '機能      : 各項目定義変換処理
    '
    '返り値    : なし
    '
    '機能説明  : テキスト読込の内容を各項目の定義情報として格納する
    '           : ADD V1.3 2002/02/08
    '　　　　   : MOD V1.8 2002/11/15
    '　　　　   : MOD V2.2 2003/07/10
    '****************************************************************************************************
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        ' strData is one split definition line; element 0 is not read and fields 1 to 18 are
        ' mapped, so the array needs at least 19 elements or indexing throws. Any numeric field
        ' that is not a number raises an exception from CInt or CLng.
        With gudt項目Data(intI)
            '変数定義
            .mstrName = strData(1)                      '項目名称
            .mintFlag = CInt(strData(2))                '項目指定有無
            .mintKey = CInt(strData(3))                 '項目種別
            .mintPosX = CInt(strData(4))                'ボタンX軸
            .mintPosY = CInt(strData(5))                'ボタンY軸
            .mintIndex = CInt(strData(6))               'ボタンIndex軸
            .mintTabStop = CInt(strData(7))             'Tabstop
            .mintHome = CInt(strData(8))                '初期表示位置
            .mintOrder = CInt(strData(9))               '表示順序
            .mintNoteFlag = CInt(strData(10))           '項目説明有・無
            .mstrNoteContents = strData(11)             '項目説明
            ' Column 12 is parsed only for items used as condition fields (flag 1); for other
            ' items the TO-field flag is forced to 0, so column 12 may hold anything there.
            If .mintFlag = 1 Then                       '条件設定項目で使用する項目の場合
                .mintToTxtFlag = CInt(strData(12))      'TO項目作成有無
            Else
                .mintToTxtFlag = 0                      'TO項目作成無
            End If
            ' Only item 16 keeps its From/To initial values as text, with the To value trimmed.
            ' For every other index, columns 13 and 14 must parse as Long.
            If intI = 16 Then                           '項目16は初期値を文字列で保持
                .mstrInitFrom = strData(13)             '初期値From
                .mstrInitTo = Trim(strData(14))         '初期値To
            Else
                .mlngInitFrom = CLng(strData(13))       '初期値From
                .mlngInitTo = CLng(strData(14))         '初期値To
            End If
            .mintNnsMaxByte = CInt(strData(15))         'Nnsバイト数
            .mintCopyFlag = CInt(strData(16))           '複写ボタン表示指定
            .mstrMemo1 = strData(17)                    'メモ１
            .mstrMemo2 = strData(18)                    'メモ２
        End With            'gudt項目Data

    End Sub
    '****************************************************************************************************
    '機能      : 各コマンドボタン用定義変換処理
    '
    '返り値    : なし
    '
    '機能説明  : テキスト読込の内容を各項目の定義情報として格納する
    '           : ADD V1.5 2002/05/30
    '****************************************************************************************************
    Private Sub LoadCommandDefinitions(ByVal strData() As String)
        ' Declared Integer despite the prefix.
        Dim lngIdx As Integer               '配列用インデックス

        ' Walks every element, but only indexes 0 to 4 map to commands 1 to 5, since
        ' gudtCommandData is used 1-based. Extra elements are ignored, and a shorter array leaves
        ' the higher commands unchanged.
        For lngIdx = 0 To strData.GetUpperBound(0)
            Select Case lngIdx
                Case 0
                    gudtCommandData(1).mstrConnand = strData(0)                     'コマンド１

                Case 1
                    gudtCommandData(2).mstrConnand = strData(1)                     'コマンド２

                Case 2
                    gudtCommandData(3).mstrConnand = strData(2)                     'コマンド３

                Case 3
                    gudtCommandData(4).mstrConnand = strData(3)                     'コマンド４

                Case 4
                    gudtCommandData(5).mstrConnand = strData(4)                     'コマンド５

            End Select
        Next

    End Sub
    '****************************************************************************************************
    '機能      : 帳票ヘッダー項目定義変換処理
    '
    '返り値    : なし
    '
    '機能説明  : テキスト読込の内容を帳票ヘッダー項目定義情報として格納する
    '           : ADD V2.1 2007/06/26
    '****************************************************************************************************
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Element 0 is not read, and fields 1 to 30 become header names 1 to 30, so strData needs
        ' at least 31 elements.
        With gudt帳票ヘッダー項目Data(intI)
            '変数定義
            .mstrHeaderNm1 = strData(1)                      '項目名称
            .mstrHeaderNm2 = strData(2)                      '項目名称
            .mstrHeaderNm3 = strData(3)                      '項目名称
            .mstrHeaderNm4 = strData(4)                      '項目名称
            .mstrHeaderNm5 = strData(5)                      '項目名称
            .mstrHeaderNm6 = strData(6)                      '項目名称
            .mstrHeaderNm7 = strData(7)                      '項目名称
            .mstrHeaderNm8 = strData(8)                      '項目名称
            .mstrHeaderNm9 = strData(9)                      '項目名称
            .mstrHeaderNm10 = strData(10)                    '項目名称
            .mstrHeaderNm11 = strData(11)                    '項目名称
            .mstrHeaderNm12 = strData(12)                    '項目名称
            .mstrHeaderNm13 = strData(13)                    '項目名称
            .mstrHeaderNm14 = strData(14)                    '項目名称
            .mstrHeaderNm15 = strData(15)                    '項目名称
            .mstrHeaderNm16 = strData(16)                    '項目名称
            .mstrHeaderNm17 = strData(17)                    '項目名称
            .mstrHeaderNm18 = strData(18)                    '項目名称
            .mstrHeaderNm19 = strData(19)                    '項目名称
            .mstrHeaderNm20 = strData(20)                    '項目名称
            .mstrHeaderNm21 = strData(21)                    '項目名称
            .mstrHeaderNm22 = strData(22)                    '項目名称
            .mstrHeaderNm23 = strData(23)                    '項目名称
            .mstrHeaderNm24 = strData(24)                    '項目名称
            .mstrHeaderNm25 = strData(25)                    '項目名称
            .mstrHeaderNm26 = strData(26)                    '項目名称
            .mstrHeaderNm27 = strData(27)                    '項目名称
            .mstrHeaderNm28 = strData(28)                    '項目名称
            .mstrHeaderNm29 = strData(29)                    '項目名称
            .mstrHeaderNm30 = strData(30)                    '項目名称
        End With            'gudt帳票ヘッダー項目Data
    End Sub

    '****************************************************************************************************
    '機能      : プリント範囲フォーム用テキスト変更処理（無し）
    '
    '返り値    : なし
    '****************************************************************************************************
    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)
        ' No item number triggers any work here: case 0 returns at once and every other value
        ' falls through to the end.
        Select Case e
            '******************************
            '項目番号を判定
            Case 0

                Return
        End Select

    End Sub
    '****************************************************************************************************
    '機能      : プリント範囲フォームロード直後処理
    '
    '返り値    : なし
    '****************************************************************************************************
    Public Sub gFrmプリント範囲_ShownGo()

        '******************************
        'プリント範囲フォーム
        With gFrmプリント範囲
            ' The title element is set before mcntHP_Disp so that the header panel draws
            ' gHeaderTitle. Focus then starts on the store From box.
            .CntHP.mcntHP_NAME(0) = gHeaderTitle                    'タイトル
            .CntHP.mcntHP_Disp()
            .txt店舗From.Focus()
        End With

    End Sub
    '****************************************************************************************************
    '機能      : フォームロード時に表示された際の処理
    '
    '返り値    : なし
    '
    '機能説明  : 日付範囲を初期設定し、初期フォーカスを設定する
    '****************************************************************************************************
    Public Sub gFrmプリント範囲_Disp_New_Go()
        '******************************
        '開始年月日の設定
        With gobj日付管理
            ' Start and end are both set to the same starting date before the range functions run.
            ' Those functions fill mintStart月日付 and mintEnd月日付, which are read just below. Format
            ' with "0000/00/00" inserts slashes into an 8-digit integer, so 12345678 becomes
            ' "1234/56/78".
            .mintStartDate = gintSTART_Date
            .mintEndDate = gintSTART_Date
            .Fnc日付範囲取得()
            .Fnc年月範囲取得()
            gFrmプリント範囲.txt年月日From.Text = Format(.mintStart月日付, "0000/00/00")
            gFrmプリント範囲.txt年月日２From.Text = Format(.mintStart月日付, "0000/00/00")
            gFrmプリント範囲.txt年月日To.Text = Format(.mintEnd月日付, "0000/00/00")
            gFrmプリント範囲.txt年月日２To.Text = Format(.mintEnd月日付, "0000/00/00")
        End With        '日付管理

        With gFrmプリント範囲
            ' A processing-store value of 99999 selects the store-range path. There, focus goes to
            ' the store From box when item 1 is enabled (mintFlag 1), read from the print-range
            ' form's own item array. Otherwise focus goes to the date From box and free store
            ' selection runs instead. Any other store value focuses txt日付From.
            If gintIni処理店舗 = 99999 Then
                If .gudt項目Data(1).mintFlag = 1 Then
                    .txt店舗From.Focus()                  '店舗へフォーカス設定
                Else
                    .txt年月日From.Focus()                  '年月日From へフォーカス設定
                    .Sub店舗自由選択()
                End If
            Else
                .txt日付From.Focus()                    '日付へフォーカス設定
            End If
        End With
    End Sub

    '****************************************************************************************************
    '機能      : プリント範囲フォームテキストチェンジ時処理（無し）
    '
    '返り値    : なし
    '****************************************************************************************************
    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)

        '******************************
        'プリント範囲フォーム
        With gFrmプリント範囲
            ' As with the text-input handler, every item number ends with no action.
            Select Case e
                '******************************
                '項目番号を判定
                Case 0
                    Return
            End Select
        End With
    End Sub
    '****************************************************************************************************
    '機能      : プリント範囲フォームフォーカスアウトイベント処理（無し）
    '
    '返り値    : なし
    '****************************************************************************************************
    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)
        ' Guards against a lost-focus event arriving when the print-range form is not set.
        If gFrmプリント範囲 Is Nothing Then Return
        '******************************
        'プリント範囲フォーム
        With gFrmプリント範囲
            ' A pending cancel skips the per-item check. The flag is reset afterwards in either
            ' case, so it suppresses only one lost-focus event.
            If .mblnChk_Cancel = False Then
                Select Case e
                    '******************************
                    '項目番号を判定
                    Case 0
                End Select
            End If
            .mblnChk_Cancel = False
        End With
    End Sub
    '****************************************************************************************************
    '機能      : プリント範囲ラジオボタン１クリック時
    '
    '返り値    : なし
    '****************************************************************************************************
    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)

        '******************************
        'プリント範囲フォーム
        Select Case e
            '******************************
            '項目番号を判定
            Case 1
                ' Items 1 and 2 keep the two flags mutually exclusive. The detail flag
                ' (mblnchkNm1_Chk) is read by the CSV writers: when it is True, the department
                ' columns are left out of both the column-title line and every data line.
                gudtラジオボックス項目Data(1).mblnchkNm1_Chk = True       '明細
                gudtラジオボックス項目Data(1).mblnchkNm2_Chk = False      '累計

            Case 2
                gudtラジオボックス項目Data(1).mblnchkNm2_Chk = True       '累計
                gudtラジオボックス項目Data(1).mblnchkNm1_Chk = False      '明細

            Case 3
                Return

            Case 4
                Return

            Case 5
                Return

        End Select


    End Sub

    '****************************************************************************************************
    '機能      : プリント範囲ラジオボタン２クリック時
    '
    '返り値    : なし
    '****************************************************************************************************
    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)

        '******************************
        'プリント範囲フォーム
        Select Case e
            '******************************
            '項目番号を判定
            Case 1
                ' Every item number returns without work in this handler.
                Return


            Case 2
                Return


            Case 3
                Return


            Case 4
                Return


            Case 5
                Return


        End Select


    End Sub

    '****************************************************************************************************
    '機能      : プリント範囲ラジオボタン３クリック時
    '
    '返り値    : なし
    '****************************************************************************************************
    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)

        '******************************
        'プリント範囲フォーム
        Select Case e
            '******************************
            '項目番号を判定
            Case 1
                ' Every item number returns without work in this handler.
                Return

            Case 2
                Return

            Case 3
                Return

            Case 4
                Return

            Case 5
                Return

        End Select


    End Sub
    '****************************************************************************************************
    '機能      : プリント範囲チェックボタン１クリック時処理
    '
    '返り値    : なし
    '****************************************************************************************************
    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)

        '******************************
        'プリント範囲フォーム
        Select Case e
            '******************************
            '項目番号を判定
            Case 1
                ' Every item number returns without work in this handler.
                Return

            Case 2
                Return

            Case 3
                Return

            Case 4
                Return

            Case 5
                Return

        End Select


    End Sub
    '****************************************************************************************************
    '機能      : プリント範囲チェックボタン２クリック時処理
    '
    '返り値    : なし
    '****************************************************************************************************
    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)

        '******************************
        'プリント範囲フォーム
        Select Case e
            '******************************
            '項目番号を判定
            Case 1
                ' Every item number returns without work in this handler.
                Return

            Case 2
                Return

            Case 3
                Return

            Case 4
                Return

            Case 5
                Return

        End Select


    End Sub
    '****************************************************************************************************
    '機能      : プリント範囲フォームフォーカスグットイベント処理
    '
    '返り値    : なし
    '****************************************************************************************************
    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)

        ' mintBakGot_e holds the last item number that received focus. Refocusing the same item
        ' does nothing, and only a change of item is processed.
        If mintBakGot_e = e Then '同じならば抜ける
            Exit Sub
        Else
            mintBakGot_e = e
        End If

        '******************************
        'プリント範囲フォーム
        With gFrmプリント範囲
            Select Case e
                '******************************
                '項目番号を判定
                Case 105    '季節自由選択

                    ' Item 105 loads the free season selection only once. After that,
                    ' mblnkisetFree_Get stays True and later focus on 105 skips the call.
                    If mblnkisetFree_Get = False Then
                        Call .Sub季節自由選択()
                        mblnkisetFree_Get = True
                    End If
                Case Else

            End Select

        End With

    End Sub
    '****************************************************************************************************
    '機能      : ＣＳＶ書出処理
    '
    '返り値    : なし
    '
    '機能説明  : 抽出データをＣＳＶファイルへ書き出す。
    '****************************************************************************************************
    Private Sub ExportCsv(ByVal objDT As DataTable)
        Dim strFilename As String                                       '対象ファイル名
        Dim intStatus As Integer                                        '状況
        With gobjCommDB
            ' Message 26 is placed in the message control before the export. The display call
            ' below runs even if the fetch fails, and then shows whatever string the control
            ' already holds.
            If .FncGET_MSG(26, 26) = True Then                          'メッセージ取得
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1           'メッセージコントロール用文字列
            End If
        End With                                                        'DBコントロール

        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)							'DB取得後には必ずメッセージコントロールを表示すること

        With gobjCommDB

            .mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"              'CSV書き出し名称
            ' A setting of 1 reuses the path remembered from the last successful export. Any other
            ' value uses the configured default path.
            If gintIniCSV_WRITE_Last = 1 Then
                .mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast                    '処理前回選択パス
            Else
                .mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH              'CSV書き出しパス
            End If
            ' The default file name is the space-free title, an underscore, the program ID and
            ' ".csv". For example, title "在庫 表" and ID "P01" give "在庫表_P01.csv".
            .mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"   'CSVファイル名設定
            .mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"           'CSV書き出しフィルター初期値
            .mstrCSV_Write_Filter_Chk = ".CSV"                           'CSV書き出しフィルタチェック初期値
            ' pfcCSV_Write_Main sets the chosen file name and a status code on gobjCommDB. Both
            ' are read immediately after the call and decide the branch below.
            .pfcCSV_Write_Main()                                         'CSV書き出

            strFilename = .mstrCSV_Write_File_Name                  'CSVファイル名取り出し
            intStatus = .mintCSV_Write_Status                       'CSVステータスを取り込み

            ' Status 0 writes the file. Status 1 (an output file already exists) shows message 21,
            ' status 2 shows message 23, and any other status shows message 20.
            Select Case intStatus                                   '正常記入
                Case 0
                    'ヘッダータイトル作成   2007/09/15
                    If fncCSV_Write_Head() = True Then
                        If fncCSV_Write_Item(objDT) = True Then          'ファイル書き込み（本体）
                            With gobjCommDB                 'DBコントロールセット
                                If .FncGET_MSG(27, 27) = True Then          'メッセージ取得
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1           'メッセージコントロール用文字列
                                End If
                            End With                        'DBコントロール

                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            ' This inner With is the same gobjCommDB, so the path saved is the one
                            ' used for this export.
                            gstrIniCSV_WRITE_PATHLast = .mstrCSV_Write_Path  'CSV書き出しパス保持
                        End If
                    End If

                    'CSV書き出し　ステータス　ＣＳＶ出力ファイルあり
                Case 1
                    With gobjCommDB                 'DBコントロールセット
                        If .FncGET_MSG(21, 21) = True Then          'メッセージ取得
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1           'メッセージコントロール用文字列
                        End If
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5) '必ずメッセージコントロールを表示すること
                    End With
                    'CSV書き出し　ステータス　その他
                Case 2
                    With gobjCommDB                 'DBコントロールセット
                        If .FncGET_MSG(23, 23) = True Then          'メッセージ取得
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1           'メッセージコントロール用文字列
                        End If
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5) '必ずメッセージコントロールを表示すること
                    End With
                Case Else

                    With gobjCommDB                 'DBコントロールセット
                        If .FncGET_MSG(20, 20) = True Then          'メッセージ取得
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1           'メッセージコントロール用文字列
                        End If
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5) '必ずメッセージコントロールを表示すること
                    End With
            End Select

        End With                                                    'DBコントロール


    End Sub
    ''' <summary>
    ''' Writes the title line, built from the space-free title, the program ID in parentheses and
    ''' CRLF (for example "在庫表(P01)"), with False as the second argument, then calls the title
    ''' writer. On a write failure it shows message 20 and returns False, and nothing further is
    ''' written.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean
        Dim strWK As String
        strWK = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strWK) = True Then                                        'ファイル書き込み（ヘッダー）
            If fncCSV_Write_Title() = True Then
                fncCSV_Write_Head = True
            Else
                fncCSV_Write_Head = False
            End If

        Else
            With gobjCommDB                                 'エラーならばMSG表示
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Head = False
        End If
    End Function
    '****************************************************************************************************
    '機能      : ファイル書き込み処理　タイトル部
    '
    '返り値    : True<Sucsess>,False<Error>
    '
    '機能説明  :
    '　　　　   : MOD 2018/06/10
    '　　　　   : MOD 2021/08/24 Ver.1.0.0.3
    '****************************************************************************************************
    Private Function fncCSV_Write_Title() As Boolean
        ' Writes the same title(ID) line a second time, so the file starts with that line twice
        ' before the column titles. It then writes the column-title line and returns that step's
        ' result.
        Dim strWK As String = ""
        strWK = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strWK) = True Then                                        'ファイル書き込み（ヘッダー）
            If fncCSV_Write_Title_Sub() = True Then
                fncCSV_Write_Title = True
            Else
                fncCSV_Write_Title = False
            End If

        Else
            With gobjCommDB                                 'エラーならばMSG表示
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Title = False
        End If
    End Function
    ''' <summary>
    ''' Builds the column-title line in the same column order as fncCSV_Write_Item writes values,
    ''' and every caption ends with a comma. Header 1 gives store code and store name captions.
    ''' Header 2 gives the two optional department captions, then captions 3 to 23, which match the
    ''' 17 plain value columns and the 4 computed ones.
    ''' </summary>
    Private Function fncCSV_Write_Title_Sub() As Boolean
        Dim blnRec As Boolean = True                                            '実行フラグ
        Dim str作成TITLE As String = ""                                          'ＣＳＶ作成項目

        With gudt帳票ヘッダー項目Data(1)
            str作成TITLE = str作成TITLE & .mstrHeaderNm1 & "ｺｰﾄﾞ,"
            str作成TITLE = str作成TITLE & .mstrHeaderNm1 & "名称,"
        End With

        With gudt帳票ヘッダー項目Data(2)
            ' The two department captions are skipped when the detail flag is True, matching the
            ' skipped BUMON columns in each data line.
            If gudtラジオボックス項目Data(1).mblnchkNm1_Chk = False Then

                str作成TITLE = str作成TITLE & .mstrHeaderNm1 & ","
                str作成TITLE = str作成TITLE & .mstrHeaderNm2 & ","
            End If

            str作成TITLE = str作成TITLE & .mstrHeaderNm3 & ","
            str作成TITLE = str作成TITLE & .mstrHeaderNm4 & ","
            str作成TITLE = str作成TITLE & .mstrHeaderNm5 & ","
            str作成TITLE = str作成TITLE & .mstrHeaderNm6 & ","
            str作成TITLE = str作成TITLE & .mstrHeaderNm7 & ","
            str作成TITLE = str作成TITLE & .mstrHeaderNm8 & ","
            str作成TITLE = str作成TITLE & .mstrHeaderNm9 & ","
            str作成TITLE = str作成TITLE & .mstrHeaderNm10 & ","
            str作成TITLE = str作成TITLE & .mstrHeaderNm11 & ","
            str作成TITLE = str作成TITLE & .mstrHeaderNm12 & ","
            str作成TITLE = str作成TITLE & .mstrHeaderNm13 & ","
            str作成TITLE = str作成TITLE & .mstrHeaderNm14 & ","
            str作成TITLE = str作成TITLE & .mstrHeaderNm15 & ","
            str作成TITLE = str作成TITLE & .mstrHeaderNm16 & ","
            str作成TITLE = str作成TITLE & .mstrHeaderNm17 & ","
            str作成TITLE = str作成TITLE & .mstrHeaderNm18 & ","
            str作成TITLE = str作成TITLE & .mstrHeaderNm19 & ","
            str作成TITLE = str作成TITLE & .mstrHeaderNm20 & ","
            str作成TITLE = str作成TITLE & .mstrHeaderNm21 & ","
            str作成TITLE = str作成TITLE & .mstrHeaderNm22 & ","
            str作成TITLE = str作成TITLE & .mstrHeaderNm23 & ","

        End With

        ' This line is written with True, unlike the two title lines before it.
        blnRec = gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, str作成TITLE)         'True：接続状態を引き継ぐ、False：切断する

        Return blnRec                                                           '実行フラグを戻す
    End Function

    '****************************************************************************************************
    '機能      : ファイル書き込み処理　本体（帳表１）
    '
    '返り値    : True<Sucsess>,False<Error>
    '****************************************************************************************************
    Private Function fncCSV_Write_Item(ByVal objDT As DataTable) As Boolean
        ' Writes one CSV line per DataTable row, in table order. Each line holds store code and
        ' name, optional department, 17 stored amounts and 4 computed balances. On an empty table
        ' the loop never runs and the function returns True with progress maximum 0.
        Dim str作成項目 As String                                               'ＣＳＶ作成項目
        Dim blnRec As Boolean = True
        Dim lngRows As Integer                                                  'レコード件数

        ' The progress bar maximum is the row count. The current value is the 1-based row number,
        ' shown with cntsubFP_Disp(6) before each row is written.
        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = objDT.Rows.Count
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0
        For Each objROW As DataRow In objDT.Rows
            lngRows = lngRows + 1
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = lngRows
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

            str作成項目 = ""

            ' Every column read must be non-null, because CStr, CInt and CDec of DBNull raise an
            ' exception. The store name is looked up from the integer store code for each row.
            str作成項目 = str作成項目 & objROW("TENPO_CD").ToString & ","
            '店舗名このままだと出力されないので出力する---------------------------------------
            str作成項目 = str作成項目 & FncTenpo_Nm_Get(CInt(objROW("TENPO_CD"))) & ","

            If gudtラジオボックス項目Data(1).mblnchkNm1_Chk = False Then
                ' Format "0" writes the department code as a plain integer with no padding, so 7
                ' becomes "7".
                str作成項目 = str作成項目 & Format(CInt(objROW("BUMON_CD")), "0") & ","
                str作成項目 = str作成項目 & CStr(objROW("BUMON_NM")) & ","
            End If

            str作成項目 = str作成項目 & CStr(objROW("ST_SDKIN")) & ","
            str作成項目 = str作成項目 & CStr(objROW("ST_DUMIP")) & ","
            str作成項目 = str作成項目 & CStr(objROW("ST_DUMIE")) & ","
            str作成項目 = str作成項目 & CStr(objROW("SIIRE")) & ","
            str作成項目 = str作成項目 & CStr(objROW("SIIREHEN")) & ","
            str作成項目 = str作成項目 & CStr(objROW("IDOIRI")) & ","
            str作成項目 = str作成項目 & CStr(objROW("IDODE")) & ","
            str作成項目 = str作成項目 & CStr(objROW("DUMIP")) & ","
            str作成項目 = str作成項目 & CStr(objROW("KUZUSIP")) & ","
            str作成項目 = str作成項目 & CStr(objROW("DUMIE")) & ","
            str作成項目 = str作成項目 & CStr(objROW("KUZUSIE")) & ","
            str作成項目 = str作成項目 & CStr(objROW("URI")) & ","
            str作成項目 = str作成項目 & CStr(objROW("URIHEN")) & ","
            str作成項目 = str作成項目 & CStr(objROW("ARARI")) & ","
            str作成項目 = str作成項目 & CStr(objROW("ET_SDKIN")) & ","
            str作成項目 = str作成項目 & CStr(objROW("ET_DUMIP")) & ","
            ' Only this column passes through CInt first, so fractional values are rounded to an
            ' integer before output.
            str作成項目 = str作成項目 & CStr(CInt(objROW("ET_DUMIE"))) & ","

            ' The computed book balance is RIEKI_DUMIP + ST_DUMIP + DUMIP − KUZUSIP, calculated in
            ' Decimal. For example, 100 + 50 + 30 − 10 gives 170. The next line applies the same
            ' formula to the E-side columns.
            str作成項目 = str作成項目 & CStr(CDec(objROW("RIEKI_DUMIP")) + CDec(objROW("ST_DUMIP")) + CDec(objROW("DUMIP")) - CDec(objROW("KUZUSIP"))) & ","
            str作成項目 = str作成項目 & CStr(CDec(objROW("RIEKI_DUMIE")) + CDec(objROW("ST_DUMIE")) + CDec(objROW("DUMIE")) - CDec(objROW("KUZUSIE"))) & ","

            ' The difference column is the same sum minus the ending ET_DUMIP. With the values
            ' above and ET_DUMIP 120, it gives 170 − 120 = 50. The next line does the same for the
            ' E side.
            str作成項目 = str作成項目 & CStr(CDec(objROW("RIEKI_DUMIP")) + CDec(objROW("ST_DUMIP")) + CDec(objROW("DUMIP")) - CDec(objROW("KUZUSIP")) - CDec(objROW("ET_DUMIP"))) & ","
            str作成項目 = str作成項目 & CStr(CDec(objROW("RIEKI_DUMIE")) + CDec(objROW("ST_DUMIE")) + CDec(objROW("DUMIE")) - CDec(objROW("KUZUSIE")) - CDec(objROW("ET_DUMIE"))) & ","

            ' On the first failed write the function shows message 20 and returns False, leaving
            ' the lines already written. ExportCsv then skips the completion message and does not
            ' save the path.
            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, str作成項目) = True Then
            Else
                With gobjCommDB                                 'エラーならばMSG表示
                    If .FncGET_MSG(20, 20) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                Return False
            End If
        Next

        Return blnRec
    End Function
    ''' <summary>
    ''' Writes one caller-supplied string with True as the second argument. A failure shows message
    ''' 20 and returns False, and success returns True.
    ''' </summary>
    Private Function FncCSV_Write(ByVal strData As String) As Boolean

        Dim blnRec As Boolean = True

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) = True Then
        Else
            With gobjCommDB                                 'エラーならばMSG表示
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If
        Return blnRec
    End Function

End Class
