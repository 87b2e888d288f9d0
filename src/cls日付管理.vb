''' <summary>
''' Period starts for the date mintStartDate (yyyymmdd): its week (weeks start on weekday mint週開始,
''' 0 Sunday to 6 Saturday), its month period (the day after closing day mint締日; 0 or 31 meaning the
''' calendar month), and its fiscal quarter and year (fiscal start month mint期首).
''' </summary>
Public Class cls日付管理
    Public mint週開始 As Integer
    Public mint期首 As Integer
    Public mint締日 As Integer
    Public mintStartDate As Integer
    Public mintEndDate As Integer
    Public mintStart週日付 As Integer
    Public mintStart月日付 As Integer
    Public mintStart４半日付 As Integer
    Public mintStart年日付 As Integer

    ''' <summary>Week and month period starts.</summary>
    Public Function Fnc日付範囲取得() As Boolean
        Dim dtm As Date = fncDate(mintStartDate)
        mintStart週日付 = fncInt(dtm.AddDays(-((dtm.DayOfWeek - mint週開始 + 7) Mod 7)))
        mintStart月日付 = fncInt(fnc月初(dtm, 0))
        Return True
    End Function

    ''' <summary>Fiscal quarter and fiscal year starts.</summary>
    Public Function Fnc年月範囲取得() As Boolean
        Dim dtm As Date = fncDate(mintStartDate)
        Dim intMonths As Integer = (fnc期間月(dtm).Month - mint期首 + 24) Mod 12
        mintStart４半日付 = fncInt(fnc月初(dtm, intMonths Mod 3))
        mintStart年日付 = fncInt(fnc月初(dtm, intMonths))
        Return True
    End Function

    ''' <summary>The first calendar day of the month whose period holds dtm.</summary>
    Private Function fnc期間月(ByVal dtm As Date) As Date
        Dim dtmMonth As New Date(dtm.Year, dtm.Month, 1)
        If mint締日 >= 1 And mint締日 <= 30 And dtm.Day > mint締日 Then
            dtmMonth = dtmMonth.AddMonths(1)
        End If
        Return dtmMonth
    End Function

    ''' <summary>The first day of the month period holding dtm, intBack periods back.</summary>
    Private Function fnc月初(ByVal dtm As Date, ByVal intBack As Integer) As Date
        Dim dtmMonth As Date = fnc期間月(dtm).AddMonths(-intBack)
        If mint締日 < 1 Or mint締日 > 30 Then
            Return dtmMonth
        End If
        Dim dtmPrev As Date = dtmMonth.AddMonths(-1)
        Return dtmPrev.AddDays(Math.Min(mint締日, Date.DaysInMonth(dtmPrev.Year, dtmPrev.Month)))
    End Function

    Private Function fncDate(ByVal intDate As Integer) As Date
        Return New Date(intDate \ 10000, (intDate \ 100) Mod 100, intDate Mod 100)
    End Function

    Private Function fncInt(ByVal dtm As Date) As Integer
        Return dtm.Year * 10000 + dtm.Month * 100 + dtm.Day
    End Function
End Class
