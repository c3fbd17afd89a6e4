Imports System.IO
Imports System.Text
Imports System.Xml.Serialization
Imports Oracle.DataAccess.Client

Namespace Global.clsCommDB

    ''' <summary>
    ''' 共通処理クラス：端末設定(INI\初期設定.xml)、データベース接続、システム日付、文書管理連番、
    ''' メッセージ、ログ、書出し先の選択とファイル書込み
    ''' </summary>
    Public Class mclsCommDB

        '端末設定(初期設定.xml の各項目)
        Public Class XmlIniData
            ''' <summary>
            ''' XmlSerializer maps each public field to an XML element of the same name in 初期設定.xml.
            ''' A missing element leaves its field Nothing.
            ''' </summary>
            Public Xml会社 As String
            Public Xml店舗 As String
            Public Xml名称 As String
            Public Xml端末 As String
            Public Xml端末名称 As String
            Public Xml担当者 As String
            Public Xml複数起動 As String
            Public Xmlオラクル As String
            Public XmlCSV_READ_PATH As String
            Public XmlCSV_READ_PATHLast As String
            Public XmlCSV_READ_Last As String
            Public XmlCSV_WRITE_PATH As String
            Public XmlCSV_WRITE_PATHLast As String
            Public XmlCSV_WRITE_Last As String
            Public XmlEXCEL_PATH As String
            Public XmlPDF_PATH As String
            Public XmlLOG_PATH As String
            Public XmlLOG As String
            Public Xml端末Level As String
            Public Xml担当Level As String
            Public XmlメンテMode As String
            Public Xml実行チェック As String
            Public XmlSuperPassWord As String
            Public XmlPrintNo As String
            Public Xml検索 As String
            Public Xml処理店舗 As String
            Public Xmlプリンター As String
            Public Xml週開始曜日 As String
            Public Xml下代表示 As String
            Public XmlTotalPage As String
            Public Xml画面解像度 As String
        End Class

        ''' <summary>
        ''' Appended to the application folder or the separate folder chosen by gintSYS_TYPE (see
        ''' fncINI_File).
        ''' </summary>
        Private Const mstrINI_File As String = "\INI\初期設定.xml"
        ''' <summary>
        ''' The same Shift_JIS encoding is used to read and write the settings file, the log files
        ''' and CSV output.
        ''' </summary>
        Private mShift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")

        ''' <summary>
        ''' Replaced as a whole by pfc共通開始 and written back as a whole by psb共通終了; changes made in
        ''' between are saved at that point.
        ''' </summary>
        Public Xml初期設定 As New XmlIniData
        Public gintSYS_TYPE As Integer                  '1:導入(個別フォルダ) それ以外:カレントフォルダ
        Public mstrSYSTEM_DIR As String = ""            '個別フォルダ
        Public mstrPATH As String = ""                  'アプリケーションフォルダ

        Public mcnnMate As OracleConnection

        Public mintSYSDATE As Integer                   'システム日付(yyyyMMdd)
        Public mintSYSDATE_Time As Integer              'システム時刻(HHmmss)
        Public mintPrintSEQ_999 As Integer              '文書管理連番
        Public mstrMsg_1 As String = ""                 'メッセージ

        '書出し先(ＣＳＶ・ＰＤＦ)
        Public mstrCSV_Write_Title As String = ""
        Public mstrCSV_Write_Path As String = ""
        Public mstrCSV_Write_Name As String = ""
        Public mstrCSV_Write_Filter As String = ""
        Public mstrCSV_Write_Filter_Chk As String = ""
        Public mstrCSV_Write_File_Name As String = ""
        Public mintCSV_Write_Status As Integer          '0:書出し 1:キャンセル 2:使用中 3:エラー

        '****************************************************************************************************
        '機能      : 共通開始処理（端末設定の読込）
        '返り値    : True<Sucsess>,False<Error>
        '****************************************************************************************************
        Public Function pfc共通開始(ByVal objForm As Form) As Boolean
            Try
                ' mstrPATH, mstrSYSTEM_DIR and gintSYS_TYPE must be set before this call, because
                ' they decide which file is opened.
                Using objReader As New StreamReader(fncINI_File(), mShift_JIS)
                    Xml初期設定 = CType(New XmlSerializer(GetType(XmlIniData)).Deserialize(objReader), XmlIniData)
                End Using
            Catch ex As Exception
                ' On failure Xml初期設定 keeps its previous value, which is empty fields for a new
                ' instance.
                psbログ出力ERR("共通開始エラー", fncINI_File(), ex)
                Return False
            End Try
            Return True
        End Function

        '****************************************************************************************************
        '機能      : 共通終了処理（端末設定の書戻し）
        '****************************************************************************************************
        Public Sub psb共通終了()
            Try
                ' Append is False, so the file is overwritten with the current values.
                Using objWriter As New StreamWriter(fncINI_File(), False, mShift_JIS)
                    Call New XmlSerializer(GetType(XmlIniData)).Serialize(objWriter, Xml初期設定)
                End Using
            Catch ex As Exception
                psbログ出力ERR("共通終了エラー", fncINI_File(), ex)
            End Try
        End Sub

        Private Function fncINI_File() As String
            If gintSYS_TYPE = 1 Then
                Return mstrSYSTEM_DIR & mstrINI_File
            End If
            Return mstrPATH & mstrINI_File
        End Function

        '****************************************************************************************************
        '機能      : データベース接続
        '返り値    : True<Sucsess>,False<Error>
        '****************************************************************************************************
        Public Function pfcDBOpen() As Boolean
            Try
                ' The connection string comes from the settings file, so pfc共通開始 must run first.
                ' If Open fails, mcnnMate may still hold the unopened connection.
                mcnnMate = New OracleConnection(Xml初期設定.Xmlオラクル)
                mcnnMate.Open()
            Catch ex As Exception
                psbログ出力ERR("データベース接続エラー", "", ex)
                Return False
            End Try
            Return True
        End Function

        '****************************************************************************************************
        '機能      : システム日付・時刻取得
        '****************************************************************************************************
        Public Sub pfcGetSysdate()
            ' Reading Now once keeps the date and the time from the same moment. As integers,
            ' leading zeros are lost, so 09:30:15 becomes 93015.
            Dim dtmNow As DateTime = Now
            mintSYSDATE = CInt(dtmNow.ToString("yyyyMMdd"))
            mintSYSDATE_Time = CInt(dtmNow.ToString("HHmmss"))
        End Sub

        '****************************************************************************************************
        '機能      : 文書管理連番取得（データベースの連番を１つ進めて取得する）
        '****************************************************************************************************
        Public Sub pfcGetRrinrSEQ_999()
            ' SEQ is increased in every row of RRINR, and then the first row returned is read.
            ' Database errors are not caught here and reach the caller.
            Using objCmd As New OracleCommand("UPDATE RRINR SET SEQ = SEQ + 1")
                objCmd.Connection = mcnnMate
                objCmd.ExecuteNonQuery()
            End Using
            Using objCmd As New OracleCommand("SELECT SEQ FROM RRINR")
                objCmd.Connection = mcnnMate
                Dim objDR As OracleDataReader = objCmd.ExecuteReader()
                ' When no row comes back, mintPrintSEQ_999 keeps its previous value.
                If objDR.Read() Then
                    mintPrintSEQ_999 = CInt(objDR.Item("SEQ"))
                End If
                objDR.Close()
            End Using
        End Sub

        '****************************************************************************************************
        '機能      : メッセージ取得（intFrom のメッセージを mstrMsg_1 へ）
        '返り値    : True<あり>,False<なし>
        '****************************************************************************************************
        Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
            Try
                ' Only intFrom is used in the lookup.
                Using objCmd As New OracleCommand("SELECT MSG FROM MSG WHERE CD = :CD")
                    objCmd.Connection = mcnnMate
                    objCmd.Parameters.Add("CD", OracleDbType.Int32, intFrom, ParameterDirection.Input)
                    Dim objDR As OracleDataReader = objCmd.ExecuteReader()
                    ' The function's return value is set through its own name. When no row
                    ' matches, it is False and mstrMsg_1 keeps its previous text.
                    FncGET_MSG = objDR.Read()
                    If FncGET_MSG Then
                        mstrMsg_1 = CStr(objDR.Item("MSG"))
                    End If
                    objDR.Close()
                End Using
            Catch ex As Exception
                psbログ出力ERR("メッセージ取得エラー", CStr(intFrom), ex)
                Return False
            End Try
        End Function

        '****************************************************************************************************
        '機能      : ログ出力（XmlLOG = "1" の時のみ）
        '****************************************************************************************************
        Public Sub psbログ出力(ByVal strText As String)
            ' Ordinary logging is switched on only by "1"; error logging through psbログ出力ERR is
            ' always written.
            If Xml初期設定.XmlLOG = "1" Then
                subLog_Write(strText)
            End If
        End Sub

        '****************************************************************************************************
        '機能      : エラーログ出力
        '****************************************************************************************************
        Public Sub psbログ出力ERR(ByVal strTitle As String, ByVal strDetail As String, ByVal ex As Exception)
            ' Produces a comma-separated line such as "ERR,title,detail,message"; the message part
            ' is left out when ex is Nothing.
            Dim strText As String = "ERR," & strTitle & "," & strDetail
            If ex IsNot Nothing Then
                strText = strText & "," & ex.Message
            End If
            subLog_Write(strText)
        End Sub

        Private Sub subLog_Write(ByVal strText As String)
            Try
                ' A missing LOG_PATH is treated as empty, so the log goes to the application
                ' folder. Path.Combine uses LOG_PATH alone when it is an absolute path.
                Dim strDir As String = Path.Combine(mstrPATH, If(Xml初期設定.XmlLOG_PATH, ""))
                Directory.CreateDirectory(strDir)
                ' One file per day, named by the date, and each line starts with a timestamp.
                File.AppendAllText(Path.Combine(strDir, Format(Now, "yyyyMMdd") & ".log"), _
                                   Format(Now, "yyyy/MM/dd HH:mm:ss") & "," & strText & vbCrLf, mShift_JIS)
            Catch ex As Exception
                'ログが書けなくても処理は続ける
            End Try
        End Sub

        '****************************************************************************************************
        '機能      : 書出し先選択（保存ダイアログ）
        '
        '機能説明  : mintCSV_Write_Status 0:書出し 1:キャンセル 2:ファイル使用中 3:その他エラー
        '****************************************************************************************************
        Public Sub pfcCSV_Write_Main()
            Try
                ' The previous folder and file name are offered as starting values.
                Using dlgSave As New SaveFileDialog
                    dlgSave.Title = mstrCSV_Write_Title
                    dlgSave.InitialDirectory = mstrCSV_Write_Path
                    dlgSave.FileName = mstrCSV_Write_Name
                    dlgSave.Filter = mstrCSV_Write_Filter
                    If dlgSave.ShowDialog() <> DialogResult.OK Then
                        mintCSV_Write_Status = 1
                        Return
                    End If
                    mstrCSV_Write_File_Name = dlgSave.FileName
                End Using
                ' The extension is added when missing, compared without regard to case; for
                ' example "data" with ".csv" becomes "data.csv".
                If Not mstrCSV_Write_File_Name.EndsWith(mstrCSV_Write_Filter_Chk, StringComparison.OrdinalIgnoreCase) Then
                    mstrCSV_Write_File_Name = mstrCSV_Write_File_Name & mstrCSV_Write_Filter_Chk
                End If
                ' Remembers the chosen folder so the next dialog opens there.
                mstrCSV_Write_Path = Path.GetDirectoryName(mstrCSV_Write_File_Name)
                '既存ファイルが他で開かれていないか
                If File.Exists(mstrCSV_Write_File_Name) Then
                    ' Opening an existing file with FileShare.None fails if another program has it
                    ' open. The stream is closed at once, so the file is left unchanged.
                    Using objFs As New FileStream(mstrCSV_Write_File_Name, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                    End Using
                End If
                mintCSV_Write_Status = 0
            Catch ex As IOException
                ' Any IOException, including a locked file, gives status 2; other exceptions are
                ' logged and give 3.
                mintCSV_Write_Status = 2
            Catch ex As Exception
                psbログ出力ERR("書出し先選択エラー", mstrCSV_Write_File_Name, ex)
                mintCSV_Write_Status = 3
            End Try
        End Sub

        '****************************************************************************************************
        '機能      : ファイル書込み  blnContinue False:新規作成して書込む True:追記して改行する
        '返り値    : True<Sucsess>,False<Error>
        '****************************************************************************************************
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnContinue As Boolean, ByVal strText As String) As Boolean
            Try
                ' An appended text gets CRLF after it, but a new file gets its text with no line
                ' break after it. The caller supplies any separator needed after the first write.
                If blnContinue Then
                    File.AppendAllText(mstrCSV_Write_File_Name, strText & vbCrLf, mShift_JIS)
                Else
                    ' Overwrites any existing file at the chosen path.
                    File.WriteAllText(mstrCSV_Write_File_Name, strText, mShift_JIS)
                End If
            Catch ex As Exception
                ' The program ID is added to the log title so the failing program can be found;
                ' the caller only gets False.
                psbログ出力ERR("ファイル書込みエラー," & strPGMID, mstrCSV_Write_File_Name, ex)
                Return False
            End Try
            Return True
        End Function

    End Class

End Namespace
