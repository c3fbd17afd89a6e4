Imports Oracle.DataAccess.Client

Namespace Global.clsSYSTM

    ''' <summary>
    ''' システムテーブル(SYSTM)クラス：会社ごとの期首月と締日
    ''' </summary>
    Public Class mclsSYSTM

        Public Structure SYSTM項目
            Public mintKAISYA As Integer            '会社
            Public mintHAJIME As Integer            '期首月
            Public mintSIME As Integer              '締日
        End Structure

        Public mcnnMate As OracleConnection
        ''' <summary>
        ''' Only element 0 is used: its mintKAISYA is the input key, and HAJIME and SIME are written
        ''' back into the same element.
        ''' </summary>
        Public mudtSYSTM(0) As SYSTM項目

        Public Sub subシステム_Clear_All()
            ' ReDim without Preserve zeroes element 0, company included, so mintKAISYA must be set
            ' again before fncシステム_get.
            ReDim mudtSYSTM(0)
        End Sub

        '****************************************************************************************************
        '機能      : mudtSYSTM(0).mintKAISYA の SYSTM 行を読む
        '返り値    : True<あり>,False<なし>
        '****************************************************************************************************
        Public Function fncシステム_get() As Boolean
            Using objCmd As New OracleCommand("SELECT HAJIME, SIME FROM SYSTM WHERE KAISYA = :KAISYA")
                objCmd.Connection = mcnnMate
                objCmd.Parameters.Add("KAISYA", OracleDbType.Int32, mudtSYSTM(0).mintKAISYA, ParameterDirection.Input)
                Dim objDR As OracleDataReader = objCmd.ExecuteReader()
                ' Read gives False when no row matches, and the old HAJIME and SIME are then kept;
                ' if several rows match, only the first is used.
                fncシステム_get = objDR.Read()
                If fncシステム_get Then
                    ' CInt on a DBNull value throws, so a null HAJIME or SIME ends the call with
                    ' an exception.
                    mudtSYSTM(0).mintHAJIME = CInt(objDR.Item("HAJIME"))
                    mudtSYSTM(0).mintSIME = CInt(objDR.Item("SIME"))
                End If
                objDR.Close()
            End Using
        End Function

    End Class

End Namespace
