''' <summary>Name look-ups and messages on the connection the started program opened.</summary>
Public Class MasterTests

    <Fact>
    Public Sub Look_ups_give_names_or_empty_and_messages_by_number()
        TestKit.Reset()
        TestKit.Sql("INSERT INTO sname VALUES (1, 999, 52, '専門店', 1)")
        Dim lst As New List(Of String)
        ' The look-ups run inside Run, on the connection the started program opened.
        TestKit.Run("", TestKit.Act(
            Sub()
                ' Unknown codes such as store 9 and class 4 give an empty string rather than
                ' failing.
                lst.AddRange({gFnc店舗名称取得(1), gFnc店舗名称取得(9), gFnc分類名称取得(5), gFnc部門名称取得(10),
                              gFncﾒｰｶｰ名称取得(7), gFncｸﾗｽ名称取得(3), gFncｸﾗｽ名称取得(4)})
                ' 商品店舗ロック 0: 全店共通の店舗 0 の商品
                lst.AddRange({gFnc商品名称取得(1, 4901), gFnc商品名称取得(99999, 4902), gFnc商品名称取得(1, 4999)})
                ' Joins the maker name, part number, colour name and size name with spaces; an
                ' unknown product gives an empty string.
                lst.AddRange({FncHINCOSI_GET(1, 4901), FncHINCOSI_GET(99999, 4999)})
                ' A known message returns True and leaves its text in mstrMsg_1; number 99 returns
                ' False.
                lst.Add(gobjCommDB.FncGET_MSG(15, 15) & gobjCommDB.mstrMsg_1)
                lst.Add(gobjCommDB.FncGET_MSG(99, 99))
            End Sub))
        Assert.Equal({"本店", "", "菓子", "食品", "アサヒ", "定番", "",
                      "せんべい", "タオル", "",
                      "アサヒ HB-1 赤 Ｍ", "",
                      "True該当するデータがありません。", "False"}, lst)
    End Sub

    <Fact>
    Public Sub Store_lock_1_looks_products_up_per_store()
        TestKit.Reset()
        ' Store lock 1 makes the product look-up depend on the store code.
        TestKit.Sql("INSERT INTO sname VALUES (1, 999, 40, '商品店舗ロック', 1)")
        TestKit.Sql("INSERT INTO syohn (kaisya, tenpo, cd, name) VALUES (1, 1, 4901, '本店せんべい')")
        Dim lst As New List(Of String)
        TestKit.Run("", TestKit.Act(Sub() lst.AddRange({gFnc商品名称取得(1, 4901), gFnc商品名称取得(2, 4901), gFnc商品名称取得(99999, 4901)})))
        ' Store 1 gets its own product name, store 2 has none, and 99999 still finds the store-0
        ' name.
        Assert.Equal({"本店せんべい", "", "せんべい"}, lst)
    End Sub

End Class
