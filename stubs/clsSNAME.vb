' Stand-in for the maker's clsSNAME library (name master), which is not to be had.
Namespace clsSNAME

    Public Class mclsSNAME
        Public Structure SNAMEData
            Public mintKAISYA As Integer
            Public mintMAIN As Integer
            Public mlngSUB As Long
            Public mdecVALUE1 As Decimal
        End Structure

        Public mcnnMate As Oracle.DataAccess.Client.OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtSNAME(0) As SNAMEData
        Public mintKaisya As Integer
        Public mintMain As Integer
        Public mlngSub As Long
        Public mstrSname_Name As String = ""

        Private Function fncRead(intKaisya As Integer, intMain As Integer, lngSub As Long) As DataRow
            Dim dtb As DataTable = mcnnMate.Table("SELECT NM, VALUE1 FROM SNAME WHERE KAISYA = @p0 AND MAIN = @p1 AND SUB = @p2",
                                                  intKaisya, intMain, lngSub)
            If dtb.Rows.Count = 0 Then Return Nothing
            Return dtb.Rows(0)
        End Function

        ''' <summary>VALUE1 of mudtSNAME(0)'s key into mdecVALUE1; True when found.</summary>
        Public Function fncその他名_get() As Boolean
            With mudtSNAME(0)
                Dim row As DataRow = fncRead(.mintKAISYA, .mintMAIN, .mlngSUB)
                If row Is Nothing Then Return False
                .mdecVALUE1 = CDec(row("VALUE1"))
            End With
            Return True
        End Function

        ''' <summary>The name of mintKaisya/mintMain/mlngSub into mstrSname_Name; "" when missing.</summary>
        Public Function fncSname_Check() As Boolean
            Dim row As DataRow = fncRead(mintKaisya, mintMain, mlngSub)
            mstrSname_Name = If(row Is Nothing, "", row("NM").ToString)
            Return row IsNot Nothing
        End Function
    End Class

End Namespace
