' Stand-in for the business calendar library cls日付管理 of the back office, which is not part of this project:
' the business month and year that hold a date, from the first month of the year and the closing day.

Namespace cls日付管理

    Public Class mcls日付管理
        ''' <summary>First month of the business year.</summary>
        Public mint期首 As Integer
        ''' <summary>Closing day; 31 or more means the month end.</summary>
        Public mint締日 As Integer
        Public mintStartDate As Integer
        Public mintEndDate As Integer
        ''' <summary>First day of the business year that holds mintStartDate.</summary>
        Public mintStart年日付 As Integer

        Private mdtm月 As Date

        ''' <summary>Closing date of the business month that ends in the calendar month of dtm.</summary>
        Private Function fnc締日(ByVal dtm As Date) As Date
            Return New Date(dtm.Year, dtm.Month, Math.Min(mint締日, Date.DaysInMonth(dtm.Year, dtm.Month)))
        End Function

        ''' <summary>Finds the business month (named by its calendar month) that holds mintStartDate.</summary>
        Public Function Fnc日付範囲取得() As Boolean
            Dim dtm As Date = Date.ParseExact(CStr(mintStartDate), "yyyyMMdd", Nothing)
            mdtm月 = New Date(dtm.Year, dtm.Month, 1)
            If fnc締日(mdtm月) < dtm Then mdtm月 = mdtm月.AddMonths(1)
            Return True
        End Function

        ''' <summary>Works out the first day of the business year that holds that business month.</summary>
        Public Function Fnc年月範囲取得() As Boolean
            Dim dtm年 As New Date(mdtm月.Year, mint期首, 1)
            If dtm年 > mdtm月 Then dtm年 = dtm年.AddYears(-1)
            mintStart年日付 = CInt(fnc締日(dtm年.AddMonths(-1)).AddDays(1).ToString("yyyyMMdd"))
            Return True
        End Function
    End Class

End Namespace
