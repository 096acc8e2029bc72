''' <summary>Shift+F5 設定 and F6 printing to the chosen printer.</summary>
Public Class SettingsTests

    ''' <summary>
    ''' A step that waits for the settings window, types the printer name into its combo box, and
    ''' presses OK or Cancel.
    ''' </summary>
    Private Function Settings(ByVal strPrinter As String, ByVal blnOK As Boolean) As Func(Of Boolean)
        Return TestKit.Window("FrmMT2142_設定", Sub(f)
                                                   Dim frm As FrmMT2142_設定 = f
                                                   frm.cmbPrinter.Text = strPrinter
                                                   If blnOK Then frm.btnOK.PerformClick() Else frm.btnCancel.PerformClick()
                                               End Sub)
    End Function

    <Fact>
    Public Sub OK_keeps_the_printer_for_the_next_start_and_F6_prints_there()
        Dim lst As New List(Of String)
        TestKit.Reset()
        TestKit.Sale(1, 20240425, 10, 4901, 3, 1200, 900, 0, 0, 0)
        ' Key 17 is Shift+F5; the second press picks PRN-B but cancels, so gstrPrinterNm must stay
        ' PRN-A.
        TestKit.Run("", TestKit.Key(17), Settings("PRN-A", True),
                    TestKit.Act(Sub() lst.Add(ModMT2142_Main.gstrPrinterNm & "/" & TestKit.Dlg.CntHP.mcntHP_NAME(11))),
                    TestKit.Key(17), Settings("PRN-B", False),
                    TestKit.Act(Sub() lst.Add(ModMT2142_Main.gstrPrinterNm)))
        ' OK writes the printer into the screen definition file in Shift_JIS.
        Assert.Contains("<Xmlプリンター>PRN-A</Xmlプリンター>", IO.File.ReadAllText(TestKit.gstrDef, Text.Encoding.GetEncoding("Shift_JIS")))

        ' 次の起動で画面定義から読み、F6 はそのプリンターへ
        TestKit.Run("1",
                    TestKit.Act(Sub()
                                    ' No Reset runs between the two starts, so this start reads
                                    ' the definition file written above.
                                    lst.Add(TestKit.Dlg.CntHP.mcntHP_NAME(11))
                                    TestKit.Dlg.txt日付From.Text = "2024/04/25"
                                End Sub),
                    TestKit.Key(6),
                    TestKit.Act(Sub() lst.Add(TestKit.StatusLine())))
        Assert.Equal({"PRN-A/PRN-A", "PRN-A", "PRN-A", "印刷が終了しました。"}, lst)
        ' The printed text is looked for under the printer's name in the test output folder.
        Assert.Contains("せんべい", IO.File.ReadAllText(IO.Path.Combine(TestKit.gstrOut, "PRN-A.txt")))
    End Sub

End Class
