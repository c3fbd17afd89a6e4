''' <summary>
''' Sets up the header and function-key bar of a settings screen when it is shown, then asks for the
''' super password. Only F1, F3 and F12 are enabled, and F1 is the only key that acts: it closes the
''' form. The bar must be fully set up before sub処理開始 runs, because a wrong password closes the form
''' from there.
''' </summary>
Public Class FrmH2552MH_設定
    'Fukey設定
    Dim Fkey(24) As Boolean
    Private Const F終了 As Integer = 1
    Private Const F中止 As Integer = 3
    Private Const F実行 As Integer = 12
    Private Sub FrmH2552MH_設定_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        '見出し
        Me.CntHP.mcntHP_Init()
        '1.Fukey初期化
        Me.CntFP.mcntFP_Init()
        Me.CntHP.mcntHP_NAME(0) = "日別店舗月間会計表　設定"
        Me.CntHP.mcntHP_Disp()
        Me.CntFP.mcntFPintF_FUNC(0) = True
        '   F1 終了設定
        Me.CntFP.mcntFPintF_FUNC(F終了) = True
        Me.CntFP.mcntFPstrL_NAME(F終了) = "F1"
        Me.CntFP.mcntFPstrB_NAME(F終了) = "終了"
        Me.CntFP.mcntFPcolBColor(F終了) = Color.LightCoral
        Me.CntFP.mcntFPcolFColor(F終了) = Color.Black
        '   F3中止設定
        Me.CntFP.mcntFPintF_FUNC(F中止) = True
        Me.CntFP.mcntFPstrL_NAME(F中止) = "F3"
        Me.CntFP.mcntFPstrB_NAME(F中止) = "中止"
        Me.CntFP.mcntFPcolBColor(F中止) = Color.LightPink
        Me.CntFP.mcntFPcolFColor(F中止) = Color.Red
        '   F12実行設定
        Me.CntFP.mcntFPintF_FUNC(F実行) = True
        Me.CntFP.mcntFPstrL_NAME(F実行) = "F12"
        Me.CntFP.mcntFPstrB_NAME(F実行) = "実行"
        Me.CntFP.mcntFPcolBColor(F実行) = Color.WhiteSmoke
        Me.CntFP.mcntFPcolFColor(F実行) = Color.DarkGreen
        Dim i As Integer
        ' Fkey keeps its own copy of the enabled flags for keys 1 to 24. Index 0 is never filled
        ' here.
        For i = 1 To 24
            Fkey(i) = Me.CntFP.mcntFPintF_FUNC(i)
        Next
        Me.CntFP.cntsubFP_Disp(1)

        sub処理開始()
    End Sub

    Private Sub FrmH2552MH_設定_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
            ' Keys.F1 is 112 and the F keys run in order. Subtracting 111 therefore maps F1 to 1
            ' and F12 to 12, the same numbering the F終了, F中止 and F実行 constants use.
            Me.CntFP.cntFkey_Down_Chk(e.KeyCode - 111)
        End If
    End Sub

    Private Sub CntFP_cntFkey_Down(e As Integer) Handles CntFP.cntFkey_Down
        Select Case e
            Case F終了
                Me.Close()
            Case F中止
            Case F実行
        End Select
    End Sub
    Private Sub sub処理開始()
        gobjPassWord.ShowDialog()
        If gobjPassWord.mintPassWord <> gintIniSuperPassWord Then
            MsgBox("パスワードが違います。処理を終了します。")
            Me.Close()
        End If
    End Sub
End Class
