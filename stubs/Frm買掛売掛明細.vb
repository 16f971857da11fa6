' Stand-in for the maker's Frm買掛売掛明細 library (the purchase-ledger query form), which is not to
' be had. ShowDialog runs the query its parameters describe on the stand-in database, over this
' terminal's KAURKAN work rows, into gudtOutTable_1; no window is shown.
Namespace Frm買掛売掛明細

    Public Class mFrm買掛売掛明細
        Inherits Form

        Public Structure 基本項目
            Public intGroup As Integer
            Public blnWhereFlag As Boolean
            Public lngFrom As Long
            Public lngTo As Long
        End Structure

        Public Structure 取得項目
            Public blnGetFlag As Boolean
            Public intTotal41 As Integer
        End Structure

        Public Structure 明細項目
            Public blnGetFlag As Boolean
        End Structure

        Public Structure ソート項目
            Public intSort As Integer
        End Structure

        Public Structure ヒント項目
            Public strHinto As String
        End Structure

        Private Const C_前残 As Integer = 31
        Private Const C_伝票合計 As Integer = 33
        Private Const C_伝票明細 As Integer = 34
        Private Const C_税率別 As Integer = 36

        Public gPara基本(50) As 基本項目
        Public gPara取得(50) As 取得項目
        Public gPara明細(50) As 明細項目
        Public gParaヒント(50) As ヒント項目
        Public gintDataTableNo As Integer
        Public gintBaraType As Integer
        Public gblnFrmDisp As Boolean
        Public gblnGetNm As Boolean
        Public gintIni会社 As Integer
        Public gcnnMate As Oracle.DataAccess.Client.OracleConnection
        Public mtrnOracle As Oracle.DataAccess.Client.OracleTransaction
        Public gblnCancel As Boolean
        Public gudtOutTable_1 As DataTable

        Private mintTenpo As Integer
        Private mintTanmatsu As Integer

        Public Sub subPara_new()
            For intI As Integer = 0 To 50
                gPara基本(intI) = New 基本項目 With {.intGroup = -1}
                gPara取得(intI) = New 取得項目
                gPara明細(intI) = New 明細項目
                gParaヒント(intI).strHinto = ""
            Next
            gblnGetNm = False
        End Sub

        ''' <summary>Deletes the KAURKAN work rows of this store's terminal.</summary>
        Public Function FncKAURkan_Delete(intTenpo As Integer, intTanmatsu As Integer) As Boolean
            mintTenpo = intTenpo
            mintTanmatsu = intTanmatsu
            Try
                gcnnMate.Command("DELETE FROM KAURKAN WHERE TENPO = @p0 AND TANMATSU = @p1", intTenpo, intTanmatsu).ExecuteNonQuery()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>One KAURKAN work row: a supplier with its store range and period, inside mtrnOracle.</summary>
        Public Function FncKAURKAN_KaInsert(intTenpo As Integer, intTanmatsu As Integer, intSiire As Integer,
                                            intTenpo_S As Integer, intTenpo_E As Integer, intDate_S As Integer, intDate_E As Integer) As Boolean
            mintTenpo = intTenpo
            mintTanmatsu = intTanmatsu
            Try
                gcnnMate.Command("INSERT INTO KAURKAN (TENPO, TANMATSU, KAISYA, SIIRE, TENPO_S, TENPO_E, DATE_S, DATE_E) " &
                                 "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)",
                                 intTenpo, intTanmatsu, gintIni会社, intSiire, intTenpo_S, intTenpo_E, intDate_S, intDate_E).ExecuteNonQuery()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>The group column of gPara基本 item intI and its name in the result.</summary>
        Private Shared Function fncGroup列(intI As Integer) As String()
            Select Case intI
                Case 1 : Return {"A.SDATE", "GDATE"}
                Case 2 : Return {"A.TENPO", "GTENPO"}
                Case 3 : Return {"A.SIIRECD", "GSIIRE"}
                Case 5 : Return {"A.DENP", "GDENP"}
                Case 6 : Return {"A.SEQ", "GSEQ"}
                Case 7 : Return {"A.KUBN", "GKUBN"}
                Case 10 : Return {"A.GYO", "GGYO"}
            End Select
            Return Nothing
        End Function

        ''' <summary>Runs the query into a new gudtOutTable_1; gblnCancel is True when it fails.</summary>
        Public Shadows Function ShowDialog() As DialogResult
            gblnCancel = False
            Try
                gudtOutTable_1 = gcnnMate.Table(fncSQL(), gintIni会社, mintTenpo, mintTanmatsu,
                                                gPara基本(2).lngFrom, gPara基本(2).lngTo)
                Return DialogResult.OK
            Catch ex As Exception
                gblnCancel = True
                gudtOutTable_1 = New DataTable
                Return DialogResult.Cancel
            End Try
        End Function

        Private Function fncSQL() As String
            Dim lstGroup As New List(Of String)
            Dim lstSelect As New List(Of String)
            Dim strTable As String = "KA_MEISAI"
            Dim strDate As String = "A.SDATE BETWEEN K.DATE_S AND K.DATE_E"
            Dim strJoin As String = ""
            Dim strHint As String = ""

            For Each udtHint As ヒント項目 In gParaヒント
                strHint &= udtHint.strHinto
            Next
            For intOrder As Integer = 0 To 50
                For intI As Integer = 0 To 50
                    If gPara基本(intI).intGroup = intOrder AndAlso fncGroup列(intI) IsNot Nothing Then
                        lstGroup.Add(fncGroup列(intI)(0))
                        lstSelect.Add(fncGroup列(intI)(0) & " AS " & fncGroup列(intI)(1))
                    End If
                Next
            Next

            If gPara取得(C_前残).blnGetFlag Then
                strDate = "A.SDATE < K.DATE_S"
                lstSelect.Add("COALESCE(SUM(A.SIIRE + A.HENPIN + A.TAX - A.HARAI), 0) AS TOT1_KURI")
            ElseIf gPara取得(C_伝票合計).blnGetFlag Then
                For Each strCol As String In {"SIIRE", "HENPIN", "TAX", "SONOTA", "HARAI"}
                    lstSelect.Add("COALESCE(SUM(A." & strCol & "), 0) AS KA_MEISAI_" & strCol)
                Next
                lstSelect.Add("COALESCE(MAX(A.BIKOU), '') AS KA_MEISAI_BIKOU")
            ElseIf gPara取得(C_伝票明細).blnGetFlag Then
                strTable = "KA_SITZM"
                lstGroup.AddRange({"A.JAN", "A.BUMON", "A.TAXNO_D"})
                lstSelect.AddRange({"A.JAN AS KA_SITZM_JAN", "A.BUMON AS KA_SITZM_BUMON", "A.TAXNO_D AS KA_SITZM_TAXNO_D"})
                For Each strCol As String In {"KOSU", "SIIRE", "HENPIN"}
                    lstSelect.Add("COALESCE(SUM(A." & strCol & "), 0) AS KA_SITZM_" & strCol)
                Next
                If gblnGetNm Then
                    strJoin = " LEFT JOIN SYOHN S ON S.KAISYA = A.KAISYA AND S.JAN = A.JAN" &
                              " LEFT JOIN BUMON B ON B.KAISYA = A.KAISYA AND B.CD = A.BUMON"
                    lstSelect.Add("COALESCE(MAX(S.NM), '') AS SYOHNNM")
                    lstSelect.Add("COALESCE(MAX(B.NM), '') AS BUMONNM")
                End If
            ElseIf gPara取得(C_税率別).blnGetFlag Then
                strTable = "KA_SITZM"
                lstGroup.AddRange({"A.TAXNO_D", "A.TAXRATE_D"})
                lstSelect.AddRange({"A.TAXNO_D AS KA_MEISAI_SITZM_TAXNO_D", "A.TAXRATE_D AS KA_MEISAI_SITZM_TAXRATE_D"})
                For Each strCol As String In {"SIIRE", "HENPIN", "OUTDKEI"}
                    lstSelect.Add("COALESCE(SUM(A." & strCol & "), 0) AS KA_MEISAI_SITZM_" & strCol)
                Next
            End If

            Dim strSQL As String = "SELECT " & strHint & " " & String.Join(", ", lstSelect) &
                " FROM " & strTable & " A JOIN KAURKAN K ON K.KAISYA = A.KAISYA AND K.SIIRE = A.SIIRECD" &
                " AND K.TENPO = @p1 AND K.TANMATSU = @p2 AND A.TENPO BETWEEN K.TENPO_S AND K.TENPO_E AND " & strDate &
                strJoin & " WHERE A.KAISYA = @p0"
            If gPara基本(2).blnWhereFlag Then strSQL &= " AND A.TENPO BETWEEN @p3 AND @p4"
            If lstGroup.Count > 0 Then
                strSQL &= " GROUP BY " & String.Join(", ", lstGroup) & " ORDER BY " & String.Join(", ", lstGroup)
            End If
            Return strSQL
        End Function
    End Class

End Namespace
