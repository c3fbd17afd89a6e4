''' <summary>
''' Progress dialog that runs each given OracleCommand over one mclsDbDataAccess connection opened
''' in Shown. It stores every result table in glstDT at its command's index and reports the outcome
''' through DialogResult: OK when all commands succeed, Abort on a failed open, a Nothing table or
''' an exception, and Cancel after the cancel button sets its flag. The private fields shadow the
''' module globals of the same names inside this class.
''' </summary>
Public Class mFrm集計中
    Private gstrIniオラクル As String = ""
    Private gstrPGMID As String = ""
    Private gobjCommDB As clsCommDB.mclsCommDB = Nothing
    Private glstCmd As List(Of Oracle.DataAccess.Client.OracleCommand) = Nothing
    Public glstDT As List(Of DataTable) = Nothing
    Private gblnCancel As Boolean = False


    Public Sub New(ByVal objCommDB As clsCommDB.mclsCommDB, ByVal strIniオラクル As String, ByVal strPGMID As String, ByVal lstCmd As List(Of Oracle.DataAccess.Client.OracleCommand))

        gobjCommDB = objCommDB
        gstrIniオラクル = strIniオラクル
        gstrPGMID = strPGMID
        glstCmd = lstCmd

        ' Filled with one Nothing per command so the Shown loop can assign results by index. Slots
        ' for commands that are never reached stay Nothing.
        glstDT = New List(Of DataTable)

        For Each cmd As Oracle.DataAccess.Client.OracleCommand In glstCmd
            glstDT.Add(Nothing)
        Next

        InitializeComponent()
    End Sub

    Private Sub mFrm集計中_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Dim objDb As mclsDbDataAccess = Nothing

        pbrsyori.Maximum = glstCmd.Count

        Try

            objDb = New mclsDbDataAccess(gobjCommDB, gstrIniオラクル, gstrPGMID)

            If Not objDb.pfcOpen Then
                Me.DialogResult = DialogResult.Abort
                Me.Close()
                Exit Sub
            End If

            pbrsyori.Value = 0

            Application.DoEvents()

            ' pbrsyori.Value doubles as the glstDT index, which keeps each result aligned with its
            ' command. DoEvents lets a cancel click run between commands.
            For Each cmd As Oracle.DataAccess.Client.OracleCommand In glstCmd
                glstDT(pbrsyori.Value) = objDb.pfcGetTbl(cmd)
                If glstDT(pbrsyori.Value) Is Nothing Then
                    Me.DialogResult = DialogResult.Abort
                    Me.Close()
                    Exit Sub
                End If

                pbrsyori.Value += 1
                Application.DoEvents()

                If gblnCancel Then
                    Me.DialogResult = DialogResult.Cancel
                    Exit Sub
                End If

            Next

        Catch ex As Exception
            gobjCommDB.psbログ出力ERR("データベース例外エラー," & gstrPGMID, "", Nothing)
            Me.DialogResult = DialogResult.Abort
            Me.Close()
            Exit Sub
        Finally
            If Not objDb Is Nothing Then objDb.pfcClose()
        End Try

        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        MsgBox("処理中断が宣言されました.")
        gobjCommDB.psbログ出力("ユーザーキャンセルされました。")
        gblnCancel = True
        Me.Close()

    End Sub
End Class
