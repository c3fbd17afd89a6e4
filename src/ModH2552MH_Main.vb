' Holds the state that every form of the H2552MH program shares: settings values, search and print
' flags, running totals, report header and item tables, shared service objects, display colors and
' cached master DataTables. The numbered constants tie each search item code to a pair of control
' numbers, so item n has its From label at 2n−1 and its To text at 2n. Three lookup functions turn
' a code into a display name with a primary-key Find on a DataTable. They return an empty string
' when no row matches. The store and department lookups read tables held by the gFrmプリント範囲
' instance, not this module's own gdtbTenpo and gdtbBumon.
Option Strict On

Imports System.Windows.Forms
Imports Oracle.DataAccess.Client
Imports Frmプリント範囲.mFrmプリント範囲
Imports GrapeCity.ActiveReports.Export

Module ModH2552MH_Main


    ''' <summary>
    ''' None of these settings fields has an initializer, so each keeps its type default (0, False
    ''' or Nothing) until other code assigns it.
    ''' </summary>
    Public gintIni会社 As Integer                   'ＩＮＩファイル 会社コード
    Public gintIni店舗 As Integer                   '         〃   自店舗コード
    Public gstrIni名称 As String                    '         〃   自店舗名称
    Public gintIni端末 As Integer                   '         〃   端末区分
    Public gstrIni端末名称 As String                '         〃   端末名称
    Public glngIni担当者 As Long                    '         〃   担当者コード
    Public gintInt複数起動 As Integer               '         〃   複数起動の可否( 1:可 0:不可 )
    Public gstrIniオラクル As String                '         〃   オラクル接続情報
    Public gstrIniCSV_READ_PATH As String           '         〃   ＣＳＶファイル読込ﾊﾟｽ
    Public gstrIniCSV_READ_PATHLast As String       '         〃   ＣＳＶファイル読込ﾊﾟｽ(Last)
    Public gintIniCSV_READ_Last As Integer          '         〃   ＣＳＶファイル読込Length
    Public gstrIniCSV_WRITE_PATH As String          '         〃   ＣＳＶファイル書込ﾊﾟｽ
    Public gstrIniCSV_WRITE_PATHLast As String      '         〃   ＣＳＶファイル書込ﾊﾟｽ(Last)
    Public gintIniCSV_WRITE_Last As Integer         '         〃   ＣＳＶファイル書込Length
    Public gstrIniEXCEL_PATH As String              '         〃   ＥＸＣＥＬファイル書込ﾊﾟｽ
    Public gstrIniPDF_PATH As String                '         〃   ＰＤＦファイル書込ﾊﾟｽ
    Public gstrIniLOG_PATH As String                '         〃   ログファイルパス
    Public gstrIniLOG As String                     '         〃   ログ取得(0:なし 1:あり)
    Public gintIni端末Level As Integer              '         〃   端末Level
    Public gintIni担当Level As Integer              '         〃   担当Level
    Public gintIniメンテMode As Integer             '         〃   メンテMode
    Public gblnIni実行chk As Boolean                '         〃   実行マーク(1:ON, 0:OFF)
    Public gintIniSuperPassWord As Integer          '         〃   スーパー暗証番号

    Public gintIniPrintNo As Integer                '         〃   プリンタ種別（区分：1）
    Public gintIni検索 As Integer                   '         〃   検索種別
    Public gintIni処理店舗 As Integer               '         〃   処理店舗
    Public gstrIniプリンター As String              '         〃   プリンター
    Public gintIni週開始曜日 As Integer             '         〃   週開始曜日
    Public gintIniTotalPage As Integer              '         〃   集計単位で改ページするかしないか
    Public gintIni下代表示 As Integer

    Public gstrAPL_PATH As String

    Public gintSTART_Date As Integer                'メニュー起動時の日付
    Public gintSTART_Time As Integer                'メニュー起動時の時間


    Public gint期首 As Integer
    Public gint締日 As Integer

    '============================================================================
    '  印字開始座標
    '============================================================================
    Public gintPrintType As Integer
    Public gblnItemTenpo As Boolean                 '選択項目に店舗コードを含む, True:あり False:なし
    Public gblnAllTenpo As Boolean                  'すべてのデータにて店舗が一店舗の場合にＴ

    Public gItemData As UriData

    Public gstrTENPO As String
    Public gstrKISETU As String
    Public GstrSSDate As String
    Public gHeaderTitle As String
    Public gintRbnFlag As Integer
    Public gstrPrinterNm As String
    Public gHandle As IntPtr
    Public gintRbn1_Type As Integer
    Public gintRbn2_Type As Integer
    Public gintRbn3_Type As Integer
    Public gintRbnFlag1 As Integer
    Public gintRbnFlag2 As Integer
    Public gintRbnFlag3 As Integer
    Public gintRbnFlag4 As Integer
    Public gintRbnFlag5 As Integer
    Public gintRbnFlag6 As Integer
    Public gintRbnFlag7 As Integer
    Public gintRbnFlag8 As Integer
    Public gintChkFlag1 As Integer
    Public gintChkFlag2 As Integer
    Public gintChkFlag3 As Integer
    Public gintChkFlag4 As Integer
    Public gintChkFlag5 As Integer
    Public gintChkFlag6 As Integer
    Public gintChkFlag7 As Integer
    Public gintChkFlag8 As Integer
    Public mblnFromTo As Boolean                            '検索項目にFromTo項目があります.TRUE:FromTo関数を呼ぶ。False:FromTo項目なし


    '検索項目の定数
    Public Structure FromToData
        Dim strName As String                               'FromToの項目名称
        Dim strFrom As String                               'From項目のDB項目名称(Sqlに使用)
        Dim strTo As String                                 'To項目のDB項目名称(Sqlに使用)
        Dim intToFlag As Integer                            'To入力可能の場合:=1 Toキー入力不可の場合:=0

    End Structure
    '検索項目の定数
    Public Structure UriData
        Dim intTenpo As Integer                             '売上データの店舗
        Dim intDate As Integer                              '売上日付

    End Structure
    ''' <summary>
    ''' Thirty separate header name strings rather than an array, so code reaches each slot by field
    ''' name. gudt帳票ヘッダー項目Data holds one of these records per C_ヘッダー constant.
    ''' </summary>
    Public Structure 帳票ヘッダー項目
        Public mstrHeaderNm1 As String
        Public mstrHeaderNm2 As String
        Public mstrHeaderNm3 As String
        Public mstrHeaderNm4 As String
        Public mstrHeaderNm5 As String
        Public mstrHeaderNm6 As String
        Public mstrHeaderNm7 As String
        Public mstrHeaderNm8 As String
        Public mstrHeaderNm9 As String
        Public mstrHeaderNm10 As String

        Public mstrHeaderNm11 As String             '追加1999/08/18
        Public mstrHeaderNm12 As String             '追加1999/08/18
        Public mstrHeaderNm13 As String             '追加1999/08/18
        Public mstrHeaderNm14 As String             '追加1999/08/18
        Public mstrHeaderNm15 As String             '追加1999/08/18
        Public mstrHeaderNm16 As String             '追加1999/08/18
        Public mstrHeaderNm17 As String             '追加1999/08/18
        Public mstrHeaderNm18 As String             '追加1999/08/18
        Public mstrHeaderNm19 As String             '追加1999/08/18
        Public mstrHeaderNm20 As String             '追加1999/08/18

        Public mstrHeaderNm21 As String             '追加1999/08/18
        Public mstrHeaderNm22 As String             '追加1999/08/18
        Public mstrHeaderNm23 As String             '追加1999/08/18
        Public mstrHeaderNm24 As String             '追加1999/08/18
        Public mstrHeaderNm25 As String             '追加1999/08/18
        Public mstrHeaderNm26 As String             '追加1999/08/18
        Public mstrHeaderNm27 As String
        Public mstrHeaderNm28 As String
        Public mstrHeaderNm29 As String             '追加1999/08/18
        Public mstrHeaderNm30 As String             '追加1999/08/18

    End Structure


    'COMMANDボタンの定数
    Public Const C_F終了 As Integer = 1
    Public Const C_F中止 As Integer = 3
    Public Const C_F印刷 As Integer = 5
    Public Const C_F即印刷 As Integer = 6
    Public Const C_FＰＤＦ As Integer = 7
    Public Const C_FＣＳＶ As Integer = 8
    Public Const C_F実行 As Integer = 12
    Public Const C_F担当 As Integer = 13
    Public Const C_F設定 As Integer = 17

    ''' <summary>
    ''' Takes the value 9, which no other command constant in this group uses, so it stays
    ''' distinguishable from the other buttons.
    ''' </summary>
    Public Const C_F在庫集計 As Integer = 9

    ''' <summary>
    ''' Item codes run 1 to 23 without gaps, which fits the index range 0 to 23 of gudt項目Data.
    ''' </summary>
    Public Const C_店舗 As Integer = 1
    Public Const C_年月 As Integer = 2
    Public Const C_日付 As Integer = 3
    Public Const C_大分 As Integer = 4
    Public Const C_分類 As Integer = 5
    Public Const C_部門 As Integer = 6
    Public Const C_仕入先 As Integer = 7
    Public Const C_メーカー As Integer = 8
    Public Const C_商品 As Integer = 9
    Public Const C_得意先 As Integer = 10
    Public Const C_担当者 As Integer = 11
    ''' <summary>
    ''' Lies outside the 1 to 23 range of the other item codes and has no From or To control number.
    ''' </summary>
    Public Const C_担当者変更 As Integer = 91

    Public Const C_クラス As Integer = 12
    Public Const C_委託 As Integer = 13
    Public Const C_レポート As Integer = 14         '在庫集計表専用
    Public Const C_レジ As Integer = 15            '部門別売上分析Ｋ専用
    Public Const C_品番 As Integer = 16
    Public Const C_カラー As Integer = 17
    Public Const C_サイズ As Integer = 18
    Public Const C_季節 As Integer = 19

    Public Const C_年月日 As Integer = 20
    Public Const C_年月日２ As Integer = 21
    Public Const C_年月日３ As Integer = 22     '2024/03/29 ADD START
    Public Const C_年月日４ As Integer = 23     '2024/03/29 ADD END

    'Fromラベルの番号の定数
    Public Const C_店舗F As Integer = 1
    ''' <summary>
    ''' From label numbers follow 2n−1 for item code n. For example, 年月 is 2, so its From label is
    ''' 3, and the series continues unbroken up to 年月日４ (23 → 45).
    ''' </summary>
    Public Const C_年月F As Integer = 3
    Public Const C_日付F As Integer = 5
    Public Const C_大分F As Integer = 7
    Public Const C_分類F As Integer = 9
    Public Const C_部門F As Integer = 11
    Public Const C_仕入先F As Integer = 13
    Public Const C_メーカーF As Integer = 15
    Public Const C_商品F As Integer = 17
    Public Const C_得意先F As Integer = 19

    '2015/03/20 Start
    Public Const C_担当者F As Integer = 21
    '2015/03/20 End

    Public Const C_クラスF As Integer = 23
    Public Const C_委託F As Integer = 25
    Public Const C_レポートF As Integer = 27        '在庫集計表専用
    Public Const C_レジF As Integer = 29         '部門別売上分析Ｋ専用
    Public Const C_品番F As Integer = 31
    Public Const C_カラーF As Integer = 33
    Public Const C_サイズF As Integer = 35
    Public Const C_季節F As Integer = 37
    Public Const C_年月日F As Integer = 39
    Public Const C_年月日２F As Integer = 41

    Public Const C_年月日３F As Integer = 43    '2024/03/29 ADD START
    Public Const C_年月日４F As Integer = 45    '2024/03/29 ADD END

    'Toテキストの番号の定数
    Public Const C_店舗T As Integer = 2
    ''' <summary>
    ''' To text numbers are the From number plus one, that is 2n. 店舗T is 2 and 年月日４T is 46, so any
    ''' new item needs a matching entry in both series.
    ''' </summary>
    Public Const C_年月T As Integer = 4
    Public Const C_日付T As Integer = 6
    Public Const C_大分T As Integer = 8
    Public Const C_分類T As Integer = 10
    Public Const C_部門T As Integer = 12
    Public Const C_仕入先T As Integer = 14
    Public Const C_メーカーT As Integer = 16
    Public Const C_商品T As Integer = 18
    Public Const C_得意先T As Integer = 20

    Public Const C_担当者T As Integer = 22

    Public Const C_クラスT As Integer = 24
    Public Const C_委託T As Integer = 26
    Public Const C_レポートT As Integer = 28        '在庫集計表専用
    Public Const C_レジT As Integer = 30               '部門別売上分析Ｋ専用
    Public Const C_品番T As Integer = 32
    Public Const C_カラーT As Integer = 34
    Public Const C_サイズT As Integer = 36
    Public Const C_季節T As Integer = 38
    Public Const C_年月日T As Integer = 40
    Public Const C_年月日２T As Integer = 42

    Public Const C_年月日３T As Integer = 44    '2024/03/29 ADD START
    Public Const C_年月日４T As Integer = 46    '2024/03/29 ADD END

    ''' <summary>
    ''' Check box and radio indexes start at 1 and stop at the upper bounds of gudtチェックボックス項目Data(2)
    ''' and gudtラジオボックス項目Data(3), so slot 0 of each array is never addressed by these constants.
    ''' </summary>
    Public Const C_チェック1 As Integer = 1
    Public Const C_チェック2 As Integer = 2

    Public Const C_ラジオ1 As Integer = 1
    Public Const C_ラジオ2 As Integer = 2
    Public Const C_ラジオ3 As Integer = 3       '2024/03/29 ADD

    '帳票ﾍｯﾀﾞｰ項目の定数
    Public Const C_ヘッダー1 As Integer = 1
    Public Const C_ヘッダー2 As Integer = 2
    Public Const C_ヘッダー3 As Integer = 3
    Public Const C_ヘッダー4 As Integer = 4

    Public Const C_基本 As Integer = 0
    Public Const C_バラ As Integer = 1
    Public gint処理タイプ As Integer

    Public gdecTS_Kosu As Decimal
    Public gdecTS_Dkei As Decimal
    Public gdecTS_Ukei As Decimal
    Public gdecTU_Kosu As Decimal
    Public gdecTU_Dkei As Decimal
    Public gdecTU_URkei As Decimal
    Public gdecTZ_Kosu As Decimal
    Public gdecTZ_Dkei As Decimal
    Public gdecTZ_Ukei As Decimal
    Public gdecTA_kin As Decimal
    Public gdecTA_ritu As Decimal

    Public gstrNameT As String
    Public gstrNameY As String

    Public gintRank_A As Integer
    Public gintRank_B As Integer

    ''' <summary>
    ''' Parallel arrays of 17 elements each (indexes 0 to 16), so an index that is valid for the
    ''' counters is also valid for the flags.
    ''' </summary>
    Public gintZone_Count(16) As Integer
    Public gblnZone_Flag(16) As Boolean

    ''' <summary>
    ''' Each array has 7 elements, indexes 0 to 6, because a VB array declaration gives the upper
    ''' bound, not the length.
    ''' </summary>
    Public gdecUkeiS(6) As Decimal
    Public gdecSoriS(6) As Decimal
    Public gdecUkeiT As Decimal
    Public gdecSoriT As Decimal
    Public gstrName As String = "NNS_MATE"    'パスワード判別に使用
    Public gstrVER As String = ""               'パスワード判別に使用
    Public gstrPGMID As String = "H2552MH"

    ''' <summary>
    ''' A single connection object is created when the module is first used. Nothing here opens it,
    ''' so any code that uses it must open it first.
    ''' </summary>
    Public mcnnMate As New Oracle.DataAccess.Client.OracleConnection

    ''' <summary>
    ''' Has no initializer and stays Nothing until assigned, so readers must check it before
    ''' enumerating.
    ''' </summary>
    Public TenderList As IList(Of clsSNAME.mclsSNAME.Data)

    ''' <summary>
    ''' These service objects are created once, on first access to the module, and shared by every
    ''' form, so state held in one of them is seen by all callers.
    ''' </summary>
    Public gobjCommDB As New clsCommDB.mclsCommDB       'データベースオブジェクト
    Public gobjTenpo As New clsTENPO.mclsTENPO
    Public gobjBumon As New clsBUMON.mclsBUMON
    Public gobjSystm As New clsSYSTM.mclsSYSTM          'ＳＹＳＴＭテーブル
    Public gobjTanto As New clsTANTO.mclsTANTO          '２０１５／０３／１３追加
    Public gobjSName As New clsSNAME.mclsSNAME          '２０１５／０３／１２追加
    Public gobjPassWord As New cls共通.mFrmPassWord     'パスワード変更

    ''' <summary>
    ''' gobj日付管理 and g日付管理 are two separate instances of the same class, so a value set on one is
    ''' not visible through the other.
    ''' </summary>
    Public gobj日付管理 As New cls共通.mCls日付管理   '２０１５／０３／１０追加

    Public gFrmMs_Get As New frmMASTER_GET.mfrmMASTER_GET    '２０１５／０３／１７追加
    ''' <summary>
    ''' The store and department name lookups below search this instance's gdtbTenpo and gdtbBumon
    ''' tables. Those are the tables that must be filled and keyed, not the module's own copies.
    ''' </summary>
    Public gFrmプリント範囲 As New Frmプリント範囲.mFrmプリント範囲
    Public gobj画面 As New cls画面.mcls画面

    '再表示、即印刷時の色変更
    Public gcolF表示 As Color = Color.FromArgb(40, 255, 40)
    Public gcolF即印字 As Color = Color.FromArgb(255, 130, 0)
    Public gcolFＰＤＦ As Color = Color.FromArgb(255, 0, 130)
    Public gcolFＣＳＶ As Color = Color.FromArgb(0, 130, 255)

    Public gcolB表示 As Color = Color.FromArgb(190, 255, 190)
    Public gcolB即印字 As Color = Color.FromArgb(255, 255, 190)
    Public gcolBＰＤＦ As Color = Color.FromArgb(255, 190, 255)
    Public gcolBＣＳＶ As Color = Color.FromArgb(190, 255, 255)


    ''' <summary>
    ''' FncSname_Nm_Get needs this table to have a two-column primary key in the order main, sub.
    ''' DataTable.Rows.Find throws if no primary key is set.
    ''' </summary>
    Public gdtbSName_Sub As New DataTable

    Public gdtbMain As New DataTable                        'データテーブル
    Public gdtbMain2 As New DataTable                       'データテーブル
    Public gcntFP As New cntFkeyPanel.cntFkeyPanel          'Ｆキーパネルオブジェクト

    Public gdtbTenpo As New DataTable                       'データテーブル
    Public gdtbDbnri As New DataTable                       'データテーブル
    Public gdtbBunri As New DataTable                       'データテーブル
    Public gdtbBumon As New DataTable                       'データテーブル
    Public gdtbSiire As New DataTable                       'データテーブル
    Public gdtbMaker As New DataTable                       'データテーブル
    Public gdtbTanto As New DataTable                       'データテーブル ２０１５／０３／１３追加

    Public gdtbSyohn As New DataTable                       'データテーブル
    Public gdtbKmf As New DataTable                         'データテーブル
    Public gdtbClass As New DataTable                       'データテーブル


    ''' <summary>
    ''' The number in each declaration is the upper index. gudt帳票ヘッダー項目Data(4) holds 5 entries (0 to
    ''' 4), enough for C_ヘッダー1 to C_ヘッダー4.
    ''' </summary>
    Public gudtCommandData(5) As Command項目
    Public gudt帳票ヘッダー項目Data(4) As 帳票ヘッダー項目
    Public gudtチェックボックス項目Data(2) As チェックボックス項目
    Public gudtラジオボックス項目Data(3) As チェックボックス項目
    Public gudt項目Data(23) As 項目

    Public g日付管理 As New cls共通.mCls日付管理


    '２０１５／０３／１２追加
    Public Function FncTenpo_Nm_Get(ByVal intCd As Integer) As String

        ' Finds the store name for intCd. The target table's primary key must be a single column
        ' whose values can equal intCd; a missing key makes Find throw.
        Dim rowData As DataRow
        Dim FindData(0) As Object
        Dim strName As String = ""

        FindData(0) = intCd
        rowData = gFrmプリント範囲.gdtbTenpo.Rows.Find(FindData)
        If rowData Is Nothing Then
            strName = ""
        Else
            strName = rowData.Item("NM").ToString
        End If

        ' An unknown code gives an empty string rather than Nothing, so callers can print the
        ' result directly.
        FncTenpo_Nm_Get = strName
    End Function
    '２０１５／０３／１２追加
    Public Function FncBumon_Nm_Get(ByVal intCd As Integer) As String

        Dim rowData As DataRow
        Dim FindData(0) As Object
        Dim strName As String = ""

        FindData(0) = intCd
        ' Works like the store lookup, but against the department table of gFrmプリント範囲, and returns
        ' "" when no row matches.
        rowData = gFrmプリント範囲.gdtbBumon.Rows.Find(FindData)
        If rowData Is Nothing Then
            strName = ""
        Else
            strName = rowData.Item("NM").ToString
        End If

        FncBumon_Nm_Get = strName
    End Function

    Public Function FncSname_Nm_Get(ByVal intMain As Integer, ByVal intSub As Integer) As String

        Dim rowData As DataRow
        Dim FindData(1) As Object
        Dim strName As String = ""

        ' The order of the values in FindData must match the order of the table's key columns. For
        ' example, intMain=3 and intSub=5 finds the row keyed (3, 5).
        FindData(0) = intMain
        FindData(1) = intSub

        rowData = gdtbSName_Sub.Rows.Find(FindData)
        If rowData Is Nothing Then
            strName = ""
        Else
            strName = rowData.Item("NM").ToString
        End If

        FncSname_Nm_Get = strName
    End Function


End Module
