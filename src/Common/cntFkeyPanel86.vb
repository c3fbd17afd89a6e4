Namespace Global.cntFkeyPanel86

    ''' <summary>
    ''' ファンクションキーパネル（画面下部）
    ''' キー 1～12 が F1～F12、13～24 が Shift+F1～F12。上段に 1～12、下段に 13～24、
    ''' 最下段にメッセージと進行状況バーを表示する。
    ''' </summary>
    Public Class cntFkeyPanel86
        Inherits System.Windows.Forms.UserControl

        ''' <summary>
        ''' Keys use indexes 1 to 24; mcntFP_Init resets index 0 as well, but no button reads it.
        ''' </summary>
        Public mcntFPintF_FUNC(24) As Boolean       'キー使用可否
        Public mcntFPstrL_NAME(24) As String        'キー名（F1 等）
        Public mcntFPstrB_NAME(24) As String        'ボタン名称
        Public mcntFPcolBColor(24) As Color         'ボタン背景色
        Public mcntFPcolFColor(24) As Color         'ボタン文字色
        Public mcntFPstrMsg As String               'メッセージ
        ''' <summary>
        ''' Callers set both values, then call cntsubFP_Disp(6); the bar is changed only by that
        ''' call.
        ''' </summary>
        Public mcntFPintPbar(1) As Integer          '(0) 最大値, (1) 現在値

        ''' <summary>
        ''' 使用可能なキーが押された（ボタンがクリックされた）時に発生
        ''' </summary>
        Public Event cntFkey_Down(ByVal e As Integer)

        Private mbtnFkey(24) As FkeyButton          'キーボタン
        Private mlblMsg As Label                    'メッセージ表示
        Private mpbrBar As ProgressBar              '進行状況

        ''' <summary>
        ''' フォーカスを取らないボタン（クリックで入力項目のチェックが走らないように）
        ''' </summary>
        Private Class FkeyButton
            Inherits Button

            Public Sub New()
                ' Because the button cannot be selected, clicking it leaves focus on the current
                ' input control.
                Me.SetStyle(ControlStyles.Selectable, False)
                Me.TabStop = False
            End Sub
        End Class

        Public Sub New()
            Dim i As Integer

            Me.Size = New Size(800, 93)
            Me.TabStop = False

            For i = 1 To 24
                mbtnFkey(i) = New FkeyButton
                ' Tag holds the key number that subFkey_Click passes on. Example: key 6 gives
                ' column 5 and group 1, so x = 4 + 325 + 4 = 333; key 18 gets the same x in row 1
                ' at y = 35.
                mbtnFkey(i).Tag = i
                'ボタン配置（4個ずつ間隔をあける）
                mbtnFkey(i).SetBounds(4 + ((i - 1) Mod 12) * 65 + (((i - 1) Mod 12) \ 4) * 4, 1 + ((i - 1) \ 12) * 34, 63, 33)
                mbtnFkey(i).Font = New Font(Me.Font.FontFamily, 8.0!)
                AddHandler mbtnFkey(i).Click, AddressOf subFkey_Click
                Me.Controls.Add(mbtnFkey(i))
            Next i

            mlblMsg = New Label
            mlblMsg.AutoSize = False
            mlblMsg.BorderStyle = BorderStyle.Fixed3D
            mlblMsg.BackColor = Color.White
            mlblMsg.ForeColor = Color.Red
            mlblMsg.TextAlign = ContentAlignment.MiddleLeft
            mlblMsg.SetBounds(4, 69, 590, 22)
            Me.Controls.Add(mlblMsg)

            mpbrBar = New ProgressBar
            mpbrBar.SetBounds(600, 69, 192, 22)
            Me.Controls.Add(mpbrBar)

            ' Init fills only the arrays; the buttons stay blank and keep their default enabled
            ' state until cntsubFP_Disp(1) copies the arrays onto them.
            mcntFP_Init()
        End Sub

        ''' <summary>
        ''' 全キー・メッセージ・進行状況の初期化
        ''' </summary>
        Public Sub mcntFP_Init()
            Dim i As Integer

            For i = 0 To 24
                mcntFPintF_FUNC(i) = False
                mcntFPstrL_NAME(i) = ""
                mcntFPstrB_NAME(i) = ""
                mcntFPcolBColor(i) = SystemColors.Control
                mcntFPcolFColor(i) = Color.Black
            Next i
            mcntFPstrMsg = ""
            mcntFPintPbar(0) = 0
            mcntFPintPbar(1) = 0
        End Sub

        ''' <summary>
        ''' 表示処理  1:キーボタン  5:メッセージ  6:進行状況バー
        ''' </summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Dim i As Integer

            ' Any other mode number changes nothing and only repaints.
            Select Case intMode
                Case 1      'キーボタン
                    For i = 1 To 24
                        With mbtnFkey(i)
                            ' The key name goes on the first line of the button and the caption on
                            ' the second.
                            .Text = mcntFPstrL_NAME(i) & vbCrLf & mcntFPstrB_NAME(i)
                            .BackColor = mcntFPcolBColor(i)
                            .ForeColor = mcntFPcolFColor(i)
                            ' A disabled button cannot be clicked, and cntFkey_Down_Chk checks the
                            ' same flag again, so a disabled key never raises the event.
                            .Enabled = mcntFPintF_FUNC(i)
                        End With
                    Next i

                Case 5      'メッセージ
                    mlblMsg.Text = mcntFPstrMsg

                Case 6      '進行状況バー
                    ' Negative numbers become 0, and the current value is capped at the maximum,
                    ' because ProgressBar throws for a Value outside its range. Example: max 10
                    ' and current 12 show 10.
                    mpbrBar.Maximum = Math.Max(mcntFPintPbar(0), 0)
                    mpbrBar.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), mpbrBar.Maximum)

            End Select
            ' Refresh repaints at once, so messages and progress appear even inside a long loop
            ' that does not return to the message loop.
            Me.Refresh()
        End Sub

        ''' <summary>
        ''' キー番号 intKey が使用可能なら cntFkey_Down を発生させる
        ''' </summary>
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            ' Numbers outside 1 to 24, including 0, are ignored before the flag array is indexed.
            If intKey < 1 Or intKey > 24 Then Exit Sub
            If mcntFPintF_FUNC(intKey) = True Then
                ' Clicks and keyboard-driven calls reach this same point, so handlers receive 1 to
                ' 24 from either source.
                RaiseEvent cntFkey_Down(intKey)
            End If
        End Sub

        Private Sub subFkey_Click(ByVal sender As Object, ByVal e As EventArgs)
            cntFkey_Down_Chk(CInt(CType(sender, Button).Tag))
        End Sub

    End Class

End Namespace

Namespace Global.cntFkeyPanel

    ''' <summary>
    ''' 旧名称のファンクションキーパネル（内容は cntFkeyPanel86 と同じ）
    ''' </summary>
    Public Class cntFkeyPanel
        Inherits Global.cntFkeyPanel86.cntFkeyPanel86

    End Class

End Namespace
