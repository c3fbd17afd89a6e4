Imports Oracle.DataAccess.Client

'マスタークラス（店舗・部門・担当者）：接続と共通処理の参照を保持する

Namespace Global.clsTENPO
    ''' <summary>
    ''' Holds a connection and a common-DB reference that callers assign; both fields start as
    ''' Nothing.
    ''' </summary>
    Public Class mclsTENPO
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace Global.clsBUMON
    ''' <summary>
    ''' Same pair of fields as mclsTENPO: an Oracle connection and a common-DB reference, both
    ''' Nothing until a caller assigns them.
    ''' </summary>
    Public Class mclsBUMON
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace Global.clsTANTO
    Public Class mclsTANTO
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace Global.frmMASTER_GET
    ''' <summary>
    ''' A form whose only added member is a connection field, which stays Nothing until a caller
    ''' sets it.
    ''' </summary>
    Public Class mfrmMASTER_GET
        Inherits Form
        Public mcnnMate As OracleConnection
    End Class
End Namespace
