''' <summary>subプリント実行処理 as F5 runs it, on sales rows made here.</summary>
Public Class QueryTests

    ''' <summary>
    ''' Joins one "D_KOSU/D_SORI/D_KOSU_S/D_SORI_S/D_TOTAL_KOSU:ZD_KOSU/ZD_SORI" entry per gdtbMain
    ''' row of the store, in table order, so a whole store's figures compare as one string; it reads
    ''' the table left behind after Run returns.
    ''' </summary>
    Private Function Figures(ByVal intTenpo As Integer) As String
        Return String.Join(" ", ModMT2142_Main.gdtbMain.Rows.Cast(Of DataRow).Where(Function(r) r("TENPO") = intTenpo).Select(
            Function(r) String.Format("{0}/{1}/{2}/{3}/{4}:{5}/{6}", r("D_KOSU"), r("D_SORI"), r("D_KOSU_S"), r("D_SORI_S"), r("D_TOTAL_KOSU"), r("ZD_KOSU"), r("ZD_SORI"))))
    End Function

    <Fact>
    Public Sub Store_and_total_rows_hold_this_period_and_the_same_day_last_year()
        TestKit.Reset()
        ' Store 1 on the reference day: kosu 3, urkei 1200 and dkei 900 give D_SORI 300; the twins
        ' 1, 100 and 80 give D_KOSU_S 1 and D_SORI_S 20, and D_TOTAL_KOSU is 3 + 1 = 4.
        TestKit.Sale(1, 20240229, 10, 4901, 3, 1200, 900, 1, 100, 80)
        TestKit.Sale(2, 20240229, 10, 4901, 2, 800, 600, 0, 0, 0)
        ' The day before the reference day must stay out, or its kosu 100 would show in D_KOSU.
        TestKit.Sale(1, 20240228, 10, 4901, 100, 100, 0, 0, 0, 0)
        ' 2/29 の前年は 2/28
        TestKit.Sale(1, 20230228, 10, 4901, 4, 1000, 700, 0, 0, 0)
        ' The preview step only lets the window close; the figures are read afterwards from
        ' gdtbMain.
        TestKit.Run("1", TestKit.Act(Sub() TestKit.Dlg.txt日付From.Text = "2024/02/29"), TestKit.Key(5), TestKit.Window("mFrmRptPrint", Sub(f) Return))
        Assert.Equal("3/300/1/20/4:4/300", Figures(1))
        Assert.Equal("2/200/0/0/2:0/0", Figures(2))
        ' Store 99999 holds the sum of both stores (3 + 2 = 5, 300 + 200 = 500), with last year's
        ' 4/300 coming from store 1 alone.
        Assert.Equal("5/500/1/20/6:4/300", Figures(99999))
    End Sub

    <Fact>
    Public Sub Each_period_takes_its_own_range_this_year_and_last_year()
        Dim lst As New List(Of String)
        TestKit.Reset()
        ' 基準日 2024/04/25（木）、週は日曜始まり、締日 20、期首 4
        For Each intDay As Integer() In New Integer()() {New Integer() {20240425, 1}, New Integer() {20240421, 10}, New Integer() {20240420, 100}, New Integer() {20240620, 1000}, New Integer() {20250320, 10000}, New Integer() {20240520, 100000}, New Integer() {20250321, 1000000}, New Integer() {20230421, 7}}
            ' Each day gets a different power of ten as kosu, so the digits of the summed D_KOSU
            ' show which days a period took in; the 7 on 2023/04/21 shows whether last year's
            ' range reaches that day.
            TestKit.Sale(1, intDay(0), 10, 4901, intDay(1), 0, 0, 0, 0, 0)
        Next
        Dim steps As New List(Of Func(Of Boolean))
        For intP As Integer = 1 To 6
            ' All the lambdas share the For variable and run only after the loop has ended, so
            ' this copy keeps each step's own period number.
            Dim intPeriod As Integer = intP
            steps.Add(TestKit.Act(Sub()
                                      With TestKit.Dlg
                                          Dim rbn() As RadioButton = {.rbn2_1, .rbn2_2, .rbn2_3, .rbn2_4, .rbn2_5, .rbn2_6}
                                          rbn(intPeriod - 1).Checked = True
                                      End With
                                      ' Only the sixth period uses the To field: its 2024/04/20–21
                                      ' range gives 100 + 10 = 110, while the first period's
                                      ' result of 1 shows 4/21 is not counted there.
                                      TestKit.Dlg.txt日付From.Text = IIf(intPeriod = 6, "2024/04/20", "2024/04/25")
                                      TestKit.Dlg.txt日付To.Text = "2024/04/21"
                                  End Sub))
            steps.Add(TestKit.Key(5))
            ' All sales are of one product in one 部門, so store 1's first row carries the period's
            ' D_KOSU and ZD_KOSU.
            steps.Add(TestKit.Window("mFrmRptPrint", Sub(f) lst.Add(Figures(1).Split("/"c)(0) & ":" & Figures(1).Split(":"c)(1).Split("/"c)(0))))
        Next
        ' All eighteen steps run in one program start, so the dialog keeps every field between
        ' presses.
        TestKit.Run("1", steps.ToArray())
        ' The second period takes 4/21–4/25 (10 + 1), the third adds 5/20 but not 4/20 (100011),
        ' the fourth adds 4/20 and 6/20, and the fifth adds 2025/03/20 but not 2025/03/21; only
        ' the last four periods reach last year's 7.
        Assert.Equal({"1:0", "11:0", "100011:7", "101111:7", "111111:7", "110:7"}, lst)
    End Sub

    <Fact>
    Public Sub Units_group_and_orders_sort_the_rows()
        Dim lst As New List(Of String)
        TestKit.Reset()
        ' urkei minus dkei gives sori 400, 50 and 100, so ordering by quantity, by sales and by
        ' sori each puts the three products in a different order.
        TestKit.Sale(1, 20240425, 10, 4901, 1, 500, 100, 0, 0, 0)
        TestKit.Sale(1, 20240425, 10, 4902, 5, 900, 850, 0, 0, 0)
        TestKit.Sale(1, 20240425, 10, 4903, 3, 100, 0, 0, 0, 0)
        Dim steps As New List(Of Func(Of Boolean))
        ' The unit buttons come first and the class one stays chosen, so every order step shows
        ' SUB 3.
        For Each strRbn As String In {"rbn1_1", "rbn1_2", "rbn1_3", "rbn1_4", "rbn3_2", "rbn3_3", "rbn3_4", "rbn3_1"}
            Dim strName As String = strRbn
            steps.Add(TestKit.Act(Sub()
                                      CType(TestKit.Dlg.GetType().GetField(strName).GetValue(TestKit.Dlg), RadioButton).Checked = True
                                      TestKit.Dlg.txt日付From.Text = "2024/04/25"
                                  End Sub))
            steps.Add(TestKit.Key(5))
            steps.Add(TestKit.Window("mFrmRptPrint", Sub(f) lst.Add(TestKit.RowKeys(1))))
        Next
        TestKit.Run("1", steps.ToArray())
        ' 集計単位: 分類 5、部門 10、メーカー 7、クラス 3 ／ 集計順位: 数量、売上、粗利の降順、商品番号
        Assert.Equal({"5/4901 5/4902 5/4903", "10/4901 10/4902 10/4903", "7/4901 7/4902 7/4903", "3/4901 3/4902 3/4903",
                      "3/4902 3/4903 3/4901", "3/4902 3/4901 3/4903", "3/4901 3/4903 3/4902", "3/4901 3/4902 3/4903"}, lst)
    End Sub

    <Fact>
    Public Sub Ranges_narrow_the_rows_and_no_rows_give_message_15()
        Dim lst As New List(Of String)
        TestKit.Reset()
        TestKit.Sale(1, 20240425, 10, 4901, 1, 100, 50, 0, 0, 0)
        TestKit.Sale(1, 20240425, 20, 4902, 1, 100, 50, 0, 0, 0)
        TestKit.Sale(2, 20240425, 10, 4903, 1, 100, 50, 0, 0, 0)
        ' In one run: the 部門 range alone, then the store range on top of it, then a 部門 range from
        ' 20 to 10 that matches nothing.
        TestKit.Run("1",
            TestKit.Act(Sub()
                            TestKit.Dlg.txt日付From.Text = "2024/04/25"
                            TestKit.Dlg.txt部門From.Text = "10"
                            TestKit.Dlg.txt部門To.Text = "10"
                        End Sub),
            TestKit.Key(5),
            TestKit.Window("mFrmRptPrint", Sub(f) lst.Add(TestKit.RowKeys(1) & " " & TestKit.RowKeys(2))),
            TestKit.Act(Sub()
                            TestKit.Dlg.txt店舗From.Text = "2"
                            TestKit.Dlg.txt店舗To.Text = "2"
                        End Sub),
            TestKit.Key(5),
            TestKit.Window("mFrmRptPrint", Sub(f) lst.Add(TestKit.RowKeys(1) & " " & TestKit.RowKeys(2) & " " & TestKit.RowKeys(99999))),
            TestKit.Act(Sub() TestKit.Dlg.txt部門From.Text = "20"),
            TestKit.Key(5),
            TestKit.Act(Sub() lst.Add(Application.OpenForms.OfType(Of mFrmRptPrint).Count())))
        ' The second entry starts with a blank because store 1 has no rows once only store 2 is in
        ' range, and total store 99999 repeats store 2's row.
        Assert.Equal({"10/4901 10/4903", " 10/4903 10/4903", "0"}, lst)
        Assert.Equal({"該当するデータがありません。"}, TestKit.gMessages)
    End Sub

End Class
