''' <summary>One test for each job the program offers, driven through Form1's own handlers.</summary>
Public Class JobTests
    ''' <summary>
    ''' A stored auction row for product 100001 that ended a day ago at 900, against a list price of
    ''' 2299. It is SQLite SQL, and the now inside the quoted julianday argument is kept as it is,
    ''' because the Jet-to-SQLite rewrite skips quoted strings.
    ''' </summary>
    Const Headphones As String = "insert into cjj (pmid,spid,pmlx,pmjssj,cjj,syzt,spname,yuanjia) values (11,100001,'拍卖',julianday('now','localtime')-1,900,'未使用','索尼耳机',2299)"

    <Fact>
    Sub Settings_are_saved_and_read_back()
        Using h As New Harness
            h.F.CheckBox1.Checked = True
            h.F.ComboBox2.SelectedIndex = 2
            h.Run("Button4_Click")
            ' A second Form1 reads the saved settings back as a new start would. Its Timer1 is
            ' stopped at once so it does not tick during the test.
            Dim again As New Form1
            again.Show()
            again.Timer1.Enabled = False
            again.Hide()
            Assert.True(again.CheckBox1.Checked)
            Assert.Equal(2, again.ComboBox2.SelectedIndex)
            ' Boxes(1) is the second modal box the harness has closed since this harness started.
            Assert.Contains("设置已保存。", h.Boxes(1))
        End Using
    End Sub

    <Fact>
    Sub Accounts_come_from_the_cookie_files()
        Using h As New Harness
            ' The harness deletes cookie1 to cookie5 and copies back only cookie1, so this empty
            ' cookie5.txt was written while Form1 started.
            Assert.Equal("", File.ReadAllText(Path.Combine(Application.StartupPath, "cookie5.txt")))
            Assert.Equal("夺宝岛用户abcd", CType(h.Field("p_nick"), String())(0))
            Assert.Equal("jd_tester01", CType(h.Field("p_userid"), String())(0))
            Assert.EndsWith("1.0 <1>jd_tester01(金牌会员)", h.F.Text)
        End Using
    End Sub

    <Fact>
    Sub Suggested_ceiling_comes_from_the_history()
        ' The history rows go in through the sql argument, so they are in the database before
        ' Form1 is created.
        Using h As New Harness(sql:=RuleTests.History)
            h.F.TextBox1.Text = "20000001"
            h.Run("Button1_Click")
            Assert.Equal("700", h.F.TextBox2.Text)
        End Using
    End Sub

    <Fact>
    Sub Watch_a_lot()
        Using h As New Harness
            h.Watch("20000001", "400")
            h.F.TextBox1.Text = "20000002"
            Assert.Equal("", h.F.TextBox2.Text)
            h.F.TextBox2.Text = "50"
            ' With a ceiling of 50, the lot is expected in ListView7 rather than in ListView1, as
            ' the asserts below check.
            h.Run("Button2_Click")
            h.F.TextBox2.Text = ""
            ' An empty ceiling adds nothing and leaves a message box, which is the last entry in
            ' Boxes.
            h.Run("Button2_Click")
            Assert.Equal("20000001", h.F.ListView1.Items.Cast(Of ListViewItem).Single().Text)
            Assert.Equal("300", h.F.ListView1.Items(0).SubItems(3).Text)
            Assert.Equal("20000002", h.F.ListView7.Items.Cast(Of ListViewItem).Single().Text)
            Assert.Contains("添加拍卖需要填写<拍卖ID>和<最高出价>", h.Boxes.Last())
        End Using
    End Sub

    <Fact>
    Sub Auto_bid_wins_a_lot_in_its_last_seconds()
        ' The site's lot ends nine seconds after the harness starts, so the auto bid has to act
        ' within the tick loop below.
        Using h As New Harness(prepare:=Sub(s) s.Lots(20000001).EndUtc = Date.UtcNow.AddSeconds(9))
            h.Watch("20000001", "400")
            Dim row = h.F.ListView1.Items(0)
            ' The harness stops Timer1, so the test ticks it once a second for up to 20 seconds
            ' and stops as soon as column 5 shows an outcome.
            For t = 1 To 20
                If row.SubItems(5).Text <> "" Then Exit For
                Threading.Thread.Sleep(1000)
                h.Run("Timer1_Tick")
            Next
            Assert.StartsWith("成交价" & h.Site.Lots(20000001).Price & " 拍卖成功(abcd,abcd)", row.SubItems(5).Text)
            Assert.True(h.Site.Lots(20000001).Price > 300)
            Assert.Equal(Drawing.Color.Red, row.SubItems(8).ForeColor)
        End Using
    End Sub

    <Fact>
    Sub Idle_scan_stores_new_lots_and_settles_watched_ones()
        ' Lot 20000002 ends one second in. The pmid 7 row lies below 20000000, so the count query
        ' further down leaves it out.
        Using h As New Harness(prepare:=Sub(s) s.Lots(20000002).EndUtc = Date.UtcNow.AddSeconds(1),
                               sql:={"insert into cjj (pmid,spid,pmlx,cjj,syzt) values (20000001,100001,'拍卖',0,'')",
                                     "insert into cjj (pmid,spid,pmlx,cjj,syzt) values (7,100002,'拍卖',90,'使用过')"})
            h.Watch("20000002", "10")
            Assert.Equal(1, h.F.ListView7.Items.Count)
            ' The eight-second wait puts the single tick well after lot 20000002 has ended.
            Threading.Thread.Sleep(8000)
            h.Run("Timer1_Tick")
            Assert.Equal("已添加数据4条", h.F.Label10.Text)
            Assert.Equal(6L, h.Db("select count(*) from cjj where pmid>20000000"))
            ' The pmid 7 row was stored with cjj 90, and after the scan its lsjj is expected to be
            ' 90 as well.
            Assert.Equal(90.0, h.Db("select lsjj from cjj where pmid=7"))
            Assert.Equal("20000001", h.F.ListView7.Items.Cast(Of ListViewItem).Single().Text)
        End Using
    End Sub

    <Fact>
    Sub Auction_search_lists_running_lots()
        Using h As New Harness
            h.F.TextBox5.Text = "索尼"
            h.Run("Button11_Click")
            ' The expected ids and their order come from the site's data file, which is read when
            ' the harness builds the site.
            Assert.Equal({"20000001", "20000003"}, h.F.ListView3.Items.Cast(Of ListViewItem).Select(Function(x) x.Text).ToArray())
            Assert.Equal("100001", h.F.ListView3.Items(0).SubItems(7).Text)
        End Using
    End Sub

    <Fact>
    Sub Fixed_price_search_lists_offers()
        Using h As New Harness
            h.F.TextBox8.Text = "电饭煲"
            h.Run("Button14_Click")
            Dim row = h.F.ListView4.Items.Cast(Of ListViewItem).Single()
            Assert.Equal("20000004", row.Text)
            Assert.Equal("199", row.SubItems(5).Text)
        End Using
    End Sub

    <Fact>
    Sub Add_from_search_watches_the_lot_and_stores_the_rule()
        Using h As New Harness
            h.F.TextBox5.Text = "鼠标"
            h.Run("Button11_Click")
            h.F.TabControl1.SelectedIndex = 2
            h.F.ListView3.Items(0).Selected = True
            h.F.TextBox6.Text = "150"
            h.Run("Button12_Click")
            Assert.Equal("20000005", h.F.ListView1.Items(0).Text)
            Assert.Equal(1, h.F.TabControl1.SelectedIndex)
            h.F.TextBox6.Text = "160"
            h.Run("Button22_Click")
            ' Button22 stores the ceiling as a rule keyed by the lot's product id 100004, not by
            ' the lot id.
            Assert.Equal(160.0, h.Db("select zgcj from zgcj where gjc='100004'"))
            Assert.Equal(5, h.F.TabControl1.SelectedIndex)
            h.F.TextBox6.Text = ""
            h.Run("Button12_Click")
            Assert.Contains("添加拍卖需要填写""最高出价""", h.Boxes.Last())
        End Using
    End Sub

    <Fact>
    Sub History_lists_stored_lots()
        ' Row 12 has no usage state and row 13 no list price. Row 14 has pmlx 一口价 instead of 拍卖
        ' and the same name as row 13.
        Using h As New Harness(sql:={Headphones,
                                     "insert into cjj (pmid,spid,pmlx,pmjssj,cjj,spname,yuanjia) values (12,100002,'拍卖',julianday('now','localtime')-1,80,'飞利浦牙刷',399)",
                                     "insert into cjj (pmid,spid,pmlx,pmjssj,cjj,syzt,spname) values (13,100003,'拍卖',julianday('now','localtime')-1,150,'未使用','美的电饭煲')",
                                     "insert into cjj (pmid,spid,pmlx,pmjssj,cjj,syzt,spname) values (14,100003,'一口价',julianday('now','localtime')-1,150,'未使用','美的电饭煲')"})
            h.F.TextBox7.Text = "索尼"
            h.Run("Button18_Click")
            Assert.Equal("11", h.F.ListView5.Items.Cast(Of ListViewItem).Single().Text)
            ' 900 / 2299 = 0.3915, shown in column 4 as 0.39.
            Assert.Equal("0.39", h.F.ListView5.Items(0).SubItems(4).Text)
            ' A row without a usage state is listed; after a row without a list price fails, both
            ' searches can run again.
            h.F.TextBox7.Text = "飞利浦"
            h.Run("Button18_Click")
            Assert.Equal("12", h.F.ListView5.Items.Cast(Of ListViewItem).Single().Text)
            h.F.TextBox7.Text = "美的"
            Assert.ThrowsAny(Of Exception)(Sub() h.Run("Button18_Click"))
            Assert.ThrowsAny(Of Exception)(Sub() h.Run("Button5_Click"))
            Assert.True(h.F.Button18.Enabled And h.F.Button5.Enabled)
            h.F.TextBox7.Text = "索尼"
            ' With ComboBox1 at index 2, the same search finds no row and leaves a message box.
            h.F.ComboBox1.SelectedIndex = 2
            h.Run("Button18_Click")
            Assert.Equal(0, h.F.ListView5.Items.Count)
            Assert.Contains("没有任何数据符合条件。", h.Boxes.Last())
        End Using
    End Sub

    <Fact>
    Sub Fixed_price_history_lists_a_stored_lot_after_its_end_until_marked_sold()
        Using h As New Harness
            ' The lot is set to end three seconds in, and the sleep below lasts until one second
            ' after that end.
            h.Site.Lots(20000006).EndUtc = Date.UtcNow.AddSeconds(3)
            h.F.TextBox8.Text = "豆浆机"
            h.Run("Button14_Click")
            Threading.Thread.Sleep(h.Site.Lots(20000006).EndUtc - Date.UtcNow + TimeSpan.FromSeconds(1))
            ' The stored lot is expected to be found both by its id and by its product name.
            For Each word In {"20000006", "豆浆机"}
                h.F.TextBox7.Text = word
                h.Run("Button5_Click")
                Assert.Equal("20000006", h.F.ListView5.Items.Cast(Of ListViewItem).Single().Text)
            Next
            h.F.TabControl1.SelectedIndex = 4
            ' The first Button7 runs with no row selected. Only the second, after the row is
            ' selected, is expected to mark one record.
            h.Run("Button7_Click")
            h.F.ListView5.Items(0).Selected = True
            h.Run("Button7_Click")
            Assert.Equal("已标记售出状态记录数：1", h.F.Label17.Text)
            ' Once marked sold, the lot no longer shows up in this search.
            h.Run("Button5_Click")
            Assert.Equal(0, h.F.ListView5.Items.Count)
            Assert.Contains("没有任何数据符合条件。", h.Boxes.Last())
        End Using
    End Sub

    <Fact>
    Sub Ceiling_rules_are_saved_loaded_and_deleted()
        Using h As New Harness
            h.F.TextBox3.Text = "耳机"
            h.F.TextBox10.Text = "0.8"
            h.Run("Button8_Click")
            Assert.Equal("耳机", h.F.ListView6.Items(0).Text)
            ' Typing the saved keyword again fills TextBox10 with its 0.8, and selecting the rule
            ' in ListView6 does the same.
            h.F.TextBox3.Text = "耳机"
            Assert.Equal("0.8", h.F.TextBox10.Text)
            h.F.TextBox3.Text = ""
            h.F.TabControl1.SelectedIndex = 5
            h.F.ListView6.Items(0).Selected = True
            Assert.Equal("0.8", h.F.TextBox10.Text)
            h.Run("Button16_Click")
            Assert.Equal(0, h.F.ListView6.Items.Count)
            ' Db returns Nothing when the query gives no row, so Null here means no zgcj row is
            ' left.
            Assert.Null(h.Db("select zgcj from zgcj"))
        End Using
    End Sub

    <Fact>
    Sub Report_is_written_once_a_day()
        Using h As New Harness(sql:={"insert into cjj (pmid,spid,pmlx,pmjssj,cjj,syzt,spname,yuanjia,lsjj,lsjjsj) values (11,100001,'拍卖',julianday('now','localtime')-1,900,'未使用','索尼耳机',2000,900,julianday('now','localtime'))"})
            h.Run("Button24_Click")
            ' The file name starts with today's date, so a second run on the same day finds it
            ' already there. The harness deletes every .xls file on Dispose.
            Dim report = Path.Combine(Application.StartupPath, Format(Now, "yyyyMMdd") & "夺宝岛商品历史价格统计表（数据不完整仅供参考）.xls")
            ' The third line holds the stored row: list price 2000, last price 900, and 900 / 2000
            ' = 0.45 in the fifth column.
            Assert.Equal("100001" & vbTab & "索尼耳机" & vbTab & "未使用" & vbTab & "2000" & vbTab & "0.45+" & vbTab & "900" & vbTab & "900" & vbTab & "900" & vbTab & "1" & vbTab & "-1" & vbTab, File.ReadAllLines(report)(2))
            h.Run("Button24_Click")
            Assert.Contains("文件已存在", h.Boxes.Last())
        End Using
    End Sub

    <Fact>
    Sub Product_history_from_a_watched_row()
        Using h As New Harness(sql:={Headphones})
            h.Watch("20000001", "400")
            h.F.TabControl1.SelectedIndex = 1
            h.F.ListView1.Items(0).Selected = True
            ' Button10 is expected to copy the row's product id 100001 into TextBox7 and list the
            ' Headphones row, pmid 11, on tab 4.
            h.Run("Button10_Click")
            Assert.Equal("100001", h.F.TextBox7.Text)
            Assert.Equal("11", h.F.ListView5.Items(0).Text)
            Assert.Equal(4, h.F.TabControl1.SelectedIndex)
        End Using
    End Sub

    <Fact>
    Sub Details_show_the_log_and_the_discount()
        Using h As New Harness(sql:={Headphones})
            ' A rule keyed by product id 100001 with 0.5, which the history row for that product
            ' shows later in Label16.
            h.F.TextBox3.Text = "100001"
            h.F.TextBox10.Text = "0.5"
            h.Run("Button8_Click")
            h.Watch("20000001", "400")
            ' The log column is filled in directly, so selecting the row only has to copy it into
            ' TextBox9.
            h.F.ListView1.Items(0).SubItems(12).Text = "出价记录"
            h.F.TabControl1.SelectedIndex = 1
            h.F.ListView1.Items(0).Selected = True
            Assert.Equal("出价记录", h.F.TextBox9.Text)
            h.F.TextBox7.Text = "索尼"
            h.Run("Button18_Click")
            h.F.TabControl1.SelectedIndex = 4
            h.F.ListView5.Items(0).Selected = True
            Assert.Equal("当前设置拍卖折扣：0.5", h.F.Label16.Text)
        End Using
    End Sub
End Class
