Imports System.Collections.Specialized
Imports System.Web

''' <summary>The rules, branches and error paths the jobs rest on, through Form1's own members.</summary>
Public Class RuleTests
    ''' <summary>
    ''' Seed rows for the cjj table: two earlier results for spid 100001 (1000 one day ago, 600 two
    ''' days ago) and one for spid 100004 (200 one day ago), relative to local now so they stay
    ''' recent on every run.
    ''' </summary>
    Friend Shared ReadOnly History As String() = {
        "insert into cjj (pmid,spid,pmlx,pmjssj,cjj,syzt) values (1,100001,'拍卖',julianday('now','localtime')-1,1000,'未使用')",
        "insert into cjj (pmid,spid,pmlx,pmjssj,cjj,syzt) values (2,100001,'拍卖',julianday('now','localtime')-2,600,'未使用')",
        "insert into cjj (pmid,spid,pmlx,pmjssj,cjj,syzt) values (3,100004,'拍卖',julianday('now','localtime')-1,200,'未使用')"}

    ''' <summary>
    ''' Empties zgcj so each call sees at most the one rule given, then asks jszgcj for lot pmid's
    ''' ceiling; the function's own return variable is passed as jszgcj's second argument, so the
    ''' test relies on jszgcj writing the ceiling into it, while cjxx and jj only receive the other
    ''' outputs.
    ''' </summary>
    Private Shared Function Ceiling(ByVal h As Harness, ByVal pmid As Long, Optional ByVal rule As String = Nothing) As Long
        h.Db("delete from zgcj")
        ' The rule text is spliced raw into VALUES, so callers pass a quoted SQL pair such as
        ' "'索尼',0.5" (gjc then zgcj); rq is stamped with local now.
        If rule IsNot Nothing Then h.Db("insert into zgcj (gjc,zgcj,rq) values (" & rule & ",julianday('now','localtime'))")
        Dim cjxx As Form1.xx, jj As Long
        h.F.jszgcj(pmid, Ceiling, cjxx, jj)
    End Function

    ''' <summary>Another bidder on the stand-in site, as a second browser would bid.</summary>
    Private Shared Function Outbid(ByVal h As Harness, ByVal pmid As Long, ByVal price As Long) As String
        ' Posts a bid with another pin and IP through h.Site.Answer, so the site counts it as a
        ' different bidder from Form1's account, and returns the reply text.
        Return h.Site.Answer("paimai.jd.com", "/services/bid.action", HttpUtility.ParseQueryString("paimaiId=" & pmid & "&price=" & price), New NameValueCollection, "pin=jd_tester02", "10.0.0.2")
    End Function

    <Fact>
    Sub Ceiling_rules_of_jszgcj()
        Using h As New Harness(sql:=History)
            Assert.Equal(350, Ceiling(h, 20000001, "'索尼',0.5"))
            Assert.Equal(750, Ceiling(h, 20000001, "'100001',750"))
            ' A rule value of 2000 still yields 800, so a larger rule does not lift the result
            ' above that.
            Assert.Equal(800, Ceiling(h, 20000001, "'耳机',2000"))
            Assert.Equal(441, Ceiling(h, 20000003))
            Assert.Equal(104, Ceiling(h, 20000005))
            Assert.Equal(1, Ceiling(h, 20000002))
            ' Once CheckBox7 is cleared and no rule exists, lot 20000001 falls to 1, the same
            ' value lot 20000002 gives.
            h.F.CheckBox7.Checked = False
            Assert.Equal(1, Ceiling(h, 20000001))
        End Using
    End Sub

    <Fact>
    Sub Hqcjj_reads_running_ended_fixed_and_unknown_lots()
        ' Lot 20000002 ends two seconds in; the 2.5 s sleep below lets it close after the outside
        ' bid of 90.
        Using h As New Harness(prepare:=Sub(s) s.Lots(20000002).EndUtc = Date.UtcNow.AddSeconds(2))
            Dim x = h.F.hqcjj(20000001, "")
            Assert.Equal({1L, 300, 0, 5L, 200L, 2299, 1999}, {x.zt, x.dqjg, x.jiage, x.zdjj, x.zgjj, x.yuanjia, x.scjg})
            Assert.Equal({"未使用", "索尼 WH-1000XM4 无线降噪耳机", "完好", "充电线，说明书", "拍卖"}, {x.syzt, x.spname, x.bzwg, x.fjqd, x.pmlx})
            Assert.Contains("出价成功", Outbid(h, 20000002, 90))
            Threading.Thread.Sleep(2500)
            x = h.F.hqcjj(20000002, "")
            ' An ended lot reports zt 2, and both jiage and dqjg take the winning 90.
            Assert.Equal({2L, 90, 90}, {x.zt, x.jiage, x.dqjg})
            Assert.Equal("***wxyz", x.pmz)
            ' hqcjj also stores the masked winner in cjj.
            Assert.Equal("***wxyz", h.Db("select pmz from cjj where pmid=20000002"))
            x = h.F.hqcjj(20000004, "")
            ' Fixed-price lots are compared as strings, so 199 and 0.5 must format exactly.
            Assert.Equal({"一口价", "199", "0.5"}, {x.pmlx, CStr(x.jiage), CStr(x.zhekou)})
            Assert.Equal(199.0, h.Db("select cjj from cjj where pmid=20000004"))
            ' An unknown lot returns zeros and an empty name and writes no cjj row.
            x = h.F.hqcjj(20009999, "")
            Assert.Equal({0L, 0, 0L}, {x.zt, x.dqjg, x.spid})
            Assert.Equal("", x.spname)
            Assert.Null(h.Db("select pmid from cjj where pmid=20009999"))
        End Using
    End Sub

    <Fact>
    Sub Addpm_routes_by_ceiling_fills_the_automatic_one_and_skips_duplicates()
        Using h As New Harness(prepare:=Sub(s)
                                            s.Lots(20000002).Retail = 2000
                                            s.Lots(20000005).Retail = 0
                                        End Sub)
            h.F.CheckBox4.Checked = True
            Dim x = h.F.hqcjj(20000002, "")
            ' The same line is added twice; the second call is dropped without a second row.
            h.F.addpm("20000002 0 80 1", x, "", "拍卖")
            h.F.addpm("20000002 0 80 1", x, "", "拍卖")
            Dim row = h.F.ListView1.Items.Cast(Of ListViewItem).Single()
            Assert.Equal("200", row.SubItems(2).Text)
            Assert.Equal(Drawing.Color.Gray, row.ForeColor)
            ' Lot 20000001 lands in ListView7 with 230 in its third column, not in ListView1.
            h.F.addpm("20000001 0 300 1", h.F.hqcjj(20000001, ""), "", "拍卖")
            Assert.Equal("230", h.F.ListView7.Items(0).SubItems(2).Text)
            ' With Retail set to 0, lot 20000005's third column reads "0".
            h.F.addpm("20000005 0 120 1", h.F.hqcjj(20000005, ""), "", "拍卖")
            Assert.Equal("0", h.F.ListView7.Items(1).SubItems(2).Text)
            ' When the second field is 1 and a keyword is given, the row goes to ListView3, and a
            ' repeat raises a message box instead of adding a row.
            h.F.addpm("20000002 1 80 1", x, "索尼", "拍卖")
            h.F.addpm("20000002 1 80 1", x, "索尼", "拍卖")
            Assert.Equal(1, h.F.ListView3.Items.Count)
            Assert.Contains("此拍卖ID已存在", h.Boxes.Last())
        End Using
    End Sub

    <Fact>
    Sub Lost_lots_are_settled_with_their_reason_and_moved_to_the_lost_list()
        Using h As New Harness(prepare:=Sub(s)
                                            s.Lots(20000001).EndUtc = Date.UtcNow.AddSeconds(3)
                                            s.Lots(20000002).EndUtc = Date.UtcNow.AddSeconds(3)
                                        End Sub)
            ' Ceilings 310 and 81; the outside bid of 320 then exceeds the first.
            h.Watch("20000001", "310")
            h.Watch("20000002", "81")
            Outbid(h, 20000001, 320)
            ' Up to fifteen ticks one second apart, stopping as soon as ListView1 empties.
            For t = 1 To 15
                If h.F.ListView1.Items.Count = 0 Then Exit For
                Threading.Thread.Sleep(1000)
                h.Run("Timer1_Tick")
            Next
            ' Maps each lost pmid to its sixth column, the settlement text.
            Dim lost = h.F.ListView2.Items.Cast(Of ListViewItem).ToDictionary(Function(x) x.Text, Function(x) x.SubItems(5).Text)
            Assert.StartsWith("成交价320 拍卖失败(价格过高,wxyz)", lost("20000001"))
            Assert.StartsWith("成交价80 拍卖失败(没有出价，可能账号受限。,)", lost("20000002"))
            ' Selecting a lost row on tab 1 copies its reason into TextBox9.
            h.F.TabControl1.SelectedIndex = 1
            h.F.ListView2.Items(0).Selected = True
            Assert.Contains(h.F.ListView2.Items(0).SubItems(5).Text, h.F.TextBox9.Text)
        End Using
    End Sub

    <Fact>
    Sub Bid_limit_answer_stops_the_timer()
        ' bidLimit 0 makes the site refuse the first bid with the limit answer.
        Using h As New Harness(bidLimit:=0, prepare:=Sub(s) s.Lots(20000001).EndUtc = Date.UtcNow.AddSeconds(2))
            h.Watch("20000001", "400")
            h.F.Timer1.Enabled = True
            For t = 1 To 6
                If h.F.Label18.Text <> "" Then Exit For
                h.Run("Timer1_Tick")
                Threading.Thread.Sleep(1000)
            Next
            Assert.Equal("错误提示：用户IP出价次数达到上限，请更换IP后重新打开软件。", h.F.Label18.Text)
            Assert.False(h.F.Timer1.Enabled)
            Assert.Equal(0, h.F.TabControl1.SelectedIndex)
            ' The refused bid leaves the lot at its starting 300.
            Assert.Equal(300.0, h.Site.Lots(20000001).Price)
        End Using
    End Sub

    <Fact>
    Sub Accounts_rotate_and_grades_are_fetched_once_per_pin()
        Using h As New Harness
            File.WriteAllText(Path.Combine(Application.StartupPath, "cookie3.txt"), "pin=jd_tester02;unick=%E5%8F%A6wxyz")
            ' The grade is changed after startup yet the title keeps 金牌会员, so grades come from the
            ' first fetch per pin.
            h.Site.Accounts("jd_tester01")(1) = "钻石会员"
            h.F.dqzh(False, False)
            Assert.EndsWith(" <1>jd_tester01(金牌会员)<3>jd_tester02(银牌会员)", h.F.Text)
            Assert.Equal("另wxyz", CType(h.Field("p_nick"), String())(2))
            ' Each dqzh(True, …) call moves to the next filled slot: zero-based index 2 for <3>,
            ' then back to 0.
            h.F.dqzh(True, False)
            Assert.Equal(2L, h.Field("p_account"))
            h.F.dqzh(True, False)
            Assert.Equal(0L, h.Field("p_account"))
        End Using
    End Sub

    <Fact>
    Sub GMT_Trans_reorders_a_date_header()
        Dim f As New Form1
        Assert.Equal("2026-12-16 01:55:19", f.GMT_Trans("Wed, 16 Dec 2026 01:55:19 GMT"))
        ' An unrecognised month name such as Xyz comes out as 01.
        Assert.Equal("2026-01-05 23:00:00", f.GMT_Trans("Mon, 05 Xyz 2026 23:00:00 GMT"))
    End Sub

    <Fact>
    Sub Empty_fields_and_empty_results_give_their_messages()
        Using h As New Harness
            h.Run("Button11_Click")
            h.Run("Button14_Click")
            h.F.TextBox5.Text = "没有这种商品"
            h.Run("Button11_Click")
            Assert.True(h.F.Timer1.Enabled)
            h.F.Timer1.Enabled = False
            h.F.TextBox6.Text = "100"
            h.Run("Button12_Click")
            h.F.TextBox7.Text = "没有"
            h.Run("Button18_Click")
            ' Skips the startup box, maps each later box to the known message it contains (First
            ' throws if none does) and checks the order.
            Dim said = h.Boxes.Skip(1).Select(Function(b) {"请输入关键词", "没有找到符合条件的结果。", "添加拍卖需要在下面选择商品", "没有任何数据符合条件。"}.First(Function(m) b.Contains(m))).ToArray()
            Assert.Equal({"请输入关键词", "请输入关键词", "没有找到符合条件的结果。", "添加拍卖需要在下面选择商品", "没有任何数据符合条件。"}, said)
        End Using
    End Sub
End Class
