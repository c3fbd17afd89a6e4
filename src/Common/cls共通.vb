Namespace Global.cls共通

    ''' <summary>
    ''' 日付管理クラス：締日(mint締日 0 または 28 以上は月末)で区切った期間の初日・末日を求める
    ''' </summary>
    Public Class mCls日付管理
        Public mint週開始 As Integer            '週開始曜日
        Public mint期首 As Integer              '期首月
        Public mint締日 As Integer              '締日
        Public mintStartDate As Integer         '開始日付(yyyyMMdd)
        Public mintEndDate As Integer           '終了日付(yyyyMMdd)
        Public mintStart月日付 As Integer       '期間初日(yyyyMMdd)
        Public mintEnd月日付 As Integer         '期間末日(yyyyMMdd)

        '****************************************************************************************************
        '機能      : 開始日付から終了日付までを含む締め期間の初日・末日を求める
        '****************************************************************************************************
        Public Function Fnc日付範囲取得() As Boolean
            ' Example with 締日 20: start 20240315 is not after day 20, so its period starts on
            ' 2024-03-21 minus one month, giving 20240221.
            mintStart月日付 = CInt(fnc締め期間初日(fnc日付(mintStartDate)).ToString("yyyyMMdd"))
            ' The end is the next period start less one day: end 20240315 with 締日 20 gives
            ' 20240221 plus one month minus one day, which is 20240320.
            mintEnd月日付 = CInt(fnc締め期間初日(fnc日付(mintEndDate)).AddMonths(1).AddDays(-1).ToString("yyyyMMdd"))
            Return True
        End Function

        ''' <summary>
        ''' Recomputes from the same fields, so it returns the same dates as Fnc日付範囲取得.
        ''' </summary>
        Public Function Fnc年月範囲取得() As Boolean
            Return Fnc日付範囲取得()
        End Function

        ''' <summary>
        ''' Splits yyyyMMdd into year, month and day; an impossible value such as month 13 makes the
        ''' Date constructor throw.
        ''' </summary>
        Private Function fnc日付(ByVal intDate As Integer) As Date
            Return New Date(intDate \ 10000, (intDate \ 100) Mod 100, intDate Mod 100)
        End Function

        '日付を含む締め期間の初日（締日の翌日、月末締めは１日）
        Private Function fnc締め期間初日(ByVal dtmDate As Date) As Date
            ' Values of 0 or less, and 28 or more, mean month-end closing, so the period is the
            ' calendar month; below 28, 締日 + 1 is at most 28, which exists in every month.
            If mint締日 <= 0 Or mint締日 >= 28 Then
                Return New Date(dtmDate.Year, dtmDate.Month, 1)
            End If
            ' Example: day 25 with 締日 20 lies in the period that began on the 21st of the same
            ' month.
            If dtmDate.Day > mint締日 Then
                Return New Date(dtmDate.Year, dtmDate.Month, mint締日 + 1)
            End If
            Return New Date(dtmDate.Year, dtmDate.Month, mint締日 + 1).AddMonths(-1)
        End Function
    End Class

    ''' <summary>
    ''' パスワード入力画面：入力された数字を mintPassWord に返す
    ''' </summary>
    Public Class mFrmPassWord
        Inherits Form

        Public mintPassWord As Integer
        Private WithEvents txtPassWord As New TextBox
        Private WithEvents btnOK As New Button

        Public Sub New()
            Me.Text = "パスワード"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ControlBox = False
            Me.ClientSize = New Size(240, 80)
            txtPassWord.PasswordChar = "*"c
            txtPassWord.SetBounds(20, 15, 200, 20)
            btnOK.Text = "ＯＫ"
            btnOK.SetBounds(80, 45, 80, 25)
            Me.Controls.Add(txtPassWord)
            Me.Controls.Add(btnOK)
            Me.AcceptButton = btnOK
        End Sub

        Private Sub mFrmPassWord_Shown(sender As Object, e As EventArgs) Handles Me.Shown
            ' Cleared on every Shown, so a reused dialog does not show the previous entry.
            txtPassWord.Text = ""
            txtPassWord.Focus()
        End Sub

        Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
            ' Val reads leading digits only, so empty or non-numeric text gives 0; a number beyond
            ' the Integer range makes CInt throw.
            mintPassWord = CInt(Val(txtPassWord.Text))
            ' Setting DialogResult closes a dialog shown with ShowDialog and hands OK to the
            ' caller.
            Me.DialogResult = DialogResult.OK
        End Sub
    End Class

End Namespace
