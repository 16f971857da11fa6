' Stand-in for the maker's cls共通 library (common classes), which is not to be had. mCls日付管理 does
' the closing-period date arithmetic the program calls; mclsTAX and mFrmPassWord are only created.
Namespace cls共通

    Public Class mclsTAX
    End Class

    Public Class mFrmPassWord
        Inherits Form
    End Class

    Public Class mCls日付管理
        Public mint期首 As Integer
        ''' <summary>Closing day; 99 is month end.</summary>
        Public mint締日 As Integer
        Public mint週開始 As Integer
        Public mintStartDate As Integer
        Public mintEndDate As Integer
        Public mintStart年月度 As Integer
        Public mintEnd年月度 As Integer
        Public mintStart月日付 As Integer
        Public mintEnd月日付 As Integer

        Private Shared Function fncDate(intYmd As Integer) As Date
            Return New Date(intYmd \ 10000, intYmd \ 100 Mod 100, intYmd Mod 100)
        End Function

        ''' <summary>The closing day of month intYm (yyyymm), month end for 99 or past the month's end.</summary>
        Private Function fnc締日付(intYm As Integer) As Date
            Dim intDays As Integer = Date.DaysInMonth(intYm \ 100, intYm Mod 100)
            Return New Date(intYm \ 100, intYm Mod 100, Math.Min(mint締日, intDays))
        End Function

        ''' <summary>The closing month (yyyymm) of a date: a day after the closing day belongs to the next month.</summary>
        Private Function fnc年月度(intYmd As Integer) As Integer
            Dim dtm As Date = fncDate(intYmd)
            If dtm > fnc締日付(intYmd \ 100) Then dtm = dtm.AddMonths(1)
            Return dtm.Year * 100 + dtm.Month
        End Function

        Public Function Fnc日付範囲取得() As Boolean
            mintStart年月度 = fnc年月度(mintStartDate)
            mintEnd年月度 = fnc年月度(mintEndDate)
            Return True
        End Function

        ''' <summary>The first day of mintStart年月度's period and the last day of mintEnd年月度's period.</summary>
        Public Function Fnc年月範囲取得() As Boolean
            Dim dtmPrev As Date = fncDate(mintStart年月度 * 100 + 1).AddMonths(-1)
            mintStart月日付 = CInt(fnc締日付(dtmPrev.Year * 100 + dtmPrev.Month).AddDays(1).ToString("yyyyMMdd"))
            mintEnd月日付 = CInt(fnc締日付(mintEnd年月度).ToString("yyyyMMdd"))
            Return True
        End Function
    End Class

End Namespace
