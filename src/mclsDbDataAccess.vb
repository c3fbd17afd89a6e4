' Wraps one OracleConnection for a caller: construct it, call pfcOpen, run commands through
' pfcGetTbl or pfcInsertTbl, then call pfcClose. Both command methods attach the shared connection
' to the given command and dispose the command afterwards, so callers must not reuse it. Failures
' are logged through gobjCommDB and reported as return values, not exceptions: False, Nothing or
' -1. Log lines that include the connection string pass it through pfcMaskConnStr first.
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports Oracle.DataAccess.Client

Public Class mclsDbDataAccess
    Private gstrIniオラクル As String = ""              'DB接続文字列
    Private gstrPGMID As String = ""                    'プログラムID

    Private gobjCommDB As clsCommDB.mclsCommDB = Nothing 'CommDB
    Private gobjDB As OracleConnection = Nothing       'データベース
    Public Sub New(ByVal objCommDB As clsCommDB.mclsCommDB, _
                   ByVal strIniオラクル As String, _
                   ByVal strPGMID As String)
        'コンストラクタ
        gobjCommDB = objCommDB
        gstrIniオラクル = strIniオラクル
        gstrPGMID = strPGMID
    End Sub

    ''' <summary>
    ''' Case-insensitive; it replaces everything after "password =" up to the next semicolon, e.g.
    ''' "User Id=a;Password=xyz;Data Source=d" becomes "User Id=a;Password=***;Data Source=d".
    ''' </summary>
    Private Function pfcMaskConnStr() As String
        'ログ用にパスワードを伏せる
        If gstrIniオラクル Is Nothing Then Return ""
        Return System.Text.RegularExpressions.Regex.Replace(gstrIniオラクル, "(?i)(password\s*=\s*)[^;]*", "$1***")
    End Function

    Public Function pfcOpen() As Boolean
        'オープン処理
        Try
            ' A failed Open leaves gobjDB set to an unopened connection, or to Nothing if the
            ' constructor threw; either way the caller gets False.
            gobjDB = New OracleConnection(gstrIniオラクル)
            gobjDB.Open()
        Catch ex As Exception
            gobjCommDB.psbログ出力ERR("データベース接続エラー," & gstrPGMID, _
                                        pfcMaskConnStr(), _
                                        Nothing)
            Return False
        End Try
        Return True
    End Function

    Public Function pfcClose() As Boolean
        'クローズ処理
        Try
            ' If pfcOpen never created a connection, gobjDB is Nothing, so this throws, the error
            ' is logged and the method returns False.
            gobjDB.Close()
            gobjDB.Dispose()
        Catch ex As Exception
            gobjCommDB.psbログ出力ERR("データベース切断エラー," & gstrPGMID, _
                                        pfcMaskConnStr(), _
                                        Nothing)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns a filled table, an empty table when no rows match, or Nothing when the query or the
    ''' clean-up fails.
    ''' </summary>
    Public Function pfcGetTbl(ByVal objCmd As OracleCommand) As DataTable
        '実行するSQL文と引数の構造体(Oracle).データテーブルに結果を返す(複数行)
        Dim objTable As DataTable = Nothing
        Dim objDa As OracleDataAdapter = Nothing
        Try
            objTable = New DataTable
            objCmd.Connection = gobjDB
            ' 128 * 1024 = 131072.
            objCmd.FetchSize = 128 * 1024
            objDa = New OracleDataAdapter(objCmd)
            objDa.Fill(objTable)
        Catch ex As Exception
            Dim strParam As String = ""
            ' Builds "name = value," for each parameter and appends it straight after the SQL
            ' text, e.g. ":ID = 5,:CD = A,".
            For i As Integer = 0 To objCmd.Parameters.Count - 1
                strParam = strParam & objCmd.Parameters(i).ToString & " = "
                strParam = strParam & Convert.ToString(objCmd.Parameters(i).Value) & ","
            Next
            gobjCommDB.psbログ出力ERR("データベース検索エラー," & gstrPGMID, _
                                        objCmd.CommandText & strParam, _
                                        Nothing)
            objTable = Nothing
        End Try

        Try
            ' Clean-up runs whether or not Fill succeeded; objDa is Nothing only if the failure
            ' came before it was created.
            If objDa IsNot Nothing Then
                objDa.Dispose()
            End If
            If objCmd IsNot Nothing Then
                objCmd.Dispose()
            End If
        Catch ex As Exception
            Dim strParam As String = ""
            For i As Integer = 0 To objCmd.Parameters.Count - 1
                strParam = strParam & objCmd.Parameters(i).ToString & " = "
                strParam = strParam & Convert.ToString(objCmd.Parameters(i).Value) & ","
            Next
            gobjCommDB.psbログ出力ERR("データベース検索例外エラー," & gstrPGMID, _
                                        objCmd.CommandText & strParam, _
                                        Nothing)
            ' A failed dispose discards even a successfully filled table.
            objTable = Nothing
        End Try

        Return objTable 'データセットを返す
    End Function

    ''' <summary>
    ''' Returns ExecuteNonQuery's count, or -1 when execution throws; mFrm在庫集計 treats -1 as failure.
    ''' </summary>
    Public Function pfcInsertTbl(ByVal objCmd As OracleCommand) As Integer
        '実行するSQL文と引数の構造体(Oracle).テーブルの更新用(登録した行数を返す)
        Dim intCount As Integer
        Try
            objCmd.Connection = gobjDB
            objCmd.FetchSize = 128 * 1024
            intCount = objCmd.ExecuteNonQuery
        Catch ex As Exception
            gobjCommDB.psbログ出力ERR("データベース登録エラー," & gstrPGMID, _
                                        objCmd.CommandText, _
                                        Nothing)
            intCount = -1
        End Try

        ' The command is disposed even after a failed execution; a failure here is logged but does
        ' not change the returned count.
        Try

            If objCmd IsNot Nothing Then
                objCmd.Dispose()
            End If
        Catch ex As Exception
            gobjCommDB.psbログ出力ERR("データベース登録例外エラー," & gstrPGMID, _
                                        objCmd.CommandText, _
                                        Nothing)
        End Try

        Return intCount
    End Function


End Class
