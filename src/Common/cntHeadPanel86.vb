Namespace Global.cntHaedPanel86

    ''' <summary>
    ''' 帳票ヘッダーパネル（画面上部の見出し）
    ''' mcntHP_NAME(0) タイトル, (1) プログラムID, (2) バージョン,
    ''' (3)～(8) 店舗・端末・担当者の見出しと値, (11) プリンター
    ''' </summary>
    Public Class cntHeadPanel86
        Inherits System.Windows.Forms.UserControl

        ''' <summary>
        ''' Changing these strings alone does not update the screen; mcntHP_Disp copies them onto
        ''' the labels.
        ''' </summary>
        Public mcntHP_NAME(11) As String            '表示文字列

        Private mlblName(11) As Label               '表示ラベル

        Public Sub New()
            Dim i As Integer

            Me.BackColor = Color.FromArgb(210, 225, 245)
            Me.BorderStyle = BorderStyle.Fixed3D
            Me.Size = New Size(800, 80)
            Me.TabStop = False

            ' Every label is created before any is positioned, so labels 9 and 10 exist and are
            ' cleared by mcntHP_Disp even if no caller fills them.
            For i = 0 To 11
                mlblName(i) = New Label
                mlblName(i).AutoSize = False
                mlblName(i).BackColor = Color.Transparent
                Me.Controls.Add(mlblName(i))
            Next i

            'タイトル（中央）
            mlblName(0).Font = New Font(Me.Font.FontFamily, 16.0!, FontStyle.Bold)
            mlblName(0).TextAlign = ContentAlignment.MiddleCenter
            ' The title spans x 150 to 550, between the left column, which ends at 126, and the
            ' right block, which starts at 590.
            mlblName(0).SetBounds(150, 18, 400, 34)
            'プログラムID・バージョン（左上）
            mlblName(1).SetBounds(6, 4, 120, 18)
            mlblName(2).SetBounds(6, 22, 120, 18)
            '日付等の予備（左下）
            mlblName(9).SetBounds(6, 40, 120, 18)
            mlblName(10).SetBounds(6, 58, 120, 18)
            '店舗・端末・担当者（右上）
            mlblName(3).SetBounds(590, 4, 80, 18)
            ' In the right block, captions 3, 5 and 7 sit at x 590 and values 4, 6 and 8 sit at x
            ' 670, one pair per 18-pixel row.
            mlblName(4).SetBounds(670, 4, 120, 18)
            mlblName(5).SetBounds(590, 22, 80, 18)
            mlblName(6).SetBounds(670, 22, 120, 18)
            mlblName(7).SetBounds(590, 40, 80, 18)
            mlblName(8).SetBounds(670, 40, 120, 18)
            'プリンター（下段）
            mlblName(11).SetBounds(150, 58, 640, 18)
            ' Right alignment makes the printer text end near x 790, at the panel's right side.
            mlblName(11).TextAlign = ContentAlignment.MiddleRight

            mcntHP_Init()
        End Sub

        ''' <summary>
        ''' 表示文字列の初期化
        ''' </summary>
        Public Sub mcntHP_Init()
            Dim i As Integer

            ' Only the strings are cleared; the labels keep their old text until mcntHP_Disp runs.
            For i = 0 To 11
                mcntHP_NAME(i) = ""
            Next i
        End Sub

        ''' <summary>
        ''' 表示文字列をパネルへ表示
        ''' </summary>
        Public Sub mcntHP_Disp()
            Dim i As Integer

            For i = 0 To 11
                mlblName(i).Text = mcntHP_NAME(i)
            Next i
            ' Repaints immediately, so the new header shows even before control returns to the
            ' message loop.
            Me.Refresh()
        End Sub

    End Class

End Namespace
