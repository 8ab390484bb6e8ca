Imports System.Web
Imports System.Text
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ListView3 As System.Windows.Forms.ListView

    ''' <summary>
    ''' Searches listings, then for each lot reads its end time, price and sale history and passes
    ''' suitable lots to addpm; afterwards it walks p_htmlsc and stores final prices of lots whose
    ''' zt is 2.
    ''' </summary>
    Public Sub getdata(ByVal word As String, ByVal pmlx As String)
        ' Any failing network, parsing or database step falls through to the next statement, so a
        ' bad lot can leave variables holding values from the previous lot.
        On Error Resume Next
        ' Stops the timer so a tick cannot start another scan while this one runs; it is switched
        ' back on at the end.
        Timer1.Enabled = False
        Label7.ForeColor = Color.Red
        Label7.Text = "正在获取数据..."
        Randomize()
        ' In VB.NET every name here is a Long starting at zero; satisfy, szz, avj and jsfb are not
        ' reset per lot unless a line below does it.
        Dim lx, avj, cjj, jsfb, satisfy, yjk, syz, vv, szj, szz, sp, kjcjj, len1 As Long
        Dim pmj As xx
        Dim tm1 As Double
        Dim dt As Date
        Dim url, title, url3, url4, dom, pmlst, tm2 As String
        Dim html As String = ""
        Dim arr0(), d() As String
        Dim tt, t As Integer
        url = "http://auction.jd.com/auctionList.html"
        '1.采集竞拍数据
        If pmlx = "拍卖" Then lx = 5
        If pmlx = "一口价" Then lx = -1
        ' UCase turns percent escapes to upper-case hex but also upper-cases ASCII letters of the
        ' keyword, so "abc" is sent as "ABC".
        Dim strr = "useStatus=&recordType=1&auctionType=" & lx & "&searchForTitle=&sortField=2&productCateId=&productLocation=&searchParam=" & UCase(HttpUtility.UrlEncode(word, Encoding.UTF8))
        xmlpost(url, strr, html, "")
        ' Clears pmj so fields from an earlier call do not leak into the first lot; the listing
        ' type defaults to auction.
        With pmj
            .pmid = 0
            .pmz = ""
            .spid = 0
            .spname = ""
            .cyzg = ""
            .dqjg = 0
            .fjqd = ""
            .jiage = 0
            .pmjssj = Now
            .scjg = 0
            .syzt = ""
            .zdjj = 0
            .zhekou = 0
            .zt = 0
            .yuanjia = 0
            .bzwg = ""
            .pmzid = ""
            .pmlx = "拍卖"
        End With
        html = LCase(html)
        ' Element 0 is the page head; each later element is one lot whose text begins with its id
        ' followed by a double quote.
        arr0 = Split(html, "use_status_")
        For i = 1 To UBound(arr0)
            ' Counts lots whose id text is exactly nine characters, since the tenth character is
            ' then the quote.
            If Mid(arr0(i), 10, 1) = Chr(34) Then satisfy = satisfy + 1
        Next
        ' Results count as empty when there are no lots or every lot has a nine-character id; with
        ' an empty keyword the scan continues anyway.
        If UBound(arr0) - satisfy = 0 Or UBound(arr0) = 0 Then
            If word <> "" Then
                Label7.Text = ""
                MsgBox("没有找到符合条件的结果。")
                ' Switches Timer1 back on before returning, as the end of a scan does.
                Timer1.Enabled = True
                Exit Sub
            End If
        End If

        For i = 1 To UBound(arr0)
            ' Title is the text between the first ">" and the next "<" after the first listing
            ' link that follows the "name" key.
            tt = InStr(arr0(i), """name""")
            tt = InStr(tt + 1, arr0(i), "paimai.jd.com")
            tt = InStr(tt + 1, arr0(i), ">")
            t = InStr(tt + 3, arr0(i), "<")
            title = Mid(arr0(i), tt + 1, t - tt - 1)
            tm2 = ""
            ' The id is the text before the first quote; a non-numeric id raises an error that is
            ' skipped, so vv keeps the previous lot's id.
            vv = CLng(Split(arr0(i), Chr(34))(0))

            dom = ""
            xmlpost("http://paimai.jd.com/services/currentList.action?paimaiIds=" & vv & "&callback=showData", "", tm2, "")
            ' Takes the number between the colon after endTime and the next comma, in
            ' milliseconds.
            tt = InStr(tm2, "endTime")
            If tt > 0 Then
                tt = InStr(tt + 1, tm2, ":")
                t = InStr(tt + 1, tm2, ",")
                tm2 = Mid(tm2, tt + 1, t - tt - 1)

            End If
            If IsNumeric(tm2) Then
                tm1 = CDbl(tm2)

                ' Milliseconds to days: 86,400,000 ms gives 86,400 s, then 1 day after the base
                ' date.
                tm1 = tm1 / 1000
                tm1 = tm1 / 86400


                ' The base is the Unix epoch shifted by eight hours, so end times come out in
                ' UTC+8 wall-clock time.
                dt = New Date(1970, 1, 1, 8, 0, 0).AddDays(tm1)
                ' Remaining seconds stored as text; an end 90 s after Now plus sjc gives "90".
                dom = DateDiff("s", Now.AddSeconds(sjc), dt)
                ' In an unattended auction scan the loop stops at the first lot more than 60 s
                ' from its end, and later lots are not examined.
                If word = "" And dom > 60 And pmlx = "拍卖" Then Exit For

            End If

            ' Fixed-price lots are handled only when no numeric end time was parsed.
            If dom = "" And pmlx = "一口价" Then
                pmj = hqcjj(vv, "")

                ' jsfb becomes 1 when pmj.cyzg lacks the member-level restriction phrase, else 0.
                jsfb = 0
                If InStr(pmj.cyzg, "京东银牌以下级别会员") = 0 Then
                    jsfb = 1
                End If
                '已开成交价 上下架判断 3.根据当前时间+上架时间得到下架时间  
                jszgcj(vv, kjcjj, pmj, syz)

                Call addpm(vv & " " & kjcjj & " " & pmj.dqjg & " " & jsfb & " " & pmj.pmjssj, pmj, word, "一口价")

            End If
            ' Lots without the remaining-time marker are marked ended; otherwise a non-numeric dom
            ' becomes 0.
            If InStr(arr0(i), "时间剩余") = 0 Then
                dom = "拍卖结束"
            Else
                If Not (IsNumeric(dom)) Then dom = 0
                If dom > 0 And InStr(arr0(i), "http://paimai.jd.com/") > 0 Then
                    tt = InStr(arr0(i), "http://paimai.jd.com/")
                    t = InStr(tt + 1, arr0(i), Chr(34))
                    url3 = Mid(arr0(i), tt, t - tt)

                    ' Splitting the link on "/" gives "http:", "", host, id, so index 3 is the lot
                    ' id.
                    vv = CLng(Split(url3, "/")(3))

                    ' The checkbox chooses jszgcj for the lot data; otherwise hqcjj is used and
                    ' kjcjj is forced to 1.
                    If vv <> 0 And CheckBox1.Checked = True Then
                        jszgcj(vv, kjcjj, pmj, syz)
                    Else
                        pmj = hqcjj(vv, "")
                        kjcjj = 1
                    End If
                    If pmj.spid <> 0 Then
                        '4.根据拍卖id  获取商品id (valicode上架时间)
                        sp = pmj.spid
                        url4 = "http://p.3.cn/prices/get?skuid=J_" & sp & "&type=1&area=22_1954_1957&callback=cnp"
                        html = ""
                        xmlpost(url4, "", html, "")
                        '5.当前价获取
                        If InStr(html, Chr(34)) <> 0 Then
                            ' The quote search starts on the opening quote of the value, so t ends
                            ' at its closing quote; "59.90" is read by Val and rounds to 60 when
                            ' stored in the Long.
                            tt = InStr(html, """p"":""")
                            tt = InStr(tt + 4, html, Chr(34))
                            t = InStr(tt + 1, html, Chr(34))
                            yjk = Val(Mid(html, tt + 1, t - tt - 1))
                        End If

                        ' The price from pmj.yuanjia wins when positive, else the looked-up price
                        ' is used.
                        If pmj.yuanjia > 0 Then
                            cjj = pmj.yuanjia
                        Else
                            cjj = yjk

                        End If
                        If dom = 0 Then szz = 1
                        If szz = 0 Then szz = dom
                        '6.当前价截取
                        t = InStr(arr0(i), "当前价:")
                        t = InStr(t + 1, arr0(i), "/EM>")
                        t = InStr(t + 1, arr0(i), ">")
                        tt = InStr(t + 1, arr0(i), "<")

                        szj = pmj.dqjg

                        jsfb = 0

                        If InStr(pmj.cyzg, "京东银牌以下级别会员") = 0 Then
                            jsfb = 1
                        End If

                        '7.根据商品id与拍卖id的当前价存档
                        pmlst = ""
                        len1 = 0
                        For i1 = 0 To ListView1.Items.Count - 1
                            len1 = len1 + 1
                        Next
                        For i1 = 0 To ListView3.Items.Count - 1
                            If CDbl(ListView3.Items(i1).SubItems(7).Text) > -60 Then
                                len1 = len1 + 1
                            End If
                        Next
                        ' History is checked only for lots priced above 1 that either end within
                        ' 60 s or come from a keyword search.
                        If Val(szj) > 1 And (dom < 60 Or word <> "") Then
                            Dim RS1 As Object
                            RS1 = CreateObject("adodb.recordset")
                            ' Doubling apostrophes keeps syzt inside its SQL literal; rows are
                            ' past sales of the same product and syzt, highest price first.
                            RS1.Open("select * from cjj where syzt='" & Replace(pmj.syzt, "'", "''") & "' and spid=" & sp & " and cjj>1 order by cjj desc", conn, 1, 1)
                            Dim RS2 As Object
                            RS2 = CreateObject("adodb.recordset")
                            RS2.Open("select avg(cjj) as avg1,max(zhekou) as max2,min(zhekou) as min2 from cjj where syzt='" & Replace(pmj.syzt, "'", "''") & "' and spid=" & sp & " and cjj>1", conn, 1, 1)
                            '0：只能向前读取，1只能能向前读取可以返回上一条记录，2可更新记录集
                            '0只读，1只读任何数据改变不会反映到记录集中，2可加锁记录集中
                            If RS1.recordcount = 0 Then
                                If cjj > 0 Then
                                    Call addpm(vv & " " & kjcjj & " " & pmj.dqjg & " " & jsfb, pmj, word, "拍卖")
                                    kjcjj = 0
                                    pmlst = pmlst & dom & "s<a href=""" & url3 & """ target=_blank>" & title & "</a><br> " & szj & "元(" & cjj & pmj.syzt & ") " & pmj.pmid & "<br>"
                                Else
                                    pmlst = pmlst & dom & "s<a href=""" & url3 & """ target=_blank>" & title & "</a><br> " & szj & "元(" & cjj & pmj.syzt & ") " & pmj.pmid & "<br>"
                                End If

                            Else
                                ' With history the average past price is kept for the summary and
                                ' the lot is always queued.
                                avj = RS2("avg1").Value
                                Call addpm(vv & " " & kjcjj & " " & pmj.dqjg & " " & jsfb, pmj, word, "拍卖")
                                kjcjj = 0

                            End If
                            RS1.Close()
                            RS2.Close()
                            ' Fills in missing names for this product's stored sales from the
                            ' listing title.
                            conn.Execute("update cjj set spname='" & Replace(title, "'", "''") & "' where spid=" & sp & " and isnull(spname)")
                            If cjj > 0 Then
                                pmlst = pmlst & dom & "s<a href=""" & url3 & """ target=_blank>" & title & "</a><br> " & szj & "元(" & cjj & pmj.syzt & " ,历史成交均价" & avj & "元) " & pmj.pmid & "<br>"
                            End If
                        End If
                    End If
                End If

            End If
        Next


        Call dqzh(False, True)

        Label8.Enabled = False
        Label8.Text = "正在抢拍..."
        pmlst = ""
        If pmlst = "" Then pmlst = "当前暂无拍卖"
        If pmlst <> "" Then

            ' Val reads the leading digits of each segment, so "123456"">..." gives lot 123456.
            d = Split(p_htmlsc, "http://paimai.jd.com/")
            For i = 1 To UBound(d)
                pmj = hqcjj(Val(d(i)), "")
                cjj = pmj.jiage


                sp = pmj.spid
                vv = pmj.pmid
                tt = InStr(d(i), "k>")
                tt = InStr(tt + 1, d(i), ">")
                t = InStr(tt + 1, d(i), "<")
                title = Mid(d(i), tt + 1, t - tt - 1)
                ' For lots with zt 2 the row keyed by pmid is updated, or added when absent; lock
                ' type 3 allows the Update.
                If pmj.zt = 2 Then
                    Dim RS1 As Object
                    RS1 = CreateObject("adodb.recordset")
                    RS1.Open("select * from cjj where pmid=" & vv, conn, 1, 3) '0：只能向前读取，1只能能向前读取可以返回上一条记录，2可更新记录集

                    '0只读，1只读任何数据改变不会反映到记录集中，2可加锁记录集中
                    If RS1.recordcount = 0 Then
                        RS1.addnew()
                    End If
                    RS1("cjj") = cjj
                    RS1("pmid") = vv
                    RS1("spid") = sp
                    RS1("lrsj") = Format(Now, "yyyy-MM-dd HH:mm:ss")
                    RS1("spname") = title
                    RS1.Update()
                    ' Start 1 and count 1 change only the first link end of each case form in the
                    ' whole string per won lot.
                    p_htmlsc = Replace(p_htmlsc, "</a><", "</a> 成交价：" & cjj & "<", 1, 1)
                    p_htmlsc = Replace(p_htmlsc, "</A><", "</A> 成交价：" & cjj & "<", 1, 1)
                End If
            Next
            p_htmlsc = "<style type=""text/css"">body{font-size:12px}</style><br>" & p_htmlsc
            pmlst = "<style type=""text/css"">body{font-size:12px}</style><br>" & pmlst
        End If
        Label7.Text = ""
        Timer1.Enabled = True
    End Sub
End Class
