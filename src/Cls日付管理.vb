''' <summary>
''' 日付管理。締日(0 は月末)で区切った月度の範囲を yyyymmdd で求める。
''' </summary>
Public Class Cls日付管理

#Region "変数定義"
    Public mint週開始 As Integer
    Public mint期首 As Integer
    ''' <summary>締日(0 は月末。月の日数を超えるときも月末)</summary>
    Public mint締日 As Integer
    Public mintStartDate As Integer
    Public mintEndDate As Integer
    ''' <summary>mintStartDate を含む月度の初日</summary>
    Public mintStart月日付 As Integer
    ''' <summary>mintEndDate を含む月度の締日</summary>
    Public mintEnd月日付 As Integer

    ''' <summary>
    ''' Set by Fnc日付範囲取得, which must run and succeed before Fnc年月範囲取得 reads them.
    ''' </summary>
    Private mdatStart As Date
    Private mdatEnd As Date
#End Region

    ''' <summary>
    ''' mintStartDate・mintEndDate(yyyymmdd)を日付にする。日付でないときは False。
    ''' </summary>
    Public Function Fnc日付範囲取得() As Boolean
        ' Plain And evaluates both parses, so mdatEnd is set even when the start date fails.
        Return Date.TryParseExact(CStr(mintStartDate), "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, mdatStart) _
            And Date.TryParseExact(CStr(mintEndDate), "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, mdatEnd)
    End Function

    ''' <summary>
    ''' 開始日を含む月度の初日と、終了日を含む月度の締日を求める。
    ''' </summary>
    Public Function Fnc年月範囲取得() As Boolean
        Dim dat締日 As Date

        '開始日の月度
        dat締日 = Fnc締日(mdatStart.Year, mdatStart.Month)
        ' A start after this month's closing day belongs to the next period: with closing day 20,
        ' a start on the 25th gives the 21st of the same month. Otherwise the period began after
        ' last month's closing: a start on the 10th gives the 21st of the previous month, and with
        ' month-end closing the 1st of the same month.
        If mdatStart > dat締日 Then
            mintStart月日付 = CInt(Format(dat締日.AddDays(1), "yyyyMMdd"))
        Else
            ' Only the year and month of this shifted date are used.
            dat締日 = mdatStart.AddMonths(-1)
            mintStart月日付 = CInt(Format(Fnc締日(dat締日.Year, dat締日.Month).AddDays(1), "yyyyMMdd"))
        End If

        '終了日の月度
        dat締日 = Fnc締日(mdatEnd.Year, mdatEnd.Month)
        ' An end after the closing day runs to next month's closing: with closing day 20, an end
        ' on the 25th gives the 20th of the next month, an end on the 10th the 20th of the same
        ' month.
        If mdatEnd > dat締日 Then
            dat締日 = mdatEnd.AddMonths(1)
            dat締日 = Fnc締日(dat締日.Year, dat締日.Month)
        End If
        mintEnd月日付 = CInt(Format(dat締日, "yyyyMMdd"))
        ' No path returns False.
        Return True
    End Function

    ''' <summary>
    ''' その月の締日。
    ''' </summary>
    Private Function Fnc締日(ByVal intYear As Integer, ByVal intMonth As Integer) As Date
        Dim intDays As Integer = Date.DaysInMonth(intYear, intMonth)

        ' A closing day beyond the month length falls back to its last day: 31 in a 30-day month
        ' gives the 30th.
        If mint締日 = 0 Or mint締日 > intDays Then
            Return New Date(intYear, intMonth, intDays)
        End If
        Return New Date(intYear, intMonth, mint締日)
    End Function

End Class
