''' <summary>The report through the start form's F5 and F7 paths on sales rows made here.</summary>
Public Class ReportTests

    ''' <summary>
    ''' Records the whole preview text, taken from the window's first control, before the window is
    ''' closed.
    ''' </summary>
    Private Function Preview(ByVal lst As List(Of String)) As Func(Of Boolean)
        Return TestKit.Window("mFrmRptPrint", Sub(f) lst.Add(f.Controls(0).Text))
    End Function

    Private Sub Sales()
        TestKit.Sale(1, 20240425, 10, 4901, 3, 1200, 900, 0, 0, 0)
        ' 今年の合計が０の行（前年のみ）は印字しない
        TestKit.Sale(1, 20240425, 10, 4902, 0, 0, 0, 0, 0, 0)
        TestKit.Sale(1, 20230425, 10, 4902, 2, 500, 400, 0, 0, 0)
        ' Store 2 in 部門 20 has a twin sale of 1/100/60, which gives it twin sori 40.
        TestKit.Sale(2, 20240425, 20, 4901, 1, 100, 50, 1, 100, 60)
    End Sub

    <Fact>
    Public Sub Preview_shows_store_sections_sums_and_conditions()
        TestKit.Reset()
        Sales()
        ' Weather for store 1 on the reference day only.
        TestKit.Sql("INSERT INTO eigyo VALUES (1, 1, 20240425, '晴れ')")
        Dim lst As New List(Of String)
        TestKit.Run("1", TestKit.Act(Sub() TestKit.Dlg.txt日付From.Text = "2024/04/25"), TestKit.Key(5), Preview(lst))
        ' The pages are split on a line of 144 '=' characters: store 1, store 2, then the store
        ' total.
        Dim strPages() As String = lst(0).Split({New String("="c, 144)}, StringSplitOptions.None)
        Assert.Equal(3, strPages.Length)
        ' 店舗 1: 見出し、天候、明細、部門計（前年比 150%・240%、粗利率 25%）、店舗計
        Assert.Matches("店舗\s+1\s+本店\s+天候 : 晴れ", strPages(0))
        Assert.Matches("4901\s+3\s+0\s+3\s+1,200\s+0\s+1,200\s+300\s+0\s+300\s+せんべい\s+25.00%\s+25.00%", strPages(0))
        ' 前年比 150% is kosu 3 against last year's 2, 240% is 1200 against 500, and 300% is sori 300
        ' against last year's 500 − 400 = 100.
        Assert.Matches("部門計\s+10\s+3 .*\s+食品\s+150.00%\s+240.00%\s+25.00%\s+25.00%\s+300.00%", strPages(0))
        Assert.DoesNotContain("タオル", lst(0))
        ' 店舗 2: 前年が０の前年比は空欄、天候は日次の該当店舗のみ
        Assert.Matches("部門計\s+20\s+1\s+1\s+2\s+100\s+100\s+200\s+50\s+40\s+90\s+雑貨\s+50.00%\s+40.00%\s+45.00%\r?\n", strPages(1))
        Assert.DoesNotContain("天候", strPages(1))
        ' 店舗合計
        Assert.Matches("店舗計\s+4\s+1\s+5\s+1,300\s+100\s+1,400\s+350\s+40\s+390\s+店舗合計", strPages(2))
        ' 検索条件
        Assert.Matches("基準日付:\s+2024/04/25", strPages(0))
        Assert.Matches("期間指定\s+日 次", strPages(0))
    End Sub

    <Fact>
    Public Sub TotalPage_1_numbers_pages_through_the_report()
        Dim lst As New List(Of String)
        ' Each pass resets and starts the program anew, so lst gets the preview for TotalPage 0
        ' first, then for TotalPage 1.
        For Each intTotal As Integer In {0, 1}
            TestKit.Reset(intTotalPage:=intTotal)
            Sales()
            TestKit.Run("1", TestKit.Act(Sub() TestKit.Dlg.txt日付From.Text = "2024/04/25"), TestKit.Key(5), Preview(lst))
        Next
        ' 3 頁目（店舗合計）: 通常は店舗内の頁、TotalPage 1 は通し頁だけ
        Dim strPage3() As String = lst.Select(Function(s) s.Split({New String("="c, 144)}, StringSplitOptions.None)(2)).ToArray()
        ' With TotalPage 0, the third page shows running page 3 and also page 1 of the store-total
        ' section.
        Assert.Matches("通頁\s+3 頁\s+1\r?\n", strPage3(0))
        Assert.Matches("[^通]頁\s+3\r?\n", strPage3(1))
        Assert.DoesNotContain("通頁", strPage3(1))
    End Sub

    <Fact>
    Public Sub F7_writes_a_pdf_of_the_report()
        TestKit.Reset()
        Sales()
        ' The file dialog that F7 opens is answered with this name.
        TestKit.gstrFileAnswer = IO.Path.Combine(TestKit.gstrOut, "rpt.pdf")
        TestKit.Run("1", TestKit.Act(Sub() TestKit.Dlg.txt日付From.Text = "2024/04/25"), TestKit.Key(7))
        ' pdftotext writes the text to standard output because of the "-" argument; the output is
        ' read to the end before WaitForExit, so a full pipe cannot hold the process.
        Dim prc As Process = Process.Start(New ProcessStartInfo("pdftotext", "-enc UTF-8 """ & TestKit.gstrFileAnswer & """ -") With {.RedirectStandardOutput = True, .UseShellExecute = False, .StandardOutputEncoding = Text.Encoding.UTF8})
        Dim strText As String = prc.StandardOutput.ReadToEnd()
        prc.WaitForExit()
        Assert.Contains("商 品 別 売 上 詳 細 表（日次）", strText)
        Assert.Contains("せんべい", strText)
    End Sub

End Class
