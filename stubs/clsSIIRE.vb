' Stand-in for the maker's clsSIIRE library (supplier master), which is not to be had.
Namespace clsSIIRE

    Public Class mclsSIIRE
        Public Structure SIIREData
            Public mintKAISYA As Integer
            Public mintCD As Integer
            Public mstrNM As String
            Public mstrKANA As String
            Public mintTAXKUBN As Integer
            Public mintTAXCOMP As Integer
        End Structure

        Public mcnnMate As Oracle.DataAccess.Client.OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKAISYA As Integer
        Public mudtSIIRE(0) As SIIREData
        ''' <summary>Closing days of the supplier in slots 1 to 6, ascending; 99 is month end, 0 unused.</summary>
        Public mintSime_date(6) As Integer

        Public Sub sub_Clear_All()
            mudtSIIRE(0) = New SIIREData With {.mstrNM = "", .mstrKANA = ""}
            Array.Clear(mintSime_date, 0, mintSime_date.Length)
        End Sub

        Private Function fncRead() As DataRow
            Dim dtb As DataTable = mcnnMate.Table("SELECT * FROM SIIRE WHERE KAISYA = @p0 AND CD = @p1",
                                                  mudtSIIRE(0).mintKAISYA, mudtSIIRE(0).mintCD)
            If dtb.Rows.Count = 0 Then Return Nothing
            Return dtb.Rows(0)
        End Function

        ''' <summary>The supplier of mudtSIIRE(0)'s key; True when found.</summary>
        Public Function fnc仕入先_get() As Boolean
            Dim row As DataRow = fncRead()
            If row Is Nothing Then Return False
            With mudtSIIRE(0)
                .mstrNM = row("NM").ToString
                .mstrKANA = row("KANA").ToString
                .mintTAXKUBN = CInt(row("TAXKUBN"))
                .mintTAXCOMP = CInt(row("TAXCOMP"))
            End With
            Return True
        End Function

        ''' <summary>The codes of company mintKAISYA from intFrom to intTo, ascending, into column SIIRE of dtb.</summary>
        Public Function FncSIIRE範囲_取得(ByRef dtb As DataTable, intFrom As Integer, intTo As Integer) As Boolean
            Try
                dtb = mcnnMate.Table("SELECT CD AS SIIRE FROM SIIRE WHERE KAISYA = @p0 AND CD BETWEEN @p1 AND @p2 ORDER BY CD",
                                     mintKAISYA, intFrom, intTo)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Reads the closing days of mudtSIIRE(0)'s supplier; the slot holding intDay, 0 when none.</summary>
        Public Function Fnc締日のチェック(intDay As Integer) As Integer
            Dim row As DataRow = fncRead()
            If row Is Nothing Then Return 0
            For intI As Integer = 1 To 6
                mintSime_date(intI) = CInt(row("SIME" & intI))
            Next
            For intI As Integer = 1 To 6
                If mintSime_date(intI) <> 0 AndAlso mintSime_date(intI) = intDay Then Return intI
            Next
            Return 0
        End Function
    End Class

End Namespace
