''' <summary>
''' Starts the program after a fresh reset and checks what it builds at start: a default screen
''' definition file with the report title, 期首 4 and 締日 20 from the systm row (1, 4, 20), gintSENMON
''' 1 after the added sname row, and the dialog and key-panel names. A definition file cut off
''' mid-tag instead yields exactly one message box.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub Start_writes_the_default_definition_and_reads_the_masters()
        TestKit.Reset()
        TestKit.Sql("INSERT INTO sname VALUES (1, 999, 52, '専門店', 1)")
        Dim strSeen As String = Nothing
        TestKit.Run("", TestKit.Act(Sub() strSeen = TestKit.Dlg.Text & "|" & TestKit.Dlg.CntHP.mcntHP_NAME(1) & "|" & TestKit.Dlg.CntFP.mcntFPstrB_NAME(5)))
        Assert.True(IO.File.Exists(TestKit.gstrDef))
        Assert.Equal("商 品 別 売 上 詳 細 表", ModMT2142_Main.gudt項目Data(0).mstrMemo1.Trim())
        Assert.Equal(4, ModMT2142_Main.gint期首)
        Assert.Equal(20, ModMT2142_Main.gint締日)
        Assert.Equal(1, ModMT2142_Main.gintSENMON)
        ' 見出しの名称は設定の Xml名称
        Assert.Equal("MT2142商品別売上詳細表|本社|表示", strSeen)
    End Sub

    <Fact>
    Public Sub A_broken_definition_file_shows_message_90()
        TestKit.Reset()
        IO.File.WriteAllText(TestKit.gstrDef, "<XmlData><Xmlタイトル>")
        TestKit.Run("")
        Assert.Equal({"画面定義ファイルが読めません。"}, TestKit.gMessages)
    End Sub

End Class
