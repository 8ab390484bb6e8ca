Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Function hqcjj(ByVal dealId As Long, Optional ByVal cookie As String = "") As xx
        On Error Resume Next
        Dim pp As String
        Dim spname As String
        Dim xc As String
        pp = ""
        xc = ""
        spname = ""
        Dim syzt As String
        Dim gxsj As String
        Dim xt As String
        Dim fjqdstr As String
        hqcjj.pmid = dealId
        hqcjj.pmz = ""
        hqcjj.spid = 0
        hqcjj.spname = ""
        hqcjj.cyzg = ""
        hqcjj.dqjg = 0
        hqcjj.fjqd = ""
        hqcjj.jiage = 0
        hqcjj.pmjssj = Now()
        hqcjj.scjg = 0
        hqcjj.syzt = ""
        hqcjj.zdjj = 0
        hqcjj.zgjj = 100000
        hqcjj.zhekou = 0
        hqcjj.zt = 0
        hqcjj.yuanjia = 0
        hqcjj.bzwg = ""
        hqcjj.pmzid = ""
        hqcjj.pmlx = "拍卖"
        hqcjj.ssnf = Year(Now)
        ' A zero dealId returns the defaults set above without touching the network or the
        ' database.
        If dealId = 0 Then Return hqcjj
        Dim url As String
        url = "http://paimai.jd.com/json/current/englishquery?skuId=0&start=0&end=24&paimaiId=" & dealId
        ' The code that follows parses pp as the JSON reply for this lot, sent with the
        ' caller's cookie.
        Call xmlpost(url, "", pp, cookie)
        ' A reply that contains "html" is treated as a page rather than JSON, so the defaults
        ' are returned with zt still 0.
        If InStr(pp, "html") > 0 Then Return hqcjj
        If InStr(pp, "price") = 0 Then hqcjj.zt = 0
        Dim st As Integer
        Dim ed As Integer
        If InStr(pp, "price") > 0 Then
            ' Status "2" is handled as an ended auction: jiage and dqjg both get the price and
            ' zt becomes 2. Otherwise dqjg holds the running price, jiage stays 0 and zt is 1.
            If InStr(pp, """auctionStatus"":""2") > 0 Then
                ' Each field is read the same way: find the key, then the next colon, then the
                ' next comma, and take the text between them. For example, in "price":123.5,
                ' the Mid result is "123.5" and Val gives 123.5.
                st = InStr(pp, "price")
                st = InStr(st + 1, pp, ":")
                ed = InStr(st + 1, pp, ",")
                hqcjj.jiage = Val(Mid(pp, st + 1, ed - st - 1))
                hqcjj.dqjg = hqcjj.jiage
                hqcjj.zt = 2
            Else
                st = InStr(pp, "price")
                st = InStr(st + 1, pp, ":")
                ed = InStr(st + 1, pp, ",")
                hqcjj.dqjg = Val(Mid(pp, st + 1, ed - st - 1))
                hqcjj.jiage = 0
                hqcjj.zt = 1
            End If
            ' The search is case-insensitive on a lowercased copy. LCase keeps character
            ' positions, so the index is valid in pp itself. Only the first match is used.
            st = InStr(LCase(pp), "iid")
            st = InStr(st + 1, pp, ":")
            ed = InStr(st + 1, pp, ",")
            hqcjj.pmid = Val(Mid(pp, st + 1, ed - st - 1))
            st = InStr(LCase(pp), "tid")
            st = InStr(st + 1, pp, ":")
            ed = InStr(st + 1, pp, ",")
            hqcjj.spid = Val(Mid(pp, st + 1, ed - st - 1))
            st = InStr(LCase(pp), "bidtime")
            If st > 0 Then
                st = InStr(st + 1, pp, ":")
                ed = InStr(st + 1, pp, ",")
                ' Starting at st+2 with length ed-st-3 drops the colon and both quotes. With
                ' the colon at 10, "abc" in 12–14 and the comma at 16, this gives Mid(pp, 12,
                ' 3), which is "abc".
                hqcjj.pmzid = Mid(pp, st + 2, ed - st - 3)
                st = InStr(LCase(pp), "username")
                st = InStr(st + 1, pp, ":")
                ed = InStr(st + 1, pp, ",")
                hqcjj.pmz = Mid(pp, st + 2, ed - st - 3)
            Else
                hqcjj.pmzid = ""
                hqcjj.pmz = ""
            End If
        Else
            ' Without a price key, a quoted currentPrice value becomes jiage, the bidder stays
            ' empty and zt stays 0.
            st = InStr(pp, "currentPrice")
            If st > 0 Then
                st = InStr(st + 1, pp, ":")
                st = InStr(st + 1, pp, """")
                ed = InStr(st + 1, pp, """")
                hqcjj.jiage = Val(Mid(pp, st + 1, ed - st - 1))
            End If
            hqcjj.pmz = ""
            hqcjj.pmzid = ""
        End If

        Dim rs
        rs = CreateObject("adodb.recordset")
        Dim sszt As Long = conn.State
        ' Unless the shared conn's State reports 1 (open), it is closed first if it is in any
        ' other non-zero state, then reopened once with connstr.
        If sszt <> 1 Then
            If sszt <> 0 Then
                conn.Close()
            End If
            conn.Open(connstr)

        End If

        ' Keyset cursor (1) with optimistic locking (3), so the row can be added to or updated
        ' in place.
        rs.Open("select * from cjj where pmid=" & dealId, conn, 1, 3)
        ' A new row leaves syzt empty, which forces the full page scrape below.
        If rs.RecordCount = 0 Then
            rs.AddNew()
            syzt = ""
        Else
            If IsDBNull(rs("bzwg").Value) = False Then hqcjj.bzwg = rs("bzwg").Value
            If IsDBNull(rs("fjqd").Value) = False Then hqcjj.fjqd = rs("fjqd").Value
            If IsDBNull(rs("pmjssj").Value) = False Then hqcjj.pmjssj = rs("pmjssj").Value

            If IsDBNull(rs("spname").Value) = False Then spname = rs("spname").Value
            If IsDBNull(rs("yuanjia").Value) = False Then hqcjj.yuanjia = rs("yuanjia").Value
            If IsDBNull(rs("pmlx").Value) = False Then hqcjj.pmlx = rs("pmlx").Value
            ' The stored cjj is used as the price only for fixed-price lots (一口价). For
            ' auctions, jiage keeps the value from the JSON reply.
            If IsDBNull(rs("cjj").Value) = False And hqcjj.pmlx = "一口价" Then hqcjj.jiage = rs("cjj").Value

            ' A non-empty stored syzt marks a lot that was scraped before, so the full scrape
            ' is skipped. zdjj is set to 1 but can still be overwritten from the page.
            If rs("syzt").Value <> "" Then
                syzt = rs("syzt").Value
                hqcjj.zdjj = 1
            Else
                syzt = ""
            End If
        End If

        ' An ended auction's winner and the recording time are saved at once, before the page
        ' is fetched.
        If hqcjj.zt = 2 Then
            rs("pmz").Value = hqcjj.pmz
            rs("pmzid").Value = hqcjj.pmzid
            rs("lrsj").Value = Now()
            rs.Update()

        End If

        ' The second fetch is the lot's HTML page. Everything below is cut out of it by text
        ' markers.
        url = "http://paimai.jd.com/" & dealId
        Call xmlpost(url, "", pp, cookie)
        ' The participation requirement is the text between the next "> and the next <. An
        ' escaped &gt; is turned back into >.
        st = InStr(pp, "参与资格")
        st = InStr(st + 1, pp, """>")
        ed = InStr(st + 1, pp, "<")
        If st > 0 Then xc = Trim(Mid(pp, st + 2, ed - st - 2))
        hqcjj.cyzg = Replace(xc, "&gt;", ">")
        st = InStr(pp, "最低加价")
        st = InStr(st + 1, pp, "￥")
        ed = InStr(st + 1, pp, "<")
        ' The increments are read after the ￥ sign. The limits keep their defaults when no
        ' closing < is found.
        If ed > 0 Then hqcjj.zdjj = Val(Mid(pp, st + 1, ed - st - 1))

        st = InStr(pp, "最高加价")
        st = InStr(st + 1, pp, "￥")
        ed = InStr(st + 1, pp, "<")
        If ed > 0 Then hqcjj.zgjj = Val(Mid(pp, st + 1, ed - st - 1))
        ' The full scrape runs only when no usage state was stored. Previously scraped lots go
        ' to the Else branch at the end.
        If syzt = "" Then

            ' The first lowercase "i" after "useIcon ui" is the one in "ui", because InStr is
            ' case-sensitive here and "Icon" has a capital I. The digit after it is mapped, so
            ' "ui2" gives 使用过. Any other character is kept as it is.
            st = InStr(pp, "useIcon ui")
            If st > 0 Then
                st = InStr(st + 1, pp, "i")
                syzt = Mid(pp, st + 1, 1)
                Select Case Val(syzt)
                    Case 1
                        syzt = "未使用"
                    Case 2
                        syzt = "使用过"
                    Case 3
                        syzt = "维修过"
                End Select
                If hqcjj.spid = 0 Then
                    st = InStr(pp, "productId")
                    st = InStr(st + 1, pp, "=")

                    ' The id is read from two characters past "=". Val reads only the leading
                    ' number.
                    hqcjj.spid = Val(Mid(pp, st + 2))
                End If

                st = InStr(pp, "intro_detail")
                st = InStr(st + 1, pp, "title=")
                st = InStr(st + 1, pp, """")
                ed = InStr(st + 1, pp, """")
                ' The product name is taken from the quoted title attribute after
                ' intro_detail.
                spname = Mid(pp, st + 1, ed - st - 1)
                st = InStr(pp, "deal.beijianId")
                st = InStr(st + 1, pp, ":")
                st = InStr(st + 1, pp, """")
                ed = InStr(st + 1, pp, """")
                xt = Mid(pp, st + 1, ed - st - 1)
                xt = ""
                st = InStr(pp, "包装外观：")
                st = InStr(st + 1, pp, ">")
                ed = InStr(st + 1, pp, "<")
                hqcjj.bzwg = Mid(pp, st + 1, ed - st - 1)
                If hqcjj.bzwg.Length > 1000 Then
                    MsgBox(Err())
                End If
                Dim xmlhttp
                Dim urlstr As String
                ' For sku ids above 100, the price service is queried synchronously. Its "p"
                ' value becomes scjg.
                If hqcjj.spid > 100 Then
                    xmlhttp = CreateObject("microsoft.xmlhttp")
                    urlstr = "http://p.3.cn/prices/get?skuid=J_" & hqcjj.spid & "&type=1&area=22_1954_1957&callback=cnp"
                    xmlhttp.Open("get", urlstr, False)
                    xmlhttp.send()
                    Dim response As String
                    response = xmlhttp.responsetext
                    st = InStr(response, """p"":""")
                    ' Searching from st+4 lands on the opening quote of the value, so ed is
                    ' its closing quote. For example, "p":"99.00" gives 99.00.
                    st = InStr(st + 4, response, """")
                    ed = InStr(st + 1, response, """")
                    hqcjj.scjg = Mid(response, st + 1, ed - st - 1)
                End If
                st = InStr(pp, "一口价:")
                If st > 0 Then
                    st = InStr(st + 1, pp, "em>")
                    st = InStr(st + 1, pp, ">")
                    ed = InStr(st + 1, pp, "<")
                    ' Ten characters are taken after the >. Val stops at the first non-numeric
                    ' character, so the trailing markup is ignored.
                    hqcjj.jiage = Val(Mid(pp, st + 1, 10))
                    hqcjj.pmlx = "一口价"
                Else
                    hqcjj.pmlx = "拍卖"
                End If
                ' The discount is jiage divided by yuanjia, or by scjg when yuanjia is 0,
                ' formatted to one decimal: 60 / 100 gives 0.6. At this point yuanjia is still
                ' the stored value, because the fresh one is fetched further down.
                If hqcjj.jiage > 0 And (hqcjj.scjg > 0 Or hqcjj.yuanjia > 0) Then
                    Dim yj As Double
                    yj = hqcjj.yuanjia
                    If hqcjj.yuanjia = 0 Then yj = hqcjj.scjg
                    hqcjj.zhekou = Format(hqcjj.jiage / yj, "0.0")
                    rs("zhekou").Value = hqcjj.zhekou
                End If

                st = InStr(pp, "附件清单：")
                st = InStr(st + 1, pp, "<em>")
                st = InStr(st + 1, pp, ">")
                ed = InStr(st + 1, pp, "<")
                fjqdstr = Trim(Mid(pp, st + 1, ed - st - 1))
                ' NUL characters are removed from the accessories list before it is stored.
                hqcjj.fjqd = Replace(fjqdstr, Chr(0), "")

                Dim yuanjiastr As String
                yuanjiastr = ""
                ' The retail price is requested without the cookie. Its value ends at a comma,
                ' or at the closing brace when it is the last key, and is 0 when jdPrice is
                ' absent.
                Call xmlpost("http://paimai.jd.com/json/current/queryJdPrice?sku=" & hqcjj.spid & "&paimaiId=" & dealId, "", yuanjiastr, "")
                If InStr(yuanjiastr, "jdPrice") > 0 Then
                    st = InStr(yuanjiastr, "jdPrice")
                    st = InStr(st + 1, yuanjiastr, ":")
                    ed = InStr(st + 1, yuanjiastr, ",")
                    If ed = 0 Then ed = InStr(st + 1, yuanjiastr, "}")
                    hqcjj.yuanjia = Val(Mid(yuanjiastr, st + 1, ed - st - 1))
                Else
                    hqcjj.yuanjia = 0
                End If

                st = InStr(pp, "结束时间：")
                ' Only times starting with "20" (the years 2000 to 2099) and longer than 8 characters
                ' are accepted. If
                ' that end time is already past the current time shifted by sjc seconds, the
                ' lot counts as ended and dqjg becomes the price.
                st = InStr(st + 1, pp, ">20")
                ed = InStr(st + 1, pp, "<")
                gxsj = Mid(pp, st + 1, ed - st - 1)
                If InStr(gxsj, "20") = 1 And gxsj.Length > 8 Then
                    hqcjj.pmjssj = gxsj
                    If DateDiff("s", Now.AddSeconds(sjc), hqcjj.pmjssj) < 0 Then
                        hqcjj.zt = 2
                        hqcjj.jiage = hqcjj.dqjg
                    End If
                End If
                ' The full scrape writes every gathered field back to the row. sfgm is reset
                ' to "未知" each time.
                rs("pmlx").Value = hqcjj.pmlx
                rs("syzt").Value = syzt
                rs("spzt").Value = hqcjj.zt
                rs("spname").Value = spname
                rs("bzwg").Value = hqcjj.bzwg
                rs("yuanjia").Value = hqcjj.yuanjia
                rs("fjqd").Value = hqcjj.fjqd
                rs("pmjssj").Value = hqcjj.pmjssj
                rs("pmid").Value = dealId
                rs("cjj").Value = hqcjj.jiage
                rs("spid").Value = hqcjj.spid
                rs("lrsj").Value = Now()

                rs("zhekou").value = hqcjj.zhekou
                rs("spname").Value = spname
                rs("beijianid").Value = xt
                rs("sfgm").Value = "未知"
                rs.Update()

            End If
        Else
            ' For lots scraped before, only pmid, spid and price are refreshed, and the name
            ' is copied from any row with the same spid.
            rs("pmid").Value = dealId
            If hqcjj.spid <> 0 Then
                rs("spid").Value = hqcjj.spid
                rs("cjj").Value = hqcjj.jiage
                Dim rs3
                rs3 = CreateObject("adodb.recordset")
                ' This uses a keyset cursor (1) with read-only locking (1), because the other
                ' row is only read.
                rs3.Open("select spname from cjj where spid=" & hqcjj.spid, conn, 1, 1)
                If Not rs3.EOF Then
                    If spname = Nothing Then spname = ""
                    If IsDBNull(rs3("spname").value) = False Then spname = rs3("spname").value
                    rs("spname").Value = spname
                End If
                rs3.Close()
            End If
            ' Clearing the stored syzt sends the next call for this lot through the full
            ' scrape again.
            rs("syzt").Value = ""
            rs.Update()
        End If
        ' spid is read back from the row, so the result matches what was stored.
        hqcjj.spid = rs("spid").Value
        rs.Close()
        hqcjj.syzt = syzt
        hqcjj.spname = spname

        ' zdjj is kept at 1 or more, including when the page gave 0 or a negative value.
        If hqcjj.zdjj <= 0 Then hqcjj.zdjj = 1
        Return hqcjj
    End Function
End Class
