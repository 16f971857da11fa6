' Stand-in for the maker's clsSYOHN library (master class), which is not to be had: the program only
' hands it the connection and the common object.
Namespace clsSYOHN

    Public Class mclsSYOHN
        Public mcnnMate As Oracle.DataAccess.Client.OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintSyohnTenpoLock As Integer
    End Class

End Namespace
