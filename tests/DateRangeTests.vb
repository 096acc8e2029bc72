''' <summary>
''' cls日付管理 driven as subプリント実行処理 drives it: settings in, base date in, both range
''' functions called, the ranges read back.
''' </summary>
Public Class DateRangeTests

    ''' <summary>
    ''' Sets one date as both start and end and fails unless both range functions succeed, so each
    ''' fact reads every range from one valid date.
    ''' </summary>
    Private Function Ranges(ByVal intWeek As Integer, ByVal intKisyu As Integer, ByVal intSime As Integer, ByVal intDate As Integer) As cls日付管理
        Dim obj As New cls日付管理
        obj.mint週開始 = intWeek
        obj.mint期首 = intKisyu
        obj.mint締日 = intSime
        obj.mintStartDate = intDate
        obj.mintEndDate = intDate
        Assert.True(obj.Fnc日付範囲取得())
        Assert.True(obj.Fnc年月範囲取得())
        Return obj
    End Function

    <Fact>
    Public Sub Week_starts_on_the_set_weekday()
        ' 2024-04-25 is a Thursday
        Dim obj = Ranges(2, 4, 0, 20240425)
        ' 2024-04-22 is a Monday, so setting 2 starts weeks on Monday and setting 1 starts them on
        ' Sunday.
        Assert.Equal({20240422, 20240428}, {obj.mintStart週日付, obj.mintEnd週日付})
        obj = Ranges(1, 4, 0, 20240425)
        Assert.Equal({20240421, 20240427}, {obj.mintStart週日付, obj.mintEnd週日付})
        ' 開始曜日当日はその週の初日
        obj = Ranges(1, 4, 0, 20240421)
        Assert.Equal(20240421, obj.mintStart週日付)
    End Sub

    <Fact>
    Public Sub Closing_month_follows_the_closing_day()
        Dim obj = Ranges(1, 4, 20, 20240425)
        ' With closing day 20, the 25th falls in the period from the 21st to the next month's
        ' 20th.
        Assert.Equal({20240421, 20240520}, {obj.mintStart月日付, obj.mintEnd月日付})
        obj = Ranges(1, 4, 20, 20240420)
        ' The closing day itself ends its period, so 2024-04-20 belongs to 03-21 through 04-20.
        Assert.Equal({20240321, 20240420}, {obj.mintStart月日付, obj.mintEnd月日付})
        obj = Ranges(1, 4, 20, 20241225)
        ' A December date runs into January of the next year.
        Assert.Equal({20241221, 20250120}, {obj.mintStart月日付, obj.mintEnd月日付})
        ' 月末締め（0 と 31）、うるう年の２月
        obj = Ranges(1, 4, 0, 20240210)
        Assert.Equal({20240201, 20240229}, {obj.mintStart月日付, obj.mintEnd月日付})
        obj = Ranges(1, 4, 31, 20240210)
        Assert.Equal({20240201, 20240229}, {obj.mintStart月日付, obj.mintEnd月日付})
        ' 締日が月の日数を超える月は月末締め
        obj = Ranges(1, 4, 30, 20230301)
        ' February 2023 has 28 days, so its period closes on the 28th, and March runs from the 1st
        ' to the 30th.
        Assert.Equal({20230301, 20230330}, {obj.mintStart月日付, obj.mintEnd月日付})
    End Sub

    <Fact>
    Public Sub Quarter_and_fiscal_year_count_from_the_first_month()
        Dim obj = Ranges(1, 4, 0, 20250115)
        ' With the year starting in month 4 and month-end closing, January 2025 lies in the last
        ' quarter, January to March, of the year from 2024-04-01.
        Assert.Equal({20250101, 20250331}, {obj.mintStart４半日付, obj.mintEnd４半日付})
        Assert.Equal({20240401, 20250331}, {obj.mintStart年日付, obj.mintEnd年日付})
        obj = Ranges(1, 4, 20, 20240425)
        Assert.Equal({20240321, 20240620}, {obj.mintStart４半日付, obj.mintEnd４半日付})
        ' With closing day 20, the year's first period runs 03-21 to 04-20, so 2024-04-25 lies in
        ' the second period. The quarter is therefore 03-21 to 06-20, and the year runs to
        ' 2025-03-20.
        Assert.Equal({20240321, 20250320}, {obj.mintStart年日付, obj.mintEnd年日付})
    End Sub

    <Fact>
    Public Sub A_date_that_does_not_exist_is_refused()
        Dim obj As New cls日付管理
        obj.mint週開始 = 1
        obj.mint期首 = 4
        obj.mint締日 = 0
        obj.mintStartDate = 20230230
        obj.mintEndDate = 20230230
        ' 2023-02-30 does not exist, so both functions report failure.
        Assert.False(obj.Fnc日付範囲取得())
        Assert.False(obj.Fnc年月範囲取得())
    End Sub

End Class
