' Stand-in for the maker's frmMASTER_GET library (master search form), which is not to be had: the
' program only creates it and hands it the connection.
Namespace frmMASTER_GET

    Public Class mfrmMASTER_GET
        Inherits Form
        Public mcnnMate As Oracle.DataAccess.Client.OracleConnection
    End Class

End Namespace
