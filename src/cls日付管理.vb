''' <summary>
''' Date ranges around mintStartDate: its week, and its closing month, fiscal quarter and fiscal
''' year. A closing month M ends on M's closing day and starts the day after that of month M-1.
''' </summary>
Public Class cls日付管理

    Public mint週開始 As Integer
    Public mint期首 As Integer
    ''' <summary>Closing day; 0 or 31 and above mean month end.</summary>
    Public mint締日 As Integer
    Public mintStartDate As Integer
    Public mintEndDate As Integer

    Public mintStart週日付 As Integer
    Public mintEnd週日付 As Integer
    Public mintStart月日付 As Integer
    Public mintEnd月日付 As Integer
    Public mintStart４半日付 As Integer
    Public mintEnd４半日付 As Integer
    Public mintStart年日付 As Integer
    Public mintEnd年日付 As Integer

    ' 機能: 基準日を含む週（mint週開始の曜日から７日間）
    Public Function Fnc日付範囲取得() As Boolean
        Dim datKijun As Date
        Dim datStart As Date

        If Date.TryParseExact(CStr(mintStartDate), "yyyyMMdd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, datKijun) = False Then Return False

        datStart = datKijun.AddDays(-((Weekday(datKijun) - mint週開始 + 7) Mod 7))
        mintStart週日付 = CInt(Format(datStart, "yyyyMMdd"))
        mintEnd週日付 = CInt(Format(datStart.AddDays(6), "yyyyMMdd"))
        Return True
    End Function

    ' 機能: 基準日を含む締月・４半期・年度
    Public Function Fnc年月範囲取得() As Boolean
        Dim datKijun As Date
        Dim intY As Integer
        Dim intM As Integer     '締月（intY 年基準、13 = 翌年１月）
        Dim intK As Integer     '期首の締月
        Dim intQ As Integer     '４半期最初の締月

        If Date.TryParseExact(CStr(mintStartDate), "yyyyMMdd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, datKijun) = False Then Return False

        intY = datKijun.Year
        intM = datKijun.Month
        If datKijun > fnc締日(intY, intM) Then intM += 1
        intK = intM - (intM - mint期首 + 12) Mod 12
        intQ = intK + ((intM - intK) \ 3) * 3

        mintStart月日付 = fnc開始日(intY, intM)
        mintEnd月日付 = CInt(Format(fnc締日(intY, intM), "yyyyMMdd"))
        mintStart４半日付 = fnc開始日(intY, intQ)
        mintEnd４半日付 = CInt(Format(fnc締日(intY, intQ + 2), "yyyyMMdd"))
        mintStart年日付 = fnc開始日(intY, intK)
        mintEnd年日付 = CInt(Format(fnc締日(intY, intK + 11), "yyyyMMdd"))
        Return True
    End Function

    ''' <summary>Closing day of month intM of year intY; intM may run outside 1..12.</summary>
    Private Function fnc締日(ByVal intY As Integer, ByVal intM As Integer) As Date
        Dim datFirst As Date = DateSerial(intY, intM, 1)
        Dim datLast As Date = datFirst.AddMonths(1).AddDays(-1)

        If mint締日 > 0 And mint締日 < datLast.Day Then Return datFirst.AddDays(mint締日 - 1)
        Return datLast
    End Function

    ' 締月の開始日（前月締日の翌日、yyyymmdd）
    Private Function fnc開始日(ByVal intY As Integer, ByVal intM As Integer) As Integer
        Return CInt(Format(fnc締日(intY, intM - 1).AddDays(1), "yyyyMMdd"))
    End Function

End Class
