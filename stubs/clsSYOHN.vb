' Stand-in for the suite's product master class clsSYOHN: this program only hands it the connection,
' the common object and the store lock setting.
Imports Oracle.DataAccess.Client

Namespace clsSYOHN

    Public Class mclsSYOHN
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintSyohnTenpoLock As Integer
    End Class

End Namespace
