Namespace Global.cls画面

    ''' <summary>
    ''' 画面クラス：画面解像度の設定("幅x高さ" 例 1024x768)から帳票画面の位置・大きさ・倍率を決める
    ''' </summary>
    Public Class mcls画面
        Public Pint画面解像度 As String = ""
        Public PintStartPosition As Integer         '0:中央 1:位置指定(0,0)
        Public PintFrmWidth As Integer
        Public PintFrmHeight As Integer
        Public PintVewWidth As Integer
        Public PintVewHeight As Integer
        Public PdecZoom As Decimal

        Public Sub sub画面Check()
            ' Appending "" turns Nothing into an empty string, and LCase lets "1280X1024" split on
            ' the lowercase x.
            Dim strWK() As String = Split(LCase(Pint画面解像度 & ""), "x")
            Dim intWidth As Integer = 1024
            Dim intHeight As Integer = 768
            ' Anything but exactly two positive parts, such as "800" or "0x600", keeps the
            ' 1024x768 default.
            If UBound(strWK) = 1 AndAlso Val(strWK(0)) > 0 AndAlso Val(strWK(1)) > 0 Then
                intWidth = CInt(Val(strWK(0)))
                intHeight = CInt(Val(strWK(1)))
            End If
            '画面より大きい場合は左上から表示
            If intWidth >= Screen.PrimaryScreen.Bounds.Width Then
                PintStartPosition = 1
            Else
                PintStartPosition = 0
            End If
            PintFrmWidth = intWidth
            PintFrmHeight = intHeight
            PintVewWidth = intWidth - 16
            PintVewHeight = intHeight - 40
            ' The zoom is the width relative to 1024: for example, 1280 gives 1.25.
            PdecZoom = CDec(intWidth / 1024)
        End Sub
    End Class

End Namespace
