Namespace Global.NnsTextBox

    ''' <summary>
    ''' 範囲入力用テキストボックス（プリント範囲の From/To 項目はこの型）
    ''' </summary>
    Public Class NnsTextBox
        Inherits System.Windows.Forms.TextBox

    End Class

End Namespace
