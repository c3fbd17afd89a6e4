' Builds and converts the report form's screen definition. subXML_NoFile fills the shared mXml画面定義
' object with default comma-separated rows and writes it to mstrXml画面定義_File as Shift_JIS XML.
' subXml_to_項目Data reads those rows back from the same object, splits each on commas and passes
' the fields by position to converters. The converters fill the item, checkbox, radio and
' report-header arrays at fixed slots; the printer name and the command line are then taken as
' well. mXml画面定義 must already hold every row before subXml_to_項目Data runs, because the fields are
' indexed and converted without any checks.
Option Strict Off
Option Explicit On

Imports System.Text
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Partial Public Class InventoryReportForm
    Inherits System.Windows.Forms.Form

    '=====================================================
    'XMLﾌｧｲﾙ
    '=====================================================


    '19990626
    '=========================================================
    'XMLファイル読込み処理
    '=========================================================
    Private Sub subXML_NoFile()

        ' The 名称 row gives the column headings, in order, for the item rows below.
        ' subXml_to_項目Data never converts this row. Every row starts with a Dummy field, so after
        ' Split the real fields begin at index 1. The space padding that lines the columns up is
        ' part of each stored string.
        mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        ' The title row is converted into slot 0 of gudt項目Data. Its Home column is 0999, while
        ' subXml_to_項目Data writes 14 into slot 0's mintHome before converting this row.
        mXml画面定義.Xmlタイトル = "Dummy,           ,0002,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,会計システム入力表　　　　　　             　       　   ,                  ,"
        ' In this row the InitTo column, 99999, has five significant digits, and NnsMaxByte is 5.
        ' The 仕入先, 担当者 and 得意先 rows pair their digit counts with NnsMaxByte in the same way.
        mXml画面定義.Xml店舗 = "Dummy,店舗コード*:   ,0001,003,0220,0124,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0000,000,0220,0174,0002,0001,0900,00001,0002,年月                  ,000000000,0000000000000,0000000999999,0000000007,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Dummy,日付*:     　　,0001,001,0220,0174,0000,0000,0900,00001,0002,日付                  ,000000001,0000000000000,0000088888888,0000000010,00000000,日付を設定してください。                                   ,                  ,"
        mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0224,0000,0000,0007,00001,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:         ,0000,005,0220,0224,0000,0000,0006,00001,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = "Dummy,部門*:         ,0001,006,0220,0224,0003,0001,0005,00001,0002,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0000,007,0220,0386,0000,0000,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = "Dummy,メーカー*: ,0000,008,0220,0365,0000,0000,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        '20231120 商品マスター項目追加
        mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,010,0220,0415,0000,0000,0101,00001,0000,商品　　              ,000000001,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,得意先*:     ,0000,012,0220,0554,0000,0000,0022,00001,0000,得意先　              ,000000001,0000000000000,0000000999999,0000000006,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0000,011,0220,0234,0000,0000,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0000,009,0270,0256,0000,0000,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        ' Unlike the other code rows, this row's InitFrom and InitTo are 70 and 90 rather than
        ' starting at zero, and its NnsMaxByte is 2.
        mXml画面定義.Xml委託 = "Dummy,ランク設定 :   ,0000,019,0220,0480,0000,0000,0999,00001,0001,　　                  ,000000001,0000000000070,0000000000090,0000000002,00000000,ＡＢランクの累積構成比を設定してください。　             　　　,                  ,"
        mXml画面定義.Xmlレポート = "Dummy,レポート : ,0000,015,0270,0256,0000,0000,0999,00001,0000,レポート　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レポート番号を設定してください。　０－９９９９  　　       ,                  ,"
        mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0430,0000,0000,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"
        '20231120 商品マスター項目追加
        mXml画面定義.Xml品番 = "Dummy,品番*: 　　　　,0000,021,0220,0436,0000,0000,0030,00001,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"
        ' The カラー, サイズ and シーズン rows reuse Key 021 from 品番, and the four 年月日 rows reuse Key 001
        ' from 日付. The Key column is therefore not unique across rows.
        mXml画面定義.Xmlカラー = "Dummy,カラー*: 　　,0000,021,0220,0436,0000,0000,1308,00001,0000,カラー　　            ,000000001,0000000000000,0000000000999,0000000003,00000001,カラー番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xmlサイズ = "Dummy,サイズ*: 　　,0000,021,0220,0486,0000,0000,1306,00001,0000,サイズ                ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xml季節 = "Dummy,シーズン*: 　　,0000,021,0220,0160,0000,0000,1303,00001,0000,シーズン              ,000000001,0000000000000,0000000000009,0000000001,00000001,シーズン番号を設定してください。　　　　　　　　　　　　   ,                  ,"
        ' The four 年月日 rows differ only in the NoteContents column. Each is converted into its own
        ' slot, from 20 to 23.
        mXml画面定義.Xml年月日 = "Dummy,  仕入期間*: ,0000,001,0220,0215,0000,0000,0900,00001,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,仕入対象期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日２ = "Dummy,  仕入期間*: ,0000,001,0220,0215,0000,0000,0900,00001,0002,年月日２              ,000000001,0000000000000,0000099999999,0000000008,00000000,仕入対象期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日３ = "Dummy,  仕入期間*: ,0000,001,0220,0215,0000,0000,0900,00001,0002,年月日３              ,000000001,0000000000000,0000099999999,0000000008,00000000,仕入対象期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日４ = "Dummy,  仕入期間*: ,0000,001,0220,0215,0000,0000,0900,00001,0002,年月日４              ,000000001,0000000000000,0000099999999,0000000008,00000000,仕入対象期間を設定してください。                                 ,                  ,"
        ' Checkbox row layout: flag, group-box caption, X, Y, width and height, then eight groups
        ' of flag, X, Y and caption. That makes 39 fields counting Dummy, plus an empty element
        ' from the trailing comma. A group flag of 2 marks that box as pre-checked.
        mXml画面定義.Xmlチェック1 = "Dummy,0,プリント店舗,220,410,590,062,2,152,024,個別店舗,2,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6            ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlチェック2 = "Dummy,0,０を印字する,220,500,590,062,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7,0,588,014,box8,"
        ' The radio rows begin with a full-width space before Dummy. This has no effect, because
        ' index 0 is never read.
        mXml画面定義.Xmlラジオ1 = "　Dummy,1,プリント明細,220,480,590,062,2,152,024,店舗別  ,1,388,024,部門別  ,0,388,024,月　次  ,0,060,160,４半期  ,0,060,200,年　次  ,0,060,240,期間指定        ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlラジオ2 = "　Dummy,0,期間指定    ,030,114,220,300,1,060,040,日 次   ,1,060,080,週      ,1,060,120,月　次  ,1,060,160,４半期  ,1,060,200,年　次  ,1,060,240,期間指定        ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlラジオ3 = "　Dummy,0,月範囲      ,220,480,590,062,1,152,024,カレンダー,2,388,024,締日単位,0,040,080,仕入数  ,0,040,105,仕入額  ,0,040,130,在庫数　,0,040,155,在庫額　        ,0,040,180,粗利益率,0,040,205,粗利益額,"

        ' From index 1 on, the header rows hold column captions. Consecutive commas give empty
        ' strings, not missing elements.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,店舗,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,日付,曜,件数,売上合計,入金合計,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        ' The printer name defaults to empty. subXml_to_項目Data copies it unchanged into
        ' gstrPrinterNm.
        mXml画面定義.Xmlプリンター = ""


        '2009/11/21
        '引数1：書込み先
        Dim st As IO.StreamWriter
        ' Passing False makes the writer overwrite any existing file instead of appending to it.
        st = New IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        serializer.Serialize(st, mXml画面定義)
        st.Close()
    End Sub

    '19990626
    '=========================================================
    '各項目定義 Xml から 構造体へ Data変換処理
    '=========================================================
    Private Sub subXml_to_項目Data()
        'Commandラインは別で行う
        Dim strWork() As String

        ' This is assigned before slot 0 is converted from the title row below.
        gudt項目Data(0).mintHome = 14

        ' The array slot is decided by the constant in each call, not by where the row sits in the
        ' XML. A new item row needs its own Split and a call with an unused slot number.
        strWork = Split(mXml画面定義.Xmlタイトル, ",")
        sub各項目定義変換処理(strWork, 0)
        strWork = Split(mXml画面定義.Xml店舗, ",")
        sub各項目定義変換処理(strWork, 1)
        strWork = Split(mXml画面定義.Xml年月, ",")
        sub各項目定義変換処理(strWork, 2)
        strWork = Split(mXml画面定義.Xml日付, ",")
        sub各項目定義変換処理(strWork, 3)
        strWork = Split(mXml画面定義.Xml大分類, ",")
        sub各項目定義変換処理(strWork, 4)
        strWork = Split(mXml画面定義.Xml分類, ",")
        sub各項目定義変換処理(strWork, 5)
        strWork = Split(mXml画面定義.Xml部門, ",")
        sub各項目定義変換処理(strWork, 6)
        strWork = Split(mXml画面定義.Xml仕入先, ",")
        sub各項目定義変換処理(strWork, 7)
        strWork = Split(mXml画面定義.Xmlメーカー, ",")
        sub各項目定義変換処理(strWork, 8)
        strWork = Split(mXml画面定義.Xml商品, ",")
        sub各項目定義変換処理(strWork, 9)
        strWork = Split(mXml画面定義.Xml得意先, ",")
        sub各項目定義変換処理(strWork, 10)
        strWork = Split(mXml画面定義.Xml担当者, ",")
        sub各項目定義変換処理(strWork, 11)
        strWork = Split(mXml画面定義.Xmlクラス, ",")
        sub各項目定義変換処理(strWork, 12)
        strWork = Split(mXml画面定義.Xml委託, ",")
        sub各項目定義変換処理(strWork, 13)
        strWork = Split(mXml画面定義.Xmlレポート, ",")
        sub各項目定義変換処理(strWork, 14)
        strWork = Split(mXml画面定義.Xmlレジ, ",")
        sub各項目定義変換処理(strWork, 15)
        strWork = Split(mXml画面定義.Xml品番, ",")
        sub各項目定義変換処理(strWork, 16)
        strWork = Split(mXml画面定義.Xmlカラー, ",")
        sub各項目定義変換処理(strWork, 17)
        strWork = Split(mXml画面定義.Xmlサイズ, ",")
        sub各項目定義変換処理(strWork, 18)
        strWork = Split(mXml画面定義.Xml季節, ",")
        sub各項目定義変換処理(strWork, 19)
        strWork = Split(mXml画面定義.Xml年月日, ",")
        sub各項目定義変換処理(strWork, 20)
        strWork = Split(mXml画面定義.Xml年月日２, ",")
        sub各項目定義変換処理(strWork, 21)
        strWork = Split(mXml画面定義.Xml年月日３, ",")
        sub各項目定義変換処理(strWork, 22)
        strWork = Split(mXml画面定義.Xml年月日４, ",")
        sub各項目定義変換処理(strWork, 23)


        'ReportHead表
        strWork = Split(mXml画面定義.Xmlチェック1, ",")
        ' Checkbox and radio groups are stored from slot 1. This method never touches slot 0 of
        ' either array.
        subチェックボックス定義変換処理(strWork, 1)
        strWork = Split(mXml画面定義.Xmlチェック2, ",")
        subチェックボックス定義変換処理(strWork, 2)

        strWork = Split(mXml画面定義.Xmlラジオ1, ",")
        ' Radio groups 1 to 3 go through the same positional layout as the checkboxes, but with
        ' single-selection handling.
        subラジオボックス定義変換処理(strWork, 1)
        strWork = Split(mXml画面定義.Xmlラジオ2, ",")
        subラジオボックス定義変換処理(strWork, 2)
        strWork = Split(mXml画面定義.Xmlラジオ3, ",")
        subラジオボックス定義変換処理(strWork, 3)
        'パラメータからxmlにてラベル変換
        strWork = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        ' Header rows A to D go to header slots 1 to 4, in that order.
        sub帳票ヘッダー項目定義変換処理(strWork, 1)
        strWork = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        sub帳票ヘッダー項目定義変換処理(strWork, 2)
        strWork = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        sub帳票ヘッダー項目定義変換処理(strWork, 3)
        strWork = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        sub帳票ヘッダー項目定義変換処理(strWork, 4)

        'プリンター名Label
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' The command line is split on commas just like the XML rows, and is handled only after
        ' every XML-derived array has been filled.
        strWork = Split(mstrCommand, ",")
        LoadCommandDefinitions(strWork)

    End Sub
    ''' <summary>
    ''' Copies one checkbox row into gudtチェックボックス項目Data(intI) by fixed index. strData needs at least
    ''' 39 elements, or an index error is thrown. CInt throws on a blank or non-numeric position
    ''' field, which stops the conversion of that row partway through. mstrGbxNm keeps its padding,
    ''' while the eight captions are trimmed.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudtチェックボックス項目Data(intI)

            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)
            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))
            .mintSizeWidth = CInt(strData(5))
            .mintSizeHeight = CInt(strData(6))

            ' Each group's flag column is stored as read. Whether the box starts checked is worked
            ' out separately below, from the same column.
            .mblnchkNm1Flag = strData(7)
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            .mstrchkNm1 = Trim(strData(10))
            .mblnchkNm2Flag = strData(11)
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = Trim(strData(14))
            .mblnchkNm3Flag = strData(15)
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = Trim(strData(18))
            .mblnchkNm4Flag = strData(19)
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = Trim(strData(22))
            .mblnchkNm5Flag = strData(23)
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = Trim(strData(26))
            .mblnchkNm6Flag = strData(27)
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = Trim(strData(30))
            .mblnchkNm7Flag = strData(31)
            .mintchkNm7_X = CInt(strData(32))
            .mintchkNm7_Y = CInt(strData(33))
            .mstrchkNm7 = Trim(strData(34))
            .mblnchkNm8Flag = strData(35)
            .mintchkNm8_X = CInt(strData(36))
            .mintchkNm8_Y = CInt(strData(37))
            .mstrchkNm8 = Trim(strData(38))

            ' Each of the eight boxes is tested on its own, so any number can start checked. In
            ' the チェック1 row, fields 7 and 11 are both 2, so boxes 1 and 2 are set. In チェック2, field
            ' 7 is 1 and field 11 is 0, so none are set. These tests only ever set True, so a True
            ' left from an earlier call is never cleared.
            If CInt(strData(7)) = 2 Then
                .mblnchkNm1_Chk = True
            End If
            If CInt(strData(11)) = 2 Then
                .mblnchkNm2_Chk = True
            End If
            If CInt(strData(15)) = 2 Then
                .mblnchkNm3_Chk = True
            End If
            If CInt(strData(19)) = 2 Then
                .mblnchkNm4_Chk = True
            End If
            If CInt(strData(23)) = 2 Then
                .mblnchkNm5_Chk = True
            End If
            If CInt(strData(27)) = 2 Then
                .mblnchkNm6_Chk = True
            End If
            If CInt(strData(31)) = 2 Then
                .mblnchkNm7_Chk = True
            End If
            If CInt(strData(35)) = 2 Then
                .mblnchkNm8_Chk = True
            End If

        End With
    End Sub

    ''' <summary>
    ''' Copies one radio row into gudtラジオボックス項目Data(intI), using the same 39-field layout and the
    ''' same CInt failure cases as the checkbox converter.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudtラジオボックス項目Data(intI)

            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)
            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))
            .mintSizeWidth = CInt(strData(5))
            .mintSizeHeight = CInt(strData(6))

            ' The flag is stored as read, just as for checkboxes. It also decides below which
            ' single button starts selected.
            .mblnchkNm1Flag = strData(7)
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            .mstrchkNm1 = Trim(strData(10))
            .mblnchkNm2Flag = strData(11)
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = Trim(strData(14))
            .mblnchkNm3Flag = strData(15)
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = Trim(strData(18))
            .mblnchkNm4Flag = strData(19)
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = Trim(strData(22))
            .mblnchkNm5Flag = strData(23)
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = Trim(strData(26))
            .mblnchkNm6Flag = strData(27)
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = Trim(strData(30))
            .mblnchkNm7Flag = strData(31)
            .mintchkNm7_X = CInt(strData(32))
            .mintchkNm7_Y = CInt(strData(33))
            .mstrchkNm7 = Trim(strData(34))
            .mblnchkNm8Flag = strData(35)
            .mintchkNm8_X = CInt(strData(36))
            .mintchkNm8_Y = CInt(strData(37))
            .mstrchkNm8 = Trim(strData(38))

            ' The ElseIf chain marks only the first group whose flag is 2, so no more than one
            ' button per group starts selected. In ラジオ3, field 7 is 1 and field 11 is 2, so button
            ' 2 is marked. In ラジオ2 every flag is 1, so nothing is marked here. Earlier True values
            ' are never reset.
            If CInt(strData(7)) = 2 Then
                .mblnchkNm1_Chk = True
            ElseIf CInt(strData(11)) = 2 Then
                .mblnchkNm2_Chk = True
            ElseIf CInt(strData(15)) = 2 Then
                .mblnchkNm3_Chk = True
            ElseIf CInt(strData(19)) = 2 Then
                .mblnchkNm4_Chk = True
            ElseIf CInt(strData(23)) = 2 Then
                .mblnchkNm5_Chk = True
            ElseIf CInt(strData(27)) = 2 Then
                .mblnchkNm6_Chk = True
            ElseIf CInt(strData(31)) = 2 Then
                .mblnchkNm7_Chk = True
            ElseIf CInt(strData(35)) = 2 Then
                .mblnchkNm8_Chk = True
            End If

        End With
    End Sub


End Class
