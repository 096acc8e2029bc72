''' <summary>The print-range dialog as the start form fills and shows it.</summary>
Public Class DialogTests

    <Fact>
    Public Sub Command_line_chooses_the_period()
        Dim lst As New List(Of String)
        TestKit.Reset()
        ' The argument picks the period: "3" checks rbn2_3, while an empty or unknown argument
        ' falls back to rbn2_6 with the end date box shown.
        For Each strCommand As String In {"3", "", "x"}
            TestKit.Run(strCommand, TestKit.Act(Sub() lst.Add(TestKit.Dlg.rbn2_3.Checked & "/" & TestKit.Dlg.rbn2_6.Checked & "/" & TestKit.Dlg.txt日付To.Visible)))
        Next
        ' 期間指定のときだけ終了日付を入力できる
        Assert.Equal({"True/False/False", "False/True/True", "False/True/True"}, lst)
    End Sub

    <Fact>
    Public Sub An_empty_box_or_no_store_choice_gives_message_17_and_no_output()
        Dim lst As New List(Of String)
        TestKit.Reset()
        TestKit.Sale(1, 20240425, 10, 4901, 1, 100, 50, 0, 0, 0)
        TestKit.Run("1",
            TestKit.Act(Sub()
                            TestKit.Dlg.txt日付From.Text = "2024/04/25"
                            ' An empty store box is refused on F5.
                            TestKit.Dlg.txt店舗From.Text = ""
                        End Sub),
            TestKit.Key(5),
            TestKit.Act(Sub()
                            lst.Add(TestKit.StatusLine())
                            TestKit.Dlg.txt店舗From.Text = "0"
                            ' Clearing both store choices is refused on F8.
                            TestKit.Dlg.chk1_1.Checked = False
                            TestKit.Dlg.chk1_2.Checked = False
                        End Sub),
            TestKit.Key(8),
            TestKit.Act(Sub() lst.Add(TestKit.StatusLine())))
        Assert.Equal({"入力内容に誤りがあります。", "入力内容に誤りがあります。"}, lst)
        ' Neither key ran the query, and no file was written.
        Assert.Equal(0, ModMT2142_Main.gdtbMain.Rows.Count)
        Assert.Empty(IO.Directory.GetFiles(TestKit.gstrOut))
    End Sub

    <Fact>
    Public Sub Shift_F1_sets_the_tanto_that_F1_saves()
        Dim strHeader As String = Nothing
        TestKit.Reset()
        ' The input prompt is answered with 42; the header shows it padded to five digits, and the
        ' ini saves it the same way.
        TestKit.gstrInputAnswer = "42"
        TestKit.Run("", TestKit.Key(13), TestKit.Act(Sub() strHeader = TestKit.Dlg.CntHP.mcntHP_NAME(8)))
        Assert.Equal("00042", strHeader)
        Assert.Contains("<Xml担当者>00042</Xml担当者>", TestKit.IniText())
    End Sub

    <Fact>
    Public Sub A_single_store_setting_fixes_the_store_box_and_the_query()
        Dim strBox As String = Nothing
        ' A single-store setting of 2 fills the store box with 2 and disables it.
        TestKit.Reset(intTenpo:=2)
        TestKit.Sale(1, 20240425, 10, 4901, 1, 100, 50, 0, 0, 0)
        TestKit.Sale(2, 20240425, 10, 4902, 2, 200, 100, 0, 0, 0)
        TestKit.Run("1",
            TestKit.Act(Sub()
                            strBox = TestKit.Dlg.txt店舗From.Text & "/" & TestKit.Dlg.txt店舗From.Enabled
                            TestKit.Dlg.txt日付From.Text = "2024/04/25"
                        End Sub),
            TestKit.Key(5),
            TestKit.Window("mFrmRptPrint", Sub(f) Return))
        Assert.Equal("2/False", strBox)
        ' Store 1 has a sale on the same day, but the query returns only store 2's row.
        Assert.Equal({2}, ModMT2142_Main.gdtbMain.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("TENPO"))))
    End Sub

End Class
