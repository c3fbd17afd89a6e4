Imports System.Globalization
Imports Oracle.DataAccess.Client

Namespace Global.Frmプリント範囲

    ''' <summary>
    ''' プリント範囲フォーム
    ''' 呼出し側が画面定義（gudt…Data）を設定して ShowDialog すると、Load で範囲項目・チェック・ラジオを
    ''' 配置し、入力チェックとファンクションキーを処理して、残りは各イベントで呼出し側へ渡す。
    ''' </summary>
    Partial Public Class mFrmプリント範囲
        Inherits System.Windows.Forms.Form

        '=====================================================
        '画面定義の構造体
        '=====================================================
        ''' <summary>
        ''' 範囲項目の定義
        ''' </summary>
        Public Structure 項目
            ''' <summary>
            ''' Only a value of 1 shows the item's label and From box; any other value hides them,
            ''' and fnc全項目Chk then skips the item.
            ''' </summary>
            Public mstrName As String               '項目名称
            Public mintFlag As Integer              '項目指定有無（1:表示）
            Public mintKey As Integer               '項目種別
            Public mintPosX As Integer              'X軸
            Public mintPosY As Integer              'Y軸
            Public mintIndex As Integer             'Index
            Public mintTabStop As Integer           'Tabstop
            Public mintHome As Integer              '初期表示位置
            Public mintOrder As Integer             '表示順序
            Public mintNoteFlag As Integer          '項目説明有・無
            Public mstrNoteContents As String       '項目説明
            ''' <summary>
            ''' With 1 the "～" label and the To box are shown, and fnc大小Chk compares From against
            ''' To; any other value leaves the To box hidden and unchecked.
            ''' </summary>
            Public mintToTxtFlag As Integer         'TO項目作成有無（1:あり）
            Public mstrInitFrom As String           '初期値From（文字列項目）
            Public mstrInitTo As String             '初期値To（文字列項目）
            ''' <summary>
            ''' For numeric items these two values do two jobs: they are the text put in From/To by
            ''' sub初期値Set and 中止, and they are the inclusive range fnc値Chk accepts. For example, 0
            ''' and 999 reject 1000 and -1.
            ''' </summary>
            Public mlngInitFrom As Long             '初期値From
            Public mlngInitTo As Long               '初期値To
            ''' <summary>
            ''' Sets the box width (about 9 px per byte plus 12, at least 60) and MaxLength for
            ''' non-date items; zero or less falls back to MaxLength 10.
            ''' </summary>
            Public mintNnsMaxByte As Integer        'Nnsバイト数
            Public mintCopyFlag As Integer          '複写ボタン表示指定
            ''' <summary>
            ''' Shown in the message area when fnc値Chk rejects the value; when blank, message 17
            ''' from the MSG table is used instead.
            ''' </summary>
            Public mstrMemo1 As String              'メモ１（入力エラー時の説明）
            Public mstrMemo2 As String              'メモ２
        End Structure

        ''' <summary>
        ''' チェックボックス・ラジオボタンのグループ定義（Flag は "0":非表示 "1":表示 "2":表示＋選択）
        ''' </summary>
        Public Structure チェックボックス項目
            ''' <summary>
            ''' Any non-zero value shows the group box. The buttons still get their caption,
            ''' position and checked state while it is hidden.
            ''' </summary>
            Public mintFlag As Integer              'グループ表示（0:非表示）
            Public mstrGbxNm As String              'グループボックス名称
            Public mintLocationX As Integer
            Public mintLocationY As Integer
            Public mintSizeWidth As Integer
            Public mintSizeHeight As Integer
            ''' <summary>
            ''' Each of the eight numbered sets gives one button its visibility, its position inside
            ''' the group box, its caption and its initial Checked value. sub選択項目作成 turns them into
            ''' arrays indexed 1 to 8.
            ''' </summary>
            Public mblnchkNm1Flag As Boolean
            Public mintchkNm1_X As Integer
            Public mintchkNm1_Y As Integer
            Public mstrchkNm1 As String
            Public mblnchkNm1_Chk As Boolean
            Public mblnchkNm2Flag As Boolean
            Public mintchkNm2_X As Integer
            Public mintchkNm2_Y As Integer
            Public mstrchkNm2 As String
            Public mblnchkNm2_Chk As Boolean
            Public mblnchkNm3Flag As Boolean
            Public mintchkNm3_X As Integer
            Public mintchkNm3_Y As Integer
            Public mstrchkNm3 As String
            Public mblnchkNm3_Chk As Boolean
            Public mblnchkNm4Flag As Boolean
            Public mintchkNm4_X As Integer
            Public mintchkNm4_Y As Integer
            Public mstrchkNm4 As String
            Public mblnchkNm4_Chk As Boolean
            Public mblnchkNm5Flag As Boolean
            Public mintchkNm5_X As Integer
            Public mintchkNm5_Y As Integer
            Public mstrchkNm5 As String
            Public mblnchkNm5_Chk As Boolean
            Public mblnchkNm6Flag As Boolean
            Public mintchkNm6_X As Integer
            Public mintchkNm6_Y As Integer
            Public mstrchkNm6 As String
            Public mblnchkNm6_Chk As Boolean
            Public mblnchkNm7Flag As Boolean
            Public mintchkNm7_X As Integer
            Public mintchkNm7_Y As Integer
            Public mstrchkNm7 As String
            Public mblnchkNm7_Chk As Boolean
            Public mblnchkNm8Flag As Boolean
            Public mintchkNm8_X As Integer
            Public mintchkNm8_Y As Integer
            Public mstrchkNm8 As String
            Public mblnchkNm8_Chk As Boolean
        End Structure

        ''' <summary>
        ''' 起動パラメータのコマンド
        ''' </summary>
        Public Structure Command項目
            Public mstrConnand As String
        End Structure

        '=====================================================
        '公開項目
        '=====================================================
        Public gdtbTenpo As New DataTable                   '店舗（CD, NM）
        Public gdtbBumon As New DataTable                   '部門（CD, NM）
        Public glngIni担当者 As Long                        '担当者コード
        Public mcnnMate As OracleConnection                 'DB接続
        Public gobjCommDB As clsCommDB.mclsCommDB           '共通処理
        Public mstr画面定義_File As String                  '画面定義ファイル

        ''' <summary>
        ''' VB array bounds are upper bounds, so (5) gives indices 0 to 5. The code here uses check
        ''' groups 1 to 2, radio groups 1 to 3 and items 1, 3, 6, 20 and 21; index 0 is never read.
        ''' </summary>
        Public gudtCommandData(5) As Command項目
        Public gudtチェックボックス項目Data(2) As チェックボックス項目
        Public gudtラジオボックス項目Data(3) As チェックボックス項目
        Public gudt項目Data(23) As 項目

        ''' <summary>
        ''' Indexed by function number 1 to 24. The caller must fill it before calling
        ''' subFkey_Function, and CntFP_cntFkey_Down ignores any key whose entry is False.
        ''' </summary>
        Public Fkey(24) As Boolean                          '使用可能なファンクションキー
        ''' <summary>
        ''' While True, leaving a text box skips sub項目Check, so the focus moves caused by 中止 do not
        ''' raise errors on the values being reset.
        ''' </summary>
        Public mblnChk_Cancel As Boolean                    '中止中（項目チェックをしない）
        ''' <summary>
        ''' Reflects the whole screen, not one box: it is cleared only when fnc全項目Chk passes for
        ''' every visible item.
        ''' </summary>
        Public mblnERR_On As Boolean                        '入力エラーあり

        ''' <summary>
        ''' Give the caller direct access to the first two buttons of check group 1, which otherwise
        ''' live only in the private mchk array.
        ''' </summary>
        Public chk1_1 As CheckBox                           'チェック1 の 1 番目
        Public chk1_2 As CheckBox                           'チェック1 の 2 番目

        '=====================================================
        'イベント
        '=====================================================
        Public Event Frmプリント範囲_ShownGo()
        Public Event Frmプリント範囲_Disp_New_Go()
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
        Public Event Frmプリント範囲_Lost(ByVal e As Integer)
        Public Event Frmプリント範囲_Got(ByVal e As Integer)
        Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

        '=====================================================
        '内部項目
        '=====================================================
        Private Const C_中止 As Integer = 3
        Private Const C_担当者 As Integer = 13

        'テキストボックスを持つ項目（店舗 1, 日付 3, 部門 6, 年月日 20, 年月日２ 21）
        Private ReadOnly mint入力項目() As Integer = {1, 3, 6, 20, 21}
        ''' <summary>
        ''' Indexed by item number, so only the slots listed in mint入力項目 are filled; the others stay
        ''' Nothing.
        ''' </summary>
        Private mtxtFrom(23) As NnsTextBox.NnsTextBox
        Private mtxtTo(23) As NnsTextBox.NnsTextBox
        ''' <summary>
        ''' Selects the date rules: a blank initial value, yyyy/MM/dd format, width 90, MaxLength 10
        ''' and string comparison for From/To.
        ''' </summary>
        Private mblnDate(23) As Boolean                     '日付項目
        Private mlblName(23) As Label                       '項目名称
        Private mlblKara(23) As Label                       '「～」

        Private mgbxChk(2) As GroupBox
        ''' <summary>
        ''' Indexed (group, number) from 1; row and column 0 are never created.
        ''' </summary>
        Private mchk(2, 8) As CheckBox
        Private mgbxRbn(3) As GroupBox
        Private mrbn(3, 8) As RadioButton

        Public Sub New()
            Dim i As Integer
            Dim j As Integer

            InitializeComponent()

            '範囲項目のテキストボックス
            mtxtFrom(1) = txt店舗From : mtxtTo(1) = txt店舗To
            mtxtFrom(3) = txt日付From : mtxtTo(3) = txt日付To
            mtxtFrom(6) = txt部門From : mtxtTo(6) = txt部門To
            mtxtFrom(20) = txt年月日From : mtxtTo(20) = txt年月日To
            mtxtFrom(21) = txt年月日２From : mtxtTo(21) = txt年月日２To
            mblnDate(3) = True
            mblnDate(20) = True
            mblnDate(21) = True

            ' For Each assigns each list value into the outer variable i, so i is the item number
            ' inside the loop.
            For Each i In mint入力項目
                mlblName(i) = New Label
                mlblName(i).TextAlign = ContentAlignment.MiddleRight
                mlblName(i).Visible = False
                mlblKara(i) = New Label
                mlblKara(i).Text = "～"
                mlblKara(i).TextAlign = ContentAlignment.MiddleCenter
                mlblKara(i).Visible = False
                Me.Controls.Add(mlblName(i))
                Me.Controls.Add(mlblKara(i))
                ' From and To get the same Tag and handlers, so the item number raised to the
                ' caller does not tell which of the two boxes fired.
                For Each txt As NnsTextBox.NnsTextBox In New NnsTextBox.NnsTextBox() {mtxtFrom(i), mtxtTo(i)}
                    txt.Tag = i
                    txt.Visible = False
                    AddHandler txt.Enter, AddressOf subTxt_Enter
                    AddHandler txt.Leave, AddressOf subTxt_Leave
                    AddHandler txt.TextChanged, AddressOf subTxt_TextChanged
                    AddHandler txt.KeyDown, AddressOf subTxt_KeyDown
                Next
            Next

            'チェックボックス（chk1_1 … chk2_8）
            For i = 1 To 2
                mgbxChk(i) = New GroupBox
                mgbxChk(i).Visible = False
                For j = 1 To 8
                    mchk(i, j) = New CheckBox
                    mchk(i, j).Name = "chk" & i & "_" & j
                    ' Encodes group and number in one value, e.g. chk2_5 gets 205. The
                    ' CheckedChanged handlers split it back with \ 100 and Mod 100.
                    mchk(i, j).Tag = i * 100 + j
                    mchk(i, j).AutoSize = True
                    AddHandler mchk(i, j).CheckedChanged, AddressOf subChk_CheckedChanged
                    mgbxChk(i).Controls.Add(mchk(i, j))
                Next j
                Me.Controls.Add(mgbxChk(i))
            Next i
            ' Taken after the loop because mchk(1, 1) and mchk(1, 2) exist only once the loop has
            ' created them.
            chk1_1 = mchk(1, 1)
            chk1_2 = mchk(1, 2)

            'ラジオボタン（rbn1_1 … rbn3_8）
            For i = 1 To 3
                mgbxRbn(i) = New GroupBox
                mgbxRbn(i).Visible = False
                For j = 1 To 8
                    mrbn(i, j) = New RadioButton
                    mrbn(i, j).Name = "rbn" & i & "_" & j
                    mrbn(i, j).Tag = i * 100 + j
                    mrbn(i, j).AutoSize = True
                    AddHandler mrbn(i, j).CheckedChanged, AddressOf subRbn_CheckedChanged
                    mgbxRbn(i).Controls.Add(mrbn(i, j))
                Next j
                Me.Controls.Add(mgbxRbn(i))
            Next i
        End Sub

        '****************************************************************************************************
        '機能      : フォームロード処理（マスタ読込・担当者取得・画面定義による画面作成）
        '****************************************************************************************************
        Private Sub mFrmプリント範囲_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            Dim i As Integer
            ' The starting minimum size; the code below only grows it to fit the visible controls.
            Dim intRight As Integer = 800
            Dim intBottom As Integer = CntHP.Height

            ' CLng raises an exception when the configured value is not numeric, and Load stops
            ' there.
            glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)

            '店舗・部門マスタ
            subマスタ読込(gdtbTenpo, "TENPO")
            subマスタ読込(gdtbBumon, "BUMON")

            '範囲項目
            For Each i In mint入力項目
                With gudt項目Data(i)
                    ' A non-date item with 8 bytes gets 8*9+12 = 84 px; one with 4 bytes gets 48,
                    ' raised to the 60 px minimum. Date items are always 90.
                    Dim intWidth As Integer = If(mblnDate(i), 90, Math.Max(60, .mintNnsMaxByte * 9 + 12))
                    mlblName(i).Text = Trim(.mstrName)
                    ' The label ends 4 px left of the From box: it starts 164 px left of PosX and
                    ' is 160 px wide.
                    mlblName(i).SetBounds(.mintPosX - 164, .mintPosY, 160, 22)
                    mtxtFrom(i).SetBounds(.mintPosX, .mintPosY, intWidth, 22)
                    mlblKara(i).SetBounds(.mintPosX + intWidth, .mintPosY, 24, 22)
                    mtxtTo(i).SetBounds(.mintPosX + intWidth + 24, .mintPosY, intWidth, 22)
                    ' 10 characters fits yyyy/MM/dd exactly.
                    mtxtFrom(i).MaxLength = If(mblnDate(i) Or .mintNnsMaxByte <= 0, 10, .mintNnsMaxByte)
                    mtxtTo(i).MaxLength = mtxtFrom(i).MaxLength
                    ' Tab order follows the vertical position: a row at Y 40 gets 160 for From and
                    ' 161 for To, and a group box at the same Y gets 162 (see sub選択項目作成).
                    mtxtFrom(i).TabIndex = .mintPosY * 4
                    mtxtTo(i).TabIndex = .mintPosY * 4 + 1

                    mlblName(i).Visible = (.mintFlag = 1)
                    mtxtFrom(i).Visible = (.mintFlag = 1)
                    mlblKara(i).Visible = (.mintFlag = 1 And .mintToTxtFlag = 1)
                    mtxtTo(i).Visible = (.mintFlag = 1 And .mintToTxtFlag = 1)
                    If .mintFlag = 1 Then
                        ' Only visible items enlarge the form. The To box's right and bottom edges
                        ' are used even when it is hidden, because it is laid out past From either
                        ' way.
                        intRight = Math.Max(intRight, mtxtTo(i).Right + 10)
                        intBottom = Math.Max(intBottom, mtxtTo(i).Bottom + 10)
                    End If
                End With
                ' Runs after layout. Setting Text here raises TextChanged, so the caller's Txtchg
                ' handler runs during Load.
                sub初期値Set(i)
            Next

            'チェックボックス・ラジオボタン
            For i = 1 To 2
                ' Element 0 is Nothing so the button array lines up with the 1-based arrays built
                ' in sub選択項目作成.
                sub選択項目作成(gudtチェックボックス項目Data(i), mgbxChk(i), New ButtonBase() {Nothing, mchk(i, 1), mchk(i, 2), mchk(i, 3), mchk(i, 4), mchk(i, 5), mchk(i, 6), mchk(i, 7), mchk(i, 8)})
            Next i
            For i = 1 To 3
                sub選択項目作成(gudtラジオボックス項目Data(i), mgbxRbn(i), New ButtonBase() {Nothing, mrbn(i, 1), mrbn(i, 2), mrbn(i, 3), mrbn(i, 4), mrbn(i, 5), mrbn(i, 6), mrbn(i, 7), mrbn(i, 8)})
            Next i
            For Each gbx As GroupBox In New GroupBox() {mgbxChk(1), mgbxChk(2), mgbxRbn(1), mgbxRbn(2), mgbxRbn(3)}
                If gbx.Visible Then
                    intRight = Math.Max(intRight, gbx.Right + 10)
                    intBottom = Math.Max(intBottom, gbx.Bottom + 10)
                End If
            Next

            '画面サイズ（ヘッダー・Ｆキーパネルと全項目が収まる大きさ）
            Me.ClientSize = New Size(intRight, Math.Max(580, intBottom + CntFP.Height))
        End Sub

        '****************************************************************************************************
        '機能      : フォーム表示直後処理
        '****************************************************************************************************
        Private Sub mFrmプリント範囲_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
            ' ShownGo runs once, after the form is visible. Disp_New_Go is also raised by sub中止,
            ' so the caller's redisplay code runs at start-up and after every cancel.
            RaiseEvent Frmプリント範囲_ShownGo()
            RaiseEvent Frmプリント範囲_Disp_New_Go()
        End Sub

        '****************************************************************************************************
        '機能      : 店舗・部門マスタの読込（CD を主キーにする）
        '****************************************************************************************************
        Private Sub subマスタ読込(ByVal dtb As DataTable, ByVal strTable As String)
            ' The company code is passed as a bind parameter; the table name is placed in the SQL
            ' text. Rows come back ordered by CD.
            Dim objCmd As New OracleCommand("SELECT CD, NM FROM " & strTable & " WHERE KAISYA = :KAISYA ORDER BY CD")
            objCmd.Connection = mcnnMate
            objCmd.Parameters.Add("KAISYA", OracleDbType.Int32, CInt(gobjCommDB.Xml初期設定.Xml会社), ParameterDirection.Input)

            ' Clearing first stops a repeated Load from appending the same rows again.
            dtb.Clear()
            Dim objDA As New OracleDataAdapter(objCmd)
            objDA.Fill(dtb)
            ' Making CD the primary key lets callers look up a name with Rows.Find on the code.
            dtb.PrimaryKey = New DataColumn() {dtb.Columns("CD")}
        End Sub

        '****************************************************************************************************
        '機能      : チェック・ラジオのグループ作成（非表示でも選択状態は持つ）
        '****************************************************************************************************
        Private Sub sub選択項目作成(ByVal udt As チェックボックス項目, ByVal gbx As GroupBox, ByVal ctl() As ButtonBase)
            ' udt arrives as a copy of the structure, so nothing here changes the caller's
            ' definition data.
            Dim j As Integer
            Dim blnFlag() As Boolean
            Dim intX() As Integer
            Dim intY() As Integer
            Dim strNm() As String
            Dim blnChk() As Boolean

            With udt
                blnFlag = New Boolean() {False, .mblnchkNm1Flag, .mblnchkNm2Flag, .mblnchkNm3Flag, .mblnchkNm4Flag, .mblnchkNm5Flag, .mblnchkNm6Flag, .mblnchkNm7Flag, .mblnchkNm8Flag}
                intX = New Integer() {0, .mintchkNm1_X, .mintchkNm2_X, .mintchkNm3_X, .mintchkNm4_X, .mintchkNm5_X, .mintchkNm6_X, .mintchkNm7_X, .mintchkNm8_X}
                intY = New Integer() {0, .mintchkNm1_Y, .mintchkNm2_Y, .mintchkNm3_Y, .mintchkNm4_Y, .mintchkNm5_Y, .mintchkNm6_Y, .mintchkNm7_Y, .mintchkNm8_Y}
                strNm = New String() {"", .mstrchkNm1, .mstrchkNm2, .mstrchkNm3, .mstrchkNm4, .mstrchkNm5, .mstrchkNm6, .mstrchkNm7, .mstrchkNm8}
                blnChk = New Boolean() {False, .mblnchkNm1_Chk, .mblnchkNm2_Chk, .mblnchkNm3_Chk, .mblnchkNm4_Chk, .mblnchkNm5_Chk, .mblnchkNm6_Chk, .mblnchkNm7_Chk, .mblnchkNm8_Chk}

                gbx.Text = Trim(.mstrGbxNm)
                gbx.SetBounds(.mintLocationX, .mintLocationY, .mintSizeWidth, .mintSizeHeight)
                ' The +2 places the group after the From/To boxes on the same row in tab order.
                gbx.TabIndex = .mintLocationY * 4 + 2
                gbx.Visible = (.mintFlag <> 0)
            End With

            For j = 1 To 8
                ' Setting Checked raises CheckedChanged only when the value actually changes, so
                ' Chk/Rbn events can reach the caller during Load. For radio buttons, checking one
                ' clears the others in the same group box, so when several are flagged the last
                ' one set stays selected.
                ctl(j).Text = strNm(j)
                ctl(j).Location = New Point(intX(j), intY(j))
                ctl(j).Visible = blnFlag(j)
                If TypeOf ctl(j) Is CheckBox Then
                    DirectCast(ctl(j), CheckBox).Checked = blnChk(j)
                Else
                    DirectCast(ctl(j), RadioButton).Checked = blnChk(j)
                End If
            Next j
        End Sub

        '****************************************************************************************************
        '機能      : 項目を初期値に戻す（数値は初期値From/To、日付は空白）
        '****************************************************************************************************
        Private Sub sub初期値Set(ByVal intItem As Integer)
            ' A date item starts blank, so it fails validation until the user enters a date. A
            ' numeric item starts at its full allowed range, e.g. "0" to "999".
            If mblnDate(intItem) Then
                mtxtFrom(intItem).Text = ""
                mtxtTo(intItem).Text = ""
            Else
                mtxtFrom(intItem).Text = CStr(gudt項目Data(intItem).mlngInitFrom)
                mtxtTo(intItem).Text = CStr(gudt項目Data(intItem).mlngInitTo)
            End If
        End Sub

        '****************************************************************************************************
        '機能      : 店舗自由選択（店舗の範囲を初期値From～To 全体にする）
        '****************************************************************************************************
        Public Sub Sub店舗自由選択()
            ' Item 1 is the store range; this resets it to the whole allowed range, which is the
            ' same as its initial value.
            txt店舗From.Text = CStr(gudt項目Data(1).mlngInitFrom)
            txt店舗To.Text = CStr(gudt項目Data(1).mlngInitTo)
        End Sub

        '****************************************************************************************************
        '機能      : 季節自由選択（季節 19 は入力項目を持たないため、設定する表示はない）
        '****************************************************************************************************
        Public Sub Sub季節自由選択()
        End Sub

        '****************************************************************************************************
        '機能      : ファンクションキー設定（Fkey が True のキーだけを受け付ける）
        '****************************************************************************************************
        Public Sub subFkey_Function()
            Dim i As Integer

            ' Copies entries 1 to 24; Fkey(0) is never passed to the panel.
            For i = 1 To 24
                CntFP.mcntFPintF_FUNC(i) = Fkey(i)
            Next i
            CntFP.cntsubFP_Disp(1)
        End Sub

        '****************************************************************************************************
        '機能      : キー押下（F1～F12 → 1～12、Shift 付きは 13～24）
        '****************************************************************************************************
        Private Sub mFrmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
            Dim intKey As Integer

            ' F1 to F12 have consecutive key codes, so F5 gives 5 and Shift+F5 gives 17. e.Handled
            ' stops the key from reaching the control as well.
            If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
                intKey = e.KeyCode - Keys.F1 + 1
                If e.Shift Then intKey = intKey + 12
                e.Handled = True
                CntFP.cntFkey_Down_Chk(intKey)
            End If
        End Sub

        '****************************************************************************************************
        '機能      : ファンクションキー処理（キー押下・ボタンクリック共通）
        '****************************************************************************************************
        Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
            ' Keys not enabled in Fkey are dropped here, whether they came from the keyboard or
            ' from the panel.
            If Fkey(e) = False Then Exit Sub

            Select Case e
                Case C_中止
                    sub中止()

                Case C_担当者
                    sub担当者変更()

                Case Else
                    'フォーカスのある項目をフォーカスアウト時と同じくチェックしてから渡す
                    If TypeOf Me.ActiveControl Is NnsTextBox.NnsTextBox AndAlso Me.ActiveControl.Tag IsNot Nothing Then
                        sub項目Check(DirectCast(Me.ActiveControl, NnsTextBox.NnsTextBox))
                    End If
                    RaiseEvent Frmプリント範囲_Out(e)
            End Select
        End Sub

        '****************************************************************************************************
        '機能      : 中止（全項目を初期値に戻して再表示）
        '****************************************************************************************************
        Private Sub sub中止()
            Dim i As Integer

            ' The flag stays set until the caller's Disp_New_Go handler has returned, which covers
            ' any focus moves it makes.
            mblnChk_Cancel = True
            For Each i In mint入力項目
                sub初期値Set(i)
            Next
            mblnERR_On = False
            ' Clears the message area and hides any error left from before the cancel.
            CntFP.mcntFPstrMsg = ""
            CntFP.cntsubFP_Disp(5)
            RaiseEvent Frmプリント範囲_Disp_New_Go()
            '中止によるフォーカス移動が済んだので、以降はチェックする
            mblnChk_Cancel = False
        End Sub

        '****************************************************************************************************
        '機能      : 担当者変更（担当者コードを入力し、担当者テーブルにあれば切り替える）
        '****************************************************************************************************
        Private Sub sub担当者変更()
            Dim str担当者 As String
            Dim lng担当者 As Long
            Dim objCmd As OracleCommand
            Dim objDR As OracleDataReader

            ' An empty string covers both Cancel and a blank entry; both end silently without a
            ' message.
            str担当者 = fnc担当者入力()
            If str担当者 = "" Then Exit Sub

            ' The code must parse as a whole number from 0 to 99999, which fits the five-character
            ' input box and the "00000" header format.
            If Long.TryParse(str担当者, lng担当者) And lng担当者 >= 0 And lng担当者 <= 99999 Then
                objCmd = New OracleCommand("SELECT NM FROM TANTO WHERE KAISYA = :KAISYA AND CD = :CD")
                objCmd.Connection = mcnnMate
                objCmd.Parameters.Add("KAISYA", OracleDbType.Int32, CInt(gobjCommDB.Xml初期設定.Xml会社), ParameterDirection.Input)
                objCmd.Parameters.Add("CD", OracleDbType.Int32, CInt(lng担当者), ParameterDirection.Input)
                objDR = objCmd.ExecuteReader()
                ' Only the existence of a row matters; the name column read by the query is not
                ' used.
                If objDR.HasRows Then
                    glngIni担当者 = lng担当者
                    ' Header slot 8 shows the code padded to five digits, e.g. 123 becomes
                    ' "00123".
                    CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
                    CntHP.mcntHP_Disp()
                    Exit Sub
                End If
            End If

            ' Reached for both unparsable codes and codes missing from TANTO, so the same message
            ' covers both.
            MsgBox("担当者コード " & str担当者 & " は登録されていません。", MsgBoxStyle.Exclamation)
        End Sub

        '****************************************************************************************************
        '機能      : 担当者コード入力画面（キャンセル時は空白を返す）
        '****************************************************************************************************
        Private Function fnc担当者入力() As String
            ' The dialog is built in code each time it is needed. AcceptButton lets Enter act as
            ' OK and CancelButton lets Esc act as Cancel.
            Dim frm As New Form
            Dim lbl As New Label
            Dim txt As New NnsTextBox.NnsTextBox
            Dim btnOK As New Button
            Dim btnCancel As New Button
            Dim strRet As String = ""

            frm.Text = "担当者"
            frm.FormBorderStyle = FormBorderStyle.FixedDialog
            frm.StartPosition = FormStartPosition.CenterParent
            frm.MaximizeBox = False
            frm.MinimizeBox = False
            frm.ShowInTaskbar = False
            frm.ClientSize = New Size(280, 90)
            lbl.Text = "担当者コード:"
            lbl.SetBounds(10, 14, 100, 22)
            txt.SetBounds(115, 12, 80, 22)
            txt.MaxLength = 5
            btnOK.Text = "OK"
            btnOK.DialogResult = DialogResult.OK
            btnOK.SetBounds(110, 54, 75, 26)
            btnCancel.Text = "キャンセル"
            btnCancel.DialogResult = DialogResult.Cancel
            btnCancel.SetBounds(192, 54, 80, 26)
            frm.Controls.AddRange(New Control() {lbl, txt, btnOK, btnCancel})
            frm.AcceptButton = btnOK
            frm.CancelButton = btnCancel

            If frm.ShowDialog(Me) = DialogResult.OK Then
                strRet = Trim(txt.Text)
            End If
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
            ' after the text has been read.
            frm.Dispose()
            Return strRet
        End Function

        '****************************************************************************************************
        '機能      : 範囲項目のイベント
        '****************************************************************************************************
        Private Sub subTxt_Enter(ByVal sender As Object, ByVal e As EventArgs)
            ' The Tag holds the item number (1, 3, 6, 20 or 21), which the caller receives as the
            ' event argument.
            RaiseEvent Frmプリント範囲_Got(CInt(DirectCast(sender, Control).Tag))
        End Sub

        Private Sub subTxt_Leave(ByVal sender As Object, ByVal e As EventArgs)
            ' Lost is raised in every case, including during a cancel when the check is skipped.
            If mblnChk_Cancel = False Then
                sub項目Check(DirectCast(sender, NnsTextBox.NnsTextBox))
            End If
            RaiseEvent Frmプリント範囲_Lost(CInt(DirectCast(sender, Control).Tag))
        End Sub

        Private Sub subTxt_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Frmプリント範囲_Txtchg(CInt(DirectCast(sender, Control).Tag))
        End Sub

        Private Sub subTxt_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Enter Then
                ' SuppressKeyPress keeps Enter from being typed into the box. TxtIn is raised
                ' before focus moves on, so the caller's handler runs before this box's Leave
                ' check.
                e.SuppressKeyPress = True
                RaiseEvent Frmプリント範囲_TxtIn(CInt(DirectCast(sender, Control).Tag))
                ' Moves forward through tab stops, including nested controls, and wraps past the
                ' last one.
                Me.SelectNextControl(DirectCast(sender, Control), True, True, True, True)
            End If
        End Sub

        '****************************************************************************************************
        '機能      : チェック・ラジオの変更イベント（Tag = グループ * 100 + 番号）
        '****************************************************************************************************
        Private Sub subChk_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            ' For example, Tag 205 raises Chk2chg(5). The event fires for both checking and
            ' unchecking.
            Dim intTag As Integer = CInt(DirectCast(sender, Control).Tag)

            Select Case intTag \ 100
                Case 1
                    RaiseEvent Frmプリント範囲_Chk1Chg(intTag Mod 100)
                Case 2
                    RaiseEvent Frmプリント範囲_Chk2chg(intTag Mod 100)
            End Select
        End Sub

        Private Sub subRbn_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim intTag As Integer = CInt(DirectCast(sender, Control).Tag)

            ' Selecting a radio button also fires CheckedChanged on the one it unchecks, so that
            ' event is ignored and each selection raises one event.
            If DirectCast(sender, RadioButton).Checked = False Then Exit Sub
            Select Case intTag \ 100
                Case 1
                    RaiseEvent Frmプリント範囲_Rbn1Chg(intTag Mod 100)
                Case 2
                    RaiseEvent Frmプリント範囲_Rbn2Chg(intTag Mod 100)
                Case 3
                    RaiseEvent Frmプリント範囲_Rbn3Chg(intTag Mod 100)
            End Select
        End Sub

        '****************************************************************************************************
        '機能      : 項目チェック（フォーカスアウト時）
        '           : 誤りは mblnERR_On を立ててメモ１（無ければメッセージ 17）を表示、
        '           : 全項目が正しくなれば mblnERR_On を降ろす
        '****************************************************************************************************
        Private Sub sub項目Check(ByVal txt As NnsTextBox.NnsTextBox)
            Dim intItem As Integer = CInt(txt.Tag)
            Dim blnErr As Boolean = True
            Dim strMsg As String = ""

            ' A bad value is reported first, using メモ１. A From greater than To leaves the message
            ' empty so message 17 is used. Either way, an empty メモ１ also falls back to message 17.
            If fnc値Chk(txt, intItem) = False Then
                strMsg = Trim(gudt項目Data(intItem).mstrMemo1)
            ElseIf fnc大小Chk(intItem) = False Then
                strMsg = ""
            Else
                blnErr = False
            End If

            If blnErr Then
                ' When message 17 is not found, the message area is set to an empty string.
                If strMsg = "" AndAlso gobjCommDB.FncGET_MSG(17, 17) = True Then
                    strMsg = gobjCommDB.mstrMsg_1
                End If
                mblnERR_On = True
                CntFP.mcntFPstrMsg = strMsg
                CntFP.cntsubFP_Disp(5)
            ElseIf fnc全項目Chk() = True Then
                If mblnERR_On Then
                    CntFP.mcntFPstrMsg = ""
                    CntFP.cntsubFP_Disp(5)
                End If
                mblnERR_On = False
            Else
                ' Another item is still wrong, so the flag stays set and the message currently
                ' shown is left as it is.
                mblnERR_On = True
            End If
        End Sub

        ''' <summary>
        ''' 値のチェック：数値は初期値From～To の範囲内、日付は yyyy/MM/dd（yyyyMMdd は yyyy/MM/dd に直す）
        ''' </summary>
        Private Function fnc値Chk(ByVal txt As NnsTextBox.NnsTextBox, ByVal intItem As Integer) As Boolean
            Dim dtmDate As Date
            Dim lngValue As Long

            If mblnDate(intItem) Then
                ' Only the two exact patterns are accepted, and a blank value fails. Eight-digit
                ' input that parses as yyyyMMdd is accepted and rewritten with slashes.
                If Date.TryParseExact(Trim(txt.Text), New String() {"yyyy/MM/dd", "yyyyMMdd"}, CultureInfo.InvariantCulture, DateTimeStyles.None, dtmDate) = False Then
                    Return False
                End If
                ' Text is rewritten only when it differs, which avoids a needless TextChanged
                ' event (and Txtchg to the caller). Surrounding spaces also count as a difference,
                ' so trimmed input gets rewritten.
                If txt.Text <> dtmDate.ToString("yyyy/MM/dd", CultureInfo.InvariantCulture) Then
                    txt.Text = dtmDate.ToString("yyyy/MM/dd", CultureInfo.InvariantCulture)
                End If
                Return True
            Else
                If Long.TryParse(Trim(txt.Text), lngValue) = False Then Return False
                ' Numeric text is never rewritten; a value passes only if it lies within the
                ' item's initial From to To range, both ends included.
                Return lngValue >= gudt項目Data(intItem).mlngInitFrom And lngValue <= gudt項目Data(intItem).mlngInitTo
            End If
        End Function

        ''' <summary>
        ''' From が To を超えていないか（To を表示する項目で、両方の値が正しい場合のみ）
        ''' </summary>
        Private Function fnc大小Chk(ByVal intItem As Integer) As Boolean
            ' Items without a To box have nothing to compare and pass.
            If gudt項目Data(intItem).mintToTxtFlag <> 1 Then Return True
            ' When either value is invalid, that error belongs to fnc値Chk, so this returns True.
            ' Calling fnc値Chk here also rewrites both dates into yyyy/MM/dd form.
            If fnc値Chk(mtxtFrom(intItem), intItem) = False Or fnc値Chk(mtxtTo(intItem), intItem) = False Then Return True

            If mblnDate(intItem) Then
                ' Both dates are now zero-padded yyyy/MM/dd strings, so ordinal string order
                ' matches date order.
                Return String.CompareOrdinal(mtxtFrom(intItem).Text, mtxtTo(intItem).Text) <= 0
            Else
                ' CLng cannot fail here because fnc値Chk has just accepted both values. For
                ' example, From 50 and To 10 returns False.
                Return CLng(mtxtFrom(intItem).Text) <= CLng(mtxtTo(intItem).Text)
            End If
        End Function

        ''' <summary>
        ''' 表示中の全項目が正しいか
        ''' </summary>
        Private Function fnc全項目Chk() As Boolean
            Dim i As Integer

            ' Stops at the first failing item. Hidden items (mintFlag not 1) are skipped, and date
            ' fields may be rewritten into slash form along the way.
            For Each i In mint入力項目
                If gudt項目Data(i).mintFlag = 1 Then
                    If fnc値Chk(mtxtFrom(i), i) = False Then Return False
                    If gudt項目Data(i).mintToTxtFlag = 1 AndAlso fnc値Chk(mtxtTo(i), i) = False Then Return False
                    If fnc大小Chk(i) = False Then Return False
                End If
            Next
            Return True
        End Function

    End Class

End Namespace
