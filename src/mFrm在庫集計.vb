' Shows a progress bar while running a caller-supplied list of OracleCommand objects through
' mclsDbDataAccess.pfcInsertTbl, then closes with a DialogResult for the caller to read. Work
' starts in Shown, so the form is visible before the first command. The Cancel button sets a flag
' that the loop checks after each command.
Option Explicit On

Imports Oracle.DataAccess.Client

''' <summary>
''' Runs the commands in list order on one connection. The result is OK when all succeed, Abort
''' on the first failure and Cancel when the user stops it between commands.
''' </summary>
Public Class mFrm在庫集計
    Private gstrIniオラクル As String = ""              'DB接続文字列
    Private gstrPGMID As String = ""                    'プログラムID

    Private gobjCommDB As clsCommDB.mclsCommDB = Nothing 'CommDB
    Private glstCmd As List(Of OracleCommand) = Nothing
    Private gblnCancel As Boolean = False

    Public Sub New(ByVal objCommDB As clsCommDB.mclsCommDB, _
                   ByVal strIniオラクル As String, _
                   ByVal strPGMID As String, _
                   ByVal lstCmd As List(Of OracleCommand))
        'コンストラクタ
        gobjCommDB = objCommDB
        gstrIniオラクル = strIniオラクル
        gstrPGMID = strPGMID
        glstCmd = lstCmd
        ' この呼び出しは、 Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

    Private Sub mFrm在庫集計_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Dim objDB As mclsDbDataAccess = Nothing
        ' One bar step per command, so after the last command Value equals Maximum.
        pbrsyori.Maximum = glstCmd.Count
        Try
            objDB = New mclsDbDataAccess(gobjCommDB, _
                                         gstrIniオラクル, _
                                         gstrPGMID)
            '接続
            If objDB.pfcOpen = False Then
                Me.DialogResult = DialogResult.Abort
                Me.Close()
                Return
            End If
            pbrsyori.Value = 0
            ' Pumps messages so the bar repaints and a Cancel click can run between commands; a
            ' command already executing still finishes.
            System.Windows.Forms.Application.DoEvents()
            For Each objCmd As OracleCommand In glstCmd
                ' pfcInsertTbl returns -1 when execution throws, and it disposes each command, so
                ' the list cannot be run again.
                If objDB.pfcInsertTbl(objCmd) = -1 Then
                    Me.DialogResult = DialogResult.Abort
                    Me.Close()
                    Return
                End If
                pbrsyori.Value += 1
                System.Windows.Forms.Application.DoEvents()
                If gblnCancel Then
                    Me.DialogResult = DialogResult.Cancel
                    Return
                End If
            Next
        Catch ex As Exception
            ' The exception text is not logged, only the program ID.
            gobjCommDB.psbログ出力ERR("データベース例外エラー," & gstrPGMID, _
                                        "", _
                                        Nothing)
            Me.DialogResult = DialogResult.Abort
            Me.Close()
            Return
        Finally
            ' Runs on every exit from the Try, including each early Return, so the connection is
            ' released on all paths.
            If objDB IsNot Nothing Then
                objDB.pfcClose()
            End If
        End Try
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        MsgBox("処理中断が宣言されました.")
        gobjCommDB.psbログ出力("ユーザーキャンセルされました。")
        ' The flag takes effect at the next check in the Shown loop, after the current command
        ' completes.
        gblnCancel = True
        Me.Close()
    End Sub
End Class
