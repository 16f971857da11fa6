' Stand-in for the maker's clsSYSTM library (system master), which is not to be had.
Namespace clsSYSTM

    Public Class mclsSYSTM
        Public Structure SYSTMData
            Public mintKAISYA As Integer
            Public mintHAJIME As Integer
            Public mintSIME As Integer
        End Structure

        Public mcnnMate As Oracle.DataAccess.Client.OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtSYSTM(0) As SYSTMData

        Public Sub subシステム_Clear_All()
            mudtSYSTM(0) = New SYSTMData
        End Sub

        ''' <summary>The fiscal start month and closing day of mudtSYSTM(0)'s company; True when found.</summary>
        Public Function fncシステム_get() As Boolean
            Dim dtb As DataTable = mcnnMate.Table("SELECT HAJIME, SIME FROM SYSTM WHERE KAISYA = @p0", mudtSYSTM(0).mintKAISYA)
            If dtb.Rows.Count = 0 Then Return False
            mudtSYSTM(0).mintHAJIME = CInt(dtb.Rows(0)("HAJIME"))
            mudtSYSTM(0).mintSIME = CInt(dtb.Rows(0)("SIME"))
            Return True
        End Function
    End Class

End Namespace
