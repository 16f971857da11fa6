' Stand-in for the maker's clsTAXMF library (tax-rate master), which is not to be had.
Namespace clsTAXMF

    Public Class TaxInfo
        Public RITU As Decimal
        Public REC_MARK As String
    End Class

    Public Class mclsTAXMF
        Public mcnnMate As Oracle.DataAccess.Client.OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB

        ''' <summary>The rate of tax number intTaxNo in force on intDate (yyyymmdd); Nothing when none.</summary>
        Public Function GetTaxInfo(intTaxNo As Integer, intDate As Integer) As TaxInfo
            Dim dtb As DataTable = mcnnMate.Table("SELECT RITU, REC_MARK FROM TAXMF WHERE TAXNO = @p0 AND SDATE <= @p1 ORDER BY SDATE DESC LIMIT 1",
                                                  intTaxNo, intDate)
            If dtb.Rows.Count = 0 Then Return Nothing
            Return New TaxInfo With {.RITU = CDec(dtb.Rows(0)("RITU")), .REC_MARK = dtb.Rows(0)("REC_MARK").ToString}
        End Function
    End Class

End Namespace
