' Stand-in for the auction site the program talks to (paimai.jd.com, auction.jd.com, p.3.cn and
' usergrade.jd.com), which can't be reached here. It listens on 127.0.0.1 and answers requests in
' proxy form, so the program reaches it through http_proxy=http://127.0.0.1:PORT. Its lots and
' accounts come from a data file (site.txt); every reply is computed from them, the clock and the
' bids made. Usage: SiteStandIn [port] [data file] [bid limit per client]
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Web

''' <summary>
''' Loads tab-separated rows at construction: "lot" rows become Lot objects keyed by id, with the
''' end time set that many seconds after loading, and "account" rows map a pin to two fields. Serve
''' reads each request's headers byte by byte up to the blank line, then reads the body for its
''' Content-Length and rebuilds an absolute URL. It then calls Answer under a lock on the Site, so
''' lot prices, bid lists and per-client counts change one request at a time. Answer picks a JSON,
''' JSONP or HTML builder from host plus path; on the auction host, an unmatched path holding a
''' known lot id gives that lot's page, and anything else gets a 404. Bid counts every attempt from
''' a client address, refused ones included, until the limit is reached. Only then does it check the
''' lot, the login and the raise range, and a bid that passes becomes the lot's price.
''' </summary>
Public Class Lot
    Public Id, Spid As Long
    Public Title, Kind, Cyzg, Bzwg, Fjqd As String
    Public Use As Integer
    Public Price, Retail, Market, MinRaise, MaxRaise As Double
    Public EndUtc As Date
    Public Bids As New List(Of String())

    Public ReadOnly Property Running As Boolean
        Get
            Return Date.UtcNow < EndUtc
        End Get
    End Property
End Class

Public Class Site
    Public ReadOnly Lots As New Dictionary(Of Long, Lot)
    Public ReadOnly Accounts As New Dictionary(Of String, String())
    Private ReadOnly bidLimit As Integer
    Private ReadOnly bidsByClient As New Dictionary(Of String, Integer)
    Private listener As TcpListener

    Public Sub New(ByVal dataFile As String, ByVal bidLimit As Integer)
        Me.bidLimit = bidLimit
        Dim start = Date.UtcNow
        For Each line In File.ReadAllLines(dataFile, Encoding.UTF8)
            Dim f = line.Split(ControlChars.Tab)
            If f(0) = "lot" Then
                Lots(f(1)) = New Lot With {.Id = f(1), .Spid = f(2), .Title = f(3), .Use = f(4), .Kind = f(5),
                    .Price = Val(f(6)), .EndUtc = start.AddSeconds(Val(f(7))), .Retail = Val(f(8)), .Market = Val(f(9)),
                    .MinRaise = Val(f(10)), .MaxRaise = Val(f(11)), .Cyzg = f(12), .Bzwg = f(13), .Fjqd = f(14)}
            ElseIf f(0) = "account" Then
                Accounts(f(1)) = {f(2), f(3)}
            End If
        Next
    End Sub

    Public Sub Start(ByVal port As Integer)
        listener = New TcpListener(IPAddress.Loopback, port)
        listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        listener.Start()
        listener.BeginAcceptTcpClient(AddressOf Serve, Nothing)
    End Sub

    Public Sub [Stop]()
        listener.Stop()
    End Sub

    ''' <summary>Reads one HTTP request (in proxy form, with an absolute URL) and answers it.</summary>
    Private Sub Serve(ByVal ar As IAsyncResult)
        Dim client As TcpClient
        Try
            client = listener.EndAcceptTcpClient(ar)
            listener.BeginAcceptTcpClient(AddressOf Serve, Nothing)
        Catch ex As Exception
            Exit Sub
        End Try
        Using s = client.GetStream()
            Dim head As New List(Of Byte)
            Do Until head.Count >= 4 AndAlso head(head.Count - 1) = 10 AndAlso head(head.Count - 3) = 10
                Dim b = s.ReadByte()
                If b < 0 Then Exit Sub
                head.Add(b)
            Loop
            Dim lines = Encoding.UTF8.GetString(head.ToArray()).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim headers As New Specialized.NameValueCollection
            For Each h In lines.Skip(1)
                headers(Split(h, ":", 2)(0).Trim()) = Split(h, ":", 2)(1).Trim()
            Next
            Dim body(CInt(Val(headers("Content-Length"))) - 1) As Byte
            Dim got = 0
            Do While got < body.Length
                Dim n = s.Read(body, got, body.Length - got)
                If n <= 0 Then Exit Do
                got += n
            Loop
            Dim target = Split(lines(0), " ")(1)
            Dim url = New Uri(If(target.StartsWith("http"), target, "http://" & headers("Host") & target))
            Dim reply As String
            SyncLock Me
                reply = Answer(url.Host, url.AbsolutePath, HttpUtility.ParseQueryString(url.Query), HttpUtility.ParseQueryString(Encoding.UTF8.GetString(body)), headers("Cookie"), CType(client.Client.RemoteEndPoint, IPEndPoint).Address.ToString())
            End SyncLock
            Dim data = Encoding.UTF8.GetBytes(If(reply, "<html><body>404 页面不存在</body></html>"))
            Dim top = "HTTP/1.1 " & If(reply Is Nothing, "404 Not Found", "200 OK") & vbCrLf & "Content-Type: text/html; charset=utf-8" & vbCrLf &
                "Date: " & Date.UtcNow.ToString("r", CultureInfo.InvariantCulture) & vbCrLf & "Content-Length: " & data.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf
            Dim all = Encoding.ASCII.GetBytes(top).Concat(data).ToArray()
            s.Write(all, 0, all.Length)
            client.Close()
        End Using
    End Sub

    ''' <summary>The reply to one request, or Nothing for a page that doesn't exist.</summary>
    Public Function Answer(ByVal host As String, ByVal path As String, ByVal q As Specialized.NameValueCollection, ByVal form As Specialized.NameValueCollection, ByVal cookie As String, ByVal client As String) As String
        Dim lot As Lot = Nothing
        Dim id = If(If(q("paimaiId"), q("paimaiIds")), path.TrimStart("/"c))
        If IsNumeric(id) Then Lots.TryGetValue(Val(id), lot)
        Select Case host & path
            Case "paimai.jd.com/"
                Return "<html><head><title>夺宝岛</title></head><body>夺宝岛</body></html>"
            Case "paimai.jd.com/json/current/englishquery"
                If lot Is Nothing Then Return "{""error"":""拍卖不存在""}"
                If lot.Kind = "一口价" Then Return "{""paimaiId"":" & lot.Id & ",""currentPrice"":""" & lot.Price & """}"
                Dim bids = String.Join(",", lot.Bids.Select(Function(b) "{""bidTime"":""" & b(0) & """,""userName"":""***" & Right(b(1), 4) & """,""price"":" & b(2) & "}").Reverse())
                Return "{""price"":" & lot.Price & ",""auctionStatus"":""" & If(lot.Running, 1, 2) & """,""paimaiId"":" & lot.Id & ",""productId"":" & lot.Spid & ",""bidList"":[" & bids & "]}"
            Case "paimai.jd.com/json/current/queryJdPrice"
                Dim sku = Lots.Values.FirstOrDefault(Function(l) l.Spid = Val(q("sku")))
                Return If(sku Is Nothing, "{}", "{""jdPrice"":" & sku.Retail & "}")
            Case "p.3.cn/prices/get"
                Dim sku = Lots.Values.FirstOrDefault(Function(l) "J_" & l.Spid = q("skuid"))
                Return "cnp([" & If(sku Is Nothing, "", "{""id"":""J_" & sku.Spid & """,""p"":""" & sku.Market.ToString("0.00") & """}") & "]);"
            Case "paimai.jd.com/services/currentList.action"
                If lot Is Nothing Then Return "showData([]);"
                Dim endTime = If(lot.Kind = "拍卖", """endTime"":" & CLng((lot.EndUtc - New Date(1970, 1, 1)).TotalMilliseconds) & ",", "")
                Return "showData([{""paimaiId"":" & lot.Id & "," & endTime & """currentPrice"":" & lot.Price & "}]);"
            Case "auction.jd.com/auctionList.html"
                Return List(form("auctionType"), form("searchParam"))
            Case "usergrade.jd.com/user/grade"
                Dim acc = Account(cookie)
                If acc Is Nothing Then Return "<html><body>请登录</body></html>"
                Return "<html><body><div class=""grade"">您的会员级别是：<span class=""lv"">" & acc(1) & "</span></div></body></html>"
            Case "paimai.jd.com/services/bid.action"
                Return Bid(lot, Val(q("price")), Account(cookie), client)
        End Select
        If host = "paimai.jd.com" And lot IsNot Nothing Then Return Page(lot)
        Return Nothing
    End Function

    Private Function Account(ByVal cookie As String) As String()
        For Each c In Split(cookie, ";")
            Dim kv = Split(Trim(c), "=", 2)
            If kv(0) = "pin" And kv.Length = 2 AndAlso Accounts.ContainsKey(HttpUtility.UrlDecode(kv(1))) Then Return Accounts(HttpUtility.UrlDecode(kv(1)))
        Next
        Return Nothing
    End Function

    Private Function Bid(ByVal lot As Lot, ByVal price As Double, ByVal acc As String(), ByVal client As String) As String
        Dim n = 0
        bidsByClient.TryGetValue(client, n)
        If n >= bidLimit Then Return "{""code"":""-2"",""message"":""您的IP出价次数已达上限""}"
        bidsByClient(client) = n + 1
        Dim why = ""
        If lot Is Nothing Then
            why = "拍卖不存在"
        ElseIf Not lot.Running Or lot.Kind <> "拍卖" Then
            why = "拍卖已结束"
        ElseIf acc Is Nothing Then
            why = "请先登录"
        ElseIf price < lot.Price + lot.MinRaise Or price > lot.Price + lot.MaxRaise Then
            why = "出价不在加价范围内"
        End If
        If why <> "" Then Return "{""code"":""-1"",""message"":""" & why & """}"
        lot.Price = price
        lot.Bids.Add({China(Date.UtcNow), acc(0), price})
        Return "{""code"":""0"",""message"":""出价成功""}"
    End Function

    ''' <summary>The search list: running lots of one type whose title holds the keyword, soonest end first.</summary>
    Private Function List(ByVal auctionType As String, ByVal word As String) As String
        Dim kind = If(auctionType = "-1", "一口价", "拍卖")
        Dim sb As New StringBuilder("<html><body><ul class=""list"">")
        For Each l In Lots.Values.Where(Function(x) x.Running And x.Kind = kind And x.Title.IndexOf(If(word, ""), StringComparison.OrdinalIgnoreCase) >= 0).OrderBy(Function(x) x.EndUtc)
            sb.Append("<li class=""use_status_" & l.Id & """><div class=""name""><a href=""http://paimai.jd.com/" & l.Id & """ target=""_blank"">" & l.Title & "</a></div>")
            sb.Append("<div class=""price"">当前价:<EM>￥</EM><span>" & l.Price & "</span></div>")
            If kind = "拍卖" Then sb.Append("<div class=""time"">时间剩余 <span>" & CLng((l.EndUtc - Date.UtcNow).TotalSeconds) & "</span>秒</div>")
            sb.Append("</li>")
        Next
        Return sb.Append("</ul></body></html>").ToString()
    End Function

    Private Function Page(ByVal l As Lot) As String
        Dim sb As New StringBuilder("<html><head><title>" & l.Title & "</title></head><body>")
        sb.Append("<div class=""intro_detail"" title=""" & l.Title & """><span class=""useIcon ui" & l.Use & """></span>" & l.Title & "</div>")
        sb.Append("<script>var productId=""" & l.Spid & """; deal.beijianId: ""0"";</script><ul>")
        sb.Append("<li>参与资格：<span class=""cyzg"">" & l.Cyzg & "</span></li>")
        sb.Append("<li>最低加价：<em>￥" & l.MinRaise & "</em></li><li>最高加价：<em>￥" & l.MaxRaise & "</em></li>")
        If l.Kind = "一口价" Then sb.Append("<li>一口价:<em>" & l.Price & "</em></li>")
        sb.Append("<li>包装外观：<em>" & l.Bzwg & "</em></li><li>附件清单：<em>" & l.Fjqd & "</em></li>")
        sb.Append("<li>结束时间：<em>" & China(l.EndUtc) & "</em></li></ul></body></html>")
        Return sb.ToString()
    End Function

    Private Shared Function China(ByVal utc As Date) As String
        Return utc.AddHours(8).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
    End Function
End Class

Module Program
    Sub Main(ByVal args As String())
        Dim port = If(args.Length > 0, CInt(args(0)), 8118)
        Dim data = If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "site.txt"))
        Dim site As New Site(data, If(args.Length > 2, CInt(args(2)), 100))
        site.Start(port)
        Console.WriteLine("auction site stand-in on http://127.0.0.1:" & port & "/")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
