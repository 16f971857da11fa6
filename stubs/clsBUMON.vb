' Stand-in for the maker's clsBUMON library (master class), which is not to be had: the program only
' hands it the connection and the common object.
Namespace clsBUMON

    Public Class mclsBUMON
        Public mcnnMate As Oracle.DataAccess.Client.OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB

    End Class

End Namespace
