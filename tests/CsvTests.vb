''' <summary>F8 ＣＳＶ with the file dialog answered here.</summary>
Public Class CsvTests

    ''' <summary>
    ''' The file dialog is answered with this path, so each test reads the CSV back from the test
    ''' output folder.
    ''' </summary>
    Private ReadOnly mstrFile As String = IO.Path.Combine(TestKit.gstrOut, "out.csv")

    Private Function Lines() As String()
        ' The CSV is read back as Shift_JIS; the expected Japanese headers and names only match
        ' under that encoding.
        Return IO.File.ReadAllLines(mstrFile, Text.Encoding.GetEncoding("Shift_JIS"))
    End Function

    <Fact>
    Public Sub F8_writes_sorted_rows_with_ratios_and_F1_keeps_the_folder()
        TestKit.Reset()
        ' As the expected rows bear out, the arguments run store, date, department, product,
        ' regular quantity, sales and cost, then sale-price quantity, sales and cost. The 2023 row
        ' is the same day a year earlier and feeds only the year-on-year columns.
        TestKit.Sale(1, 20240425, 10, 4901, 150, 1200, 900, 0, 0, 0)
        TestKit.Sale(1, 20230425, 10, 4901, 120, 1000, 800, 0, 0, 0)
        TestKit.Sale(1, 20240425, 10, 4902, 5, 500, 450, 2, 100, 90)
        TestKit.gstrFileAnswer = mstrFile
        TestKit.Run("1", TestKit.Act(Sub() TestKit.Dlg.txt日付From.Text = "2024/04/25"), TestKit.Key(8))
        ' For 4901 the gross 1200-900=300 gives 25.00, quantity 150/120 gives 125.00 and sales
        ' 1200/1000 give 120.00. The last column compares 300 with last year's gross 1000-800=200,
        ' giving 150.00. 4902 has no prior year, so its ratios are 0.00, and its gross 50+10=60 on
        ' sales of 600 gives 10.00. Each product then appears again under the store total rows,
        ' with the store column blank.
        Assert.Equal({"商品別売上詳細表(日次)(MT2142)", "",
                      "店舗,店舗名称,部門,部門名称,商品,商品名称,定番数量,特売数量,総数量,前年対比＿数量,定番売上,特売売上,総売上,前年対比＿売上,定番粗利,粗利率＿定番,特売粗利,粗利率＿特売,総粗利額,粗利率＿総,前年対比",
                      "1,本店,10,食品,4901,せんべい,150,0,150,125.00,1200,0,1200,120.00,300,25.00,0,0.00,300,25.00,150.00,",
                      "1,本店,10,食品,4902,タオル,5,2,7,0.00,500,100,600,0.00,50,10.00,10,10.00,60,10.00,0.00,",
                      ",店舗合計,10,食品,4901,せんべい,150,0,150,125.00,1200,0,1200,120.00,300,25.00,0,0.00,300,25.00,150.00,",
                      ",店舗合計,10,食品,4902,タオル,5,2,7,0.00,500,100,600,0.00,50,10.00,10,10.00,60,10.00,0.00,"}, Lines())
        ' After the write, the ini text holds the output folder as the last CSV path, not the file
        ' name.
        Assert.Contains("<XmlCSV_WRITE_PATHLast>" & TestKit.gstrOut & "</XmlCSV_WRITE_PATHLast>", TestKit.IniText())
    End Sub

    <Fact>
    Public Sub Senmon_mode_adds_the_product_columns()
        TestKit.Reset()
        ' This sname row turns on the layout whose brand, part number, colour and size columns the
        ' header check expects.
        TestKit.Sql("INSERT INTO sname VALUES (1, 999, 52, '専門店', 1)")
        TestKit.Sale(1, 20240425, 10, 4901, 1, 100, 50, 0, 0, 0)
        TestKit.Sale(1, 20240425, 10, 4999, 1, 100, 50, 0, 0, 0)
        TestKit.gstrFileAnswer = mstrFile
        TestKit.Run("1", TestKit.Act(Sub()
                                         TestKit.Dlg.txt日付From.Text = "2024/04/25"
                                         TestKit.Dlg.chk1_2.Checked = False
                                     End Sub), TestKit.Key(8))
        Dim strLines() As String = Lines()
        Assert.Contains(",ブランド,ブランド名称,品番,カラー,カラー名称,サイズ,サイズ名称,", strLines(2))
        ' The colour and size names keep a leading space in the expected row.
        Assert.StartsWith("1,本店,10,食品,4901,せんべい,7,アサヒ,HB-1,2, 赤,3, Ｍ,1,0,1,", strLines(3))
        ' 4999 has no product master entry, so its name and all eight product columns stay empty
        ' before the quantities.
        Assert.StartsWith("1,本店,10,食品,4999,,,,,,,,,1,0,1,", strLines(4))
    End Sub

    <Fact>
    Public Sub A_wrong_name_or_cancel_writes_nothing()
        ' Collects the write status and the status line after each F8.
        Dim lst As New List(Of String)
        TestKit.Reset()
        TestKit.Sale(1, 20240425, 10, 4901, 1, 100, 50, 0, 0, 0)
        TestKit.Run("1",
                    TestKit.Act(Sub()
                                    TestKit.Dlg.txt日付From.Text = "2024/04/25"
                                    ' A name ending in .txt is refused, giving status 2 and the
                                    ' file name message.
                                    TestKit.gstrFileAnswer = IO.Path.Combine(TestKit.gstrOut, "out.txt")
                                End Sub),
                    TestKit.Key(8),
                    TestKit.Act(Sub()
                                    lst.Add(ModMT2142_Main.gobjCommDB.mintCSV_Write_Status & TestKit.StatusLine())
                                    ' A Nothing answer stands for a cancelled dialog, giving
                                    ' status 1.
                                    TestKit.gstrFileAnswer = Nothing
                                End Sub),
                    TestKit.Key(8),
                    TestKit.Act(Sub() lst.Add(ModMT2142_Main.gobjCommDB.mintCSV_Write_Status & TestKit.StatusLine())))
        Assert.Equal({"2ＣＳＶファイル名に誤りがあります。", "1ファイルの選択をキャンセルしました。"}, lst)
        ' Neither attempt leaves any file in the output folder.
        Assert.Empty(IO.Directory.GetFiles(TestKit.gstrOut))
    End Sub

End Class
