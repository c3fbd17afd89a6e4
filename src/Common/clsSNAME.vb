Imports Oracle.DataAccess.Client

Namespace Global.clsSNAME

    ''' <summary>
    ''' 処理名称(SNAME)クラス：会社ごとのコード名称（主コード・副コード）
    ''' </summary>
    Public Class mclsSNAME

        Public Class Data
        End Class

        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKaisya As Integer

        '****************************************************************************************************
        '機能      : 会社の名称を主コード・副コードを主キーとしてデータテーブルへ
        '****************************************************************************************************
        Public Function fncSQL_DataTable_Index_Get(ByVal objDT As DataTable) As Boolean
            ' Clear removes rows but keeps columns, so the schema and key are built only when the
            ' table arrives with no columns.
            objDT.Clear()
            If objDT.Columns.Count = 0 Then
                objDT.Columns.Add("MAIN_CD", GetType(Integer))
                objDT.Columns.Add("SUB_CD", GetType(Integer))
                objDT.Columns.Add("NM", GetType(String))
                ' The composite key lets callers find a row by both codes, and it makes Fill
                ' update an existing row with the same MAIN_CD and SUB_CD instead of adding a
                ' duplicate.
                objDT.PrimaryKey = New DataColumn() {objDT.Columns("MAIN_CD"), objDT.Columns("SUB_CD")}
            End If
            Using objCmd As New OracleCommand("SELECT MAIN_CD, SUB_CD, NM FROM SNAME WHERE KAISYA = :KAISYA")
                objCmd.Connection = mcnnMate
                ' Set mintKaisya and mcnnMate before calling, since they decide which company's
                ' names are read and over which connection.
                objCmd.Parameters.Add("KAISYA", OracleDbType.Int32, mintKaisya, ParameterDirection.Input)
                Using objDA As New OracleDataAdapter(objCmd)
                    objDA.Fill(objDT)
                End Using
            End Using
            ' True is returned whenever Fill completes, even when no row matched and the table
            ' stays empty.
            Return True
        End Function

    End Class

End Namespace
