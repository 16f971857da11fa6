' Stand-in for the maker's clsTENPO library (master class), which is not to be had: the program only
' hands it the connection and the common object.
Namespace clsTENPO

    Public Class mclsTENPO
        Public mcnnMate As Oracle.DataAccess.Client.OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB

    End Class

End Namespace
