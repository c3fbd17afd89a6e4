' Runs as a small, disabled host form whose only job is to start the shared common-processing
' layer, take or reuse the database connection, load initial settings and the screen-definition
' XML, and then hand everything to the print-range dialog held in gFrmプリント範囲. Load does the setup
' in a fixed order: common start, connection, then sharing the connection and the common object
' with the table and dialog objects, then settings, XML and the system master. Shown wires the
' dialog's events, copies the XML-derived arrays into it, sets its header and function keys, and
' shows it modally. When the dialog returns, this form closes, and FormClosed writes settings
' back, ends common processing and releases the globals.
Option Explicit On

Imports H2552MH.ModH2552MH_Main

Imports cntFkeyPanel86
Imports cntHaedPanel86

Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class InventoryReportForm
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' True only when Load opened the connection itself, so FormClosed closes the connection only
    ''' in that case and leaves a connection it merely reused open.
    ''' </summary>
    Private mblnDBOpen As Boolean

    '定義ファイル
    Private mstr画面定義_File As String = "\INI\H2552MH_会計システム入力表.xml"

    ''' <summary>
    ''' Full path resolved by subXml_画面定義_Read; with a start-up path of C:\App the relative name
    ''' above yields C:\App\INI\H2552MH_会計システム入力表.xml, since that name already begins with a
    ''' backslash.
    ''' </summary>
    Private mstrXml画面定義_File As String
    ''' <summary>
    ''' The definition XML is read with this encoding rather than the StreamReader default.
    ''' </summary>
    Private Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' XMLデータ用のシリアライザクラス
    ''' </summary>
    Public mXml画面定義 As XmlData = Nothing
    ''' <summary>
    ''' Built once per form and reused for the single Deserialize call when the definition file is
    ''' read.
    ''' </summary>
    Private serializer As New XmlSerializer(GetType(XmlData))

    Private mdecRec_Cnt As Decimal = 0
    Private mdecRec_Cnt_M As Decimal = 0
    Private mdecRec_Cnt_T As Decimal = 0

    Private mTxtBox As NnsTextBox.NnsTextBox
    Private mintTag As Integer
    Private mstrCommand As String
    Private mintBakGot_e As Integer

    Private mblnBumonFree_Get As Boolean = False
    Private mblnMakerFree_Get As Boolean = False
    Private mblnkisetFree_Get As Boolean = False
    Private mRow As DataRow

    Private mstrData As String

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on the UI thread for dialogs and the
    ''' clipboard.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        ' The message loop lasts until this form closes, which Shown triggers once the dialog
        ' returns.
        Application.Run(New InventoryReportForm)
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only the designer's component container is disposed here; the shared global objects are
        ' released in FormClosed instead.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'InventoryReportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(120, 23)
        Me.ControlBox = False
        Me.Enabled = False
        Me.ForeColor = System.Drawing.Color.White
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "mFrmH2552MH"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.TransparencyKey = System.Drawing.Color.White
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' フォームがクローズされる際に発生するイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mFrmH2552MH_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        '   Xml初期設定の項目を作成
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        ' These write-backs happen before psb共通終了, so whatever that call does with Xml初期設定 sees
        ' the values from this session.
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        '共通処理の終了処理
        Call gobjCommDB.psb共通終了()

        ' DB接続を開いていればクローズする
        If mblnDBOpen Then gobjCommDB.mcnnMate.Close()

        'クラスの開放
        gobjCommDB = Nothing
        ' Release of the globals must come after psb共通終了 and the connection close, because both
        ' still go through gobjCommDB.
        gobjTenpo = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSystm = Nothing
        gobjSName = Nothing

        gFrmMs_Get = Nothing
        gFrmプリント範囲 = Nothing

        Exit Sub

    End Sub

    ''' <summary>
    ''' フォーム Load 処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mFrmH2552MH_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        'バージョン情報取得
        gstrVER = "Ver " & Me.ProductVersion
        'カレントディレクトリ取得
        gstrAPL_PATH = System.Windows.Forms.Application.StartupPath

        '共通処理の開始処理
        gobjCommDB.mstrPATH = gstrAPL_PATH
        ' End stops the process at once, so no later setup runs and FormClosed does not fire.
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        'DBの接続
        If mcnnMate.State = ConnectionState.Closed Then
            ' The module-level mcnnMate is checked first: a closed connection is opened through
            ' the common object and owned by this form, while an open one is handed to the common
            ' object and left for its owner to close.
            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        '接続を共通処理に保持
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        ' Every table object and both forms share the one connection, so they must all be set
        ' before any of them runs a query.
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gobjSName.mcnnMate = gobjCommDB.mcnnMate

        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate

        '初期処理
        '共通処理クラス参照設定（共通処理クラスをテーブルクラスでも使用するため）
        gobjTenpo.mobjcommDB = gobjCommDB
        ' The table objects and the dialog get the same common object, so messages and settings
        ' read through any of them come from one place.
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSName.mobjcommDB = gobjCommDB
        gFrmプリント範囲.gobjCommDB = gobjCommDB

        'システム定数取得
        gobjCommDB.pfcGetSysdate()
        ' These start values are overwritten from Now further down, so only the later values
        ' survive Load.
        gintSTART_Date = gobjCommDB.mintSYSDATE '処理開始時点の日付
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time   '処理開始時点の時刻

        '初期設定取得
        gintIni会社 = CInt(gobjCommDB.Xml初期設定.Xml会社)
        ' CInt and CLng throw InvalidCastException when a setting string is not numeric, and that
        ' would stop Load here.
        gintIni店舗 = CInt(gobjCommDB.Xml初期設定.Xml店舗)
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = CInt(gobjCommDB.Xml初期設定.Xml端末)
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
        gintInt複数起動 = CInt(gobjCommDB.Xml初期設定.Xml複数起動)

        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_READ_Last)
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last)
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = CInt(gobjCommDB.Xml初期設定.Xml端末Level)
        gintIni担当Level = CInt(gobjCommDB.Xml初期設定.Xml担当Level)
        gintIniメンテMode = CInt(gobjCommDB.Xml初期設定.XmlメンテMode)
        gblnIni実行chk = CBool(gobjCommDB.Xml初期設定.Xml実行チェック)
        gintIniSuperPassWord = CInt(gobjCommDB.Xml初期設定.XmlSuperPassWord)
        gintIniPrintNo = CInt(gobjCommDB.Xml初期設定.XmlPrintNo)
        gintIni検索 = CInt(gobjCommDB.Xml初期設定.Xml検索)
        gintIni処理店舗 = CInt(gobjCommDB.Xml初期設定.Xml処理店舗)
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = CInt(gobjCommDB.Xml初期設定.Xml週開始曜日)

        gintIni下代表示 = CInt(gobjCommDB.Xml初期設定.Xml下代表示)

        gintIniTotalPage = CInt(gobjCommDB.Xml初期設定.XmlTotalPage)


        ' コマンドラインパラメータを取得する
        mstrCommand = Command()

        '画面定義XMLファイルのセット
        subXml_画面定義_Read()

        'システムマスター情報取得
        gobjSystm.subシステム_Clear_All()
        ' The company key must be set in element 0 after the clear and before fncシステム_get, because
        ' the fiscal start and closing day are read back from that same element.
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME
        gobj日付管理.mint週開始 = gintIni週開始曜日
        gobj日付管理.mint期首 = gint期首
        gobj日付管理.mint締日 = gint締日

        gintSTART_Date = CInt(Format(Now(), "yyyyMMdd"))
        ' A clock time of 2:05:09 pm gives 140509.
        gintSTART_Time = CInt(Format(Now(), "HHmmss"))

        gobjSName.mintKaisya = gintIni会社
        ' The name data for this company is loaded into gdtbSName_Sub once, at start-up.
        gobjSName.fncSQL_DataTable_Index_Get(gdtbSName_Sub)


    End Sub

    ''' <summary>
    ''' フォーム Shown 処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FrmH2552MH_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim i As Integer
        With gFrmプリント範囲
            ' Handlers are attached here rather than in Load so the dialog's events are wired only
            ' once this form is up and just before ShowDialog.
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Got, AddressOf gFrmプリント範囲_Got
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg
            '------------------------XMLデータ設定---------------------------
            .mstr画面定義_File = mstr画面定義_File
            ' Arrays are reference types, so after each assignment the dialog's field points at
            ' this module's own array; writes made through the dialog, as in the 処理店舗 check below,
            ' change the shared data.
            ReDim .gudtCommandData(UBound(gudtCommandData) + 1)
            .gudtCommandData = gudtCommandData
            ReDim .gudtチェックボックス項目Data(UBound(gudtチェックボックス項目Data) + 1)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data
            ReDim .gudtラジオボックス項目Data(UBound(gudtラジオボックス項目Data) + 1)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data
            ReDim .gudt項目Data(UBound(gudt項目Data) + 1)
            .gudt項目Data = gudt項目Data
            '------------------------XMLデータ設定---------------------------
            gHeaderTitle = RTrim(gudt項目Data(0).mstrMemo1)

            .Text = " "

            .CntHP.mcntHP_Init()
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrPGMID
            .CntHP.mcntHP_NAME(2) = gstrVER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            ' The format "####0" prints no leading zeros, so store 42 shows as "42"; the 担当者 slot
            ' is later redrawn with "00000", giving "00042".
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
            ' The printer slot 11 is filled only when the definition names a printer, so a blank
            ' entry keeps what mcntHP_Init left there.
            If Len(Trim(mXml画面定義.Xmlプリンター)) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If
            .CntHP.mcntHP_Disp()

            .CntFP.mcntFP_Init()

            ' Slot 0 is enabled along with the keys below, and the loop afterwards copies slots 1
            ' to 24 only.
            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(C_F終了) = True
            .CntFP.mcntFPstrL_NAME(C_F終了) = "F1"
            .CntFP.mcntFPstrB_NAME(C_F終了) = "終了"
            .CntFP.mcntFPcolBColor(C_F終了) = Color.LightCoral
            .CntFP.mcntFPcolFColor(C_F終了) = Color.Black

            .CntFP.mcntFPintF_FUNC(C_F中止) = False
            .CntFP.mcntFPstrL_NAME(C_F中止) = "F3"
            .CntFP.mcntFPstrB_NAME(C_F中止) = "中止"
            .CntFP.mcntFPcolBColor(C_F中止) = Color.LightPink
            .CntFP.mcntFPcolFColor(C_F中止) = Color.Red

            .CntFP.mcntFPintF_FUNC(C_F印刷) = True
            .CntFP.mcntFPstrL_NAME(C_F印刷) = "F5"
            .CntFP.mcntFPstrB_NAME(C_F印刷) = "表示"
            .CntFP.mcntFPcolBColor(C_F印刷) = gcolB表示
            .CntFP.mcntFPcolFColor(C_F印刷) = gcolF表示

            .CntFP.mcntFPintF_FUNC(C_F即印刷) = True
            .CntFP.mcntFPstrL_NAME(C_F即印刷) = "F6"
            .CntFP.mcntFPstrB_NAME(C_F即印刷) = "即印字"
            .CntFP.mcntFPcolBColor(C_F即印刷) = gcolB即印字
            .CntFP.mcntFPcolFColor(C_F即印刷) = gcolF即印字

            .CntFP.mcntFPintF_FUNC(C_FＰＤＦ) = True
            .CntFP.mcntFPstrL_NAME(C_FＰＤＦ) = "F7"
            .CntFP.mcntFPstrB_NAME(C_FＰＤＦ) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(C_FＰＤＦ) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(C_FＰＤＦ) = gcolFＰＤＦ

            .CntFP.mcntFPintF_FUNC(C_FＣＳＶ) = True
            .CntFP.mcntFPstrL_NAME(C_FＣＳＶ) = "F8"
            .CntFP.mcntFPstrB_NAME(C_FＣＳＶ) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(C_FＣＳＶ) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(C_FＣＳＶ) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(C_F在庫集計) = True
            .CntFP.mcntFPstrL_NAME(C_F在庫集計) = "F9"
            .CntFP.mcntFPstrB_NAME(C_F在庫集計) = "在庫集計"
            .CntFP.mcntFPcolBColor(C_F在庫集計) = Color.White
            .CntFP.mcntFPcolFColor(C_F在庫集計) = Color.Black

            .CntFP.mcntFPintF_FUNC(C_F実行) = False
            .CntFP.mcntFPstrL_NAME(C_F実行) = "F12"
            .CntFP.mcntFPstrB_NAME(C_F実行) = "実行"
            .CntFP.mcntFPcolBColor(C_F実行) = Color.White
            .CntFP.mcntFPcolFColor(C_F実行) = Color.Black

            .CntFP.mcntFPintF_FUNC(C_F担当) = False
            .CntFP.mcntFPstrL_NAME(C_F担当) = "F1 "
            .CntFP.mcntFPstrB_NAME(C_F担当) = "担当者"
            .CntFP.mcntFPcolBColor(C_F担当) = Color.LightGray
            .CntFP.mcntFPcolFColor(C_F担当) = Color.Black

            .CntFP.mcntFPintF_FUNC(C_F設定) = False
            .CntFP.mcntFPstrL_NAME(C_F設定) = "F5 "
            .CntFP.mcntFPstrB_NAME(C_F設定) = "設定"
            .CntFP.mcntFPcolBColor(C_F設定) = Color.LightGray
            .CntFP.mcntFPcolFColor(C_F設定) = Color.Black

            ' Fkey starts as a copy of the panel flags, and then the explicit assignments below
            ' override them, so 中止, 担当 and 設定 end up enabled while 実行 stays disabled.
            For i = 1 To 24
                .Fkey(i) = .CntFP.mcntFPintF_FUNC(i)
            Next i
            .CntFP.cntsubFP_Disp(1)

            .mblnChk_Cancel = False '中止の為の不要な伝票をチェックする

            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            .Fkey(C_F終了) = True
            .Fkey(C_F中止) = True
            .Fkey(C_F印刷) = True
            .Fkey(C_F即印刷) = True
            .Fkey(C_FＰＤＦ) = True
            .Fkey(C_FＣＳＶ) = True
            .Fkey(C_F実行) = False
            .Fkey(C_F在庫集計) = True
            .Fkey(C_F担当) = True
            .Fkey(C_F設定) = True

            ' Called after every Fkey value is final, so the dialog applies the complete key state
            ' in one pass.
            .subFkey_Function()

            '起動パラメータからのデータ処理
            'コマンドパラメータによる初期処理
            Call subCommand_処理()

            ' 処理店舗が99999でない場合
            If gintIni処理店舗 <> 99999 Then
                ' Element 1 of the check-box data is unticked unless the processing store is
                ' 99999.
                .gudtチェックボックス項目Data(1).mblnchkNm2_Chk = False
            End If

            ' ShowDialog blocks until the dialog closes, so the Close call after it runs only when
            ' the user has finished.
            .ShowDialog()
            ' Mono ignores Close on a disabled form, and InitializeComponent disables this one.
            Me.Enabled = True
            ' Closing raises FormClosed, which performs the write-back and cleanup, and ending
            ' this form also ends Application.Run in Main.
            Me.Close()
        End With

    End Sub

    ''' <summary>
    ''' コマンドパラメータによる初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subCommand_処理()

    End Sub

    ''' <summary>
    ''' Only the designer layout is built here; all runtime setup waits for Load and Shown.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' XMLデータ読込み処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subXml_画面定義_Read()

        'Xmlファイル名
        Select Case gobjCommDB.gintSYS_TYPE
            ' For type 1 the system directory is tried first, and the application folder is used
            ' when no file exists there.
            Case 1 '導入
                '個別フォルダ
                mstrXml画面定義_File = gobjCommDB.mstrSYSTEM_DIR & mstr画面定義_File

                'ファイルが無い場合
                If System.IO.File.Exists(mstrXml画面定義_File) = False Then
                    mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
                End If

            Case Else
                'カレントフォルダ
                mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
        End Select

        'Xmlファイルが存在する場合
        If System.IO.File.Exists(mstrXml画面定義_File) = True Then
            ' The reader is closed on both the success and the exception path.
            Dim streSReader As New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
                'シリアライズを実行し、読み込んだデータでデシリアライズする
                mXml画面定義 = CType(serializer.Deserialize(streSReader), XmlData)
                'ファイルを閉じる
                streSReader.Close()

                ' Item data is built only after a successful deserialize, so mXml画面定義 is already
                ' filled when it runs.
                Call subXml_to_項目Data()

            Catch ex As System.Exception
                With gobjCommDB
                    ' Message 90/90 is shown only when FncGET_MSG finds it, and the form is then
                    ' closed.
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                streSReader.Close()
                Me.Close()

            End Try
        Else
            ' With no file, subXML_NoFile runs first, and subXml_to_項目Data still runs, so item
            ' data is built on both paths.
            Call subXML_NoFile()

            Call subXml_to_項目Data()

            Exit Sub
        End If

    End Sub

End Class
