Imports System.IO
Imports System.Web
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Parallel arrays indexed by account slot 0 to 4, filled by dqzh. They must hold at least five
    ''' elements before dqzh runs. p_grade also acts as a cache: a slot whose grade text already
    ''' contains its pin skips the network lookup.
    ''' </summary>
    Dim p_cookies(4) As String, p_nick(4) As String, p_userid(4) As String, p_grade(4) As String
    ''' <summary>
    ''' Current account slot, kept in 0 to 4 by the Mod 5 in dqzh. It is reset to 0 when dqzh is
    ''' called with csh set.
    ''' </summary>
    Dim p_account As Long

    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents ListView4 As System.Windows.Forms.ListView
    Friend WithEvents ListView7 As System.Windows.Forms.ListView

    ''' <summary>
    ''' Reads one cookie file per slot, extracts and URL-decodes the pin and unick values, and
    ''' fetches the grade once per pin. It then shows every slot's grade text in the window title.
    ''' If qiehuan is set, it moves p_account to the next slot that has a cookie.
    ''' </summary>
    Sub dqzh(ByVal qiehuan As Boolean, ByVal csh As Boolean)
        Dim sz(4) As String, sz1(4) As String
        Dim re As String, n As Long, s As String, gg As String
        Dim str As String, wz As Integer, wz2 As Integer
        gg = ""
        If csh Then p_account = 0
        s = ""
        n = 0

        Do While n <= 4 And n >= 0
            Select Case n
                Case 0
                    s = Application.StartupPath & "\cookie1.txt"
                Case 1
                    s = Application.StartupPath & "\cookie2.txt"
                Case 2
                    s = Application.StartupPath & "\cookie3.txt"
                Case 3
                    s = Application.StartupPath & "\cookie4.txt"
                Case 4
                    s = Application.StartupPath & "\cookie5.txt"
            End Select

            ' Dir returns an empty string for a missing path. Creating an empty file lets
            ' ReadAllText succeed, and that slot then carries an empty cookie.
            If Dir(s) = "" Then
                Dim sw
                sw = File.Create(s)
                sw.Close()
            End If
            str = IO.File.ReadAllText(s)
            str = Replace(str, Chr(13) & Chr(10), "")
            ' Finds the value after "pin=" up to the next semicolon. For example,
            ' "a=1;pin=ab%40c;x=2" yields "ab%40c", which decodes to "ab@c". A value at the end
            ' with no trailing semicolon is taken to the end of the string; without "pin=" the pin
            ' stays empty.
            wz = InStr(str, "pin=")
            If wz > 0 Then wz = InStr(wz + 1, str, "=")
            wz2 = InStr(wz + 1, str, ";")
            If wz2 > wz And wz > 0 Then
                sz1(n) = Mid(str, wz + 1, wz2 - wz - 1)
            ElseIf wz2 = 0 And wz > 0 Then
                sz1(n) = Mid(str, wz + 1)
            End If
            sz1(n) = HttpUtility.UrlDecode(sz1(n))
            p_userid(n) = sz1(n)
            p_cookies(n) = str

            ' Same scan for unick, except that sz(n) is cleared first, so a missing delimiter
            ' leaves an empty nickname.
            wz = InStr(str, "unick=")
            If wz > 0 Then wz = InStr(wz + 1, str, "=")
            wz2 = InStr(wz + 1, str, ";")
            If wz2 > wz And wz > 0 Then
                sz(n) = Mid(str, wz + 1, wz2 - wz - 1)
            Else
                sz(n) = ""
                If wz2 = 0 And wz > 0 Then
                    sz(n) = Mid(str, wz + 1)
                End If
            End If
            p_nick(n) = HttpUtility.UrlDecode(sz(n))
            Dim XHR As Object, url As String
            ' The grade is only fetched for a non-empty pin not yet present in p_grade(n). Repeat
            ' calls therefore reuse the earlier result, and a different account placed in a slot
            ' triggers a fresh lookup.
            If sz1(n) <> "" And InStr(p_grade(n), sz1(n)) = 0 Then
                url = "http://home.jd.com/"
                url = "http://i.jd.com/user/info"
                url = "http://usergrade.jd.com/user/grade"

                ' Synchronous WinHTTP GET sent with the slot's whole cookie string. It blocks the
                ' UI thread until the response arrives.
                XHR = CreateObject("WinHttp.WinHttpRequest.5.1")
                XHR.Open("GET", url, False)
                XHR.SetRequestHeader("Referer", "http://paimai.jd.com/#")

                If str <> "" Then
                    XHR.SetRequestHeader("Cookie", str)
                End If

                XHR.send()
                re = XHR.responsetext
                ' Takes the text inside the first span that follows the grade marker. For slot 1
                ' with pin "ab@c", the result looks like "<2>ab@c(grade)". If no span is found,
                ' p_grade(n) keeps its previous value.
                wz = InStr(re, "您的会员级别是：")
                wz = InStr(wz + 1, re, "<span")
                wz = InStr(wz + 1, re, ">")
                wz2 = InStr(wz + 1, re, "</span>")
                If wz <> 0 And wz2 > wz Then
                    Dim dj As String
                    dj = Mid(re, wz + 1, wz2 - wz - 1)
                    p_grade(n) = "<" & n + 1 & ">" & sz1(n) & "(" & dj & ")"
                End If
            End If

            ' The leading space separates the version from the grade list. Grade entries are then
            ' joined with no separator between them.
            If n = 0 Then gg = " "
            gg = gg & p_grade(n)
            n = n + 1
        Loop
        gg = Replace(gg, ",)", ")")
        gg = Replace(gg, ",,", ",")
        Dim j As Long

        ' With qiehuan set, steps p_account cyclically, for example 4 to 0, until a slot with a
        ' cookie is found. The loop stops after six passes if every slot is empty.
        Do
            If qiehuan Then
                p_account = p_account + 1
                p_account = p_account Mod 5
            End If
            j = j + 1
        Loop Until p_cookies(p_account) <> "" Or j > 5
        s = Split(Application.ProductVersion, ".")(0) & "." & Split(Application.ProductVersion, ".")(1)

        Text = Application.ProductName & s & gg
    End Sub
    ''' <summary>
    ''' s holds space-separated fields: id, price limit, current price, flag, end time. A non-empty
    ''' word sends the row to ListView3 (auction type) or ListView4. An empty word sends it to
    ''' ListView1 or ListView7, depending on the price limit.
    ''' </summary>
    Sub addpm(ByVal s As String, ByVal cjxx As xx, ByVal word As String, ByVal pmlx As String)
        If cjxx.spname = "" Then Exit Sub
        If word <> "" Then
            If pmlx = "拍卖" Then
                Dim arr() As String
                arr = Split(s)
                Dim i As Integer, cz As Boolean, item As ListViewItem
                Dim lsjj As Double
                cz = False
                ' A row counts as a duplicate when its text is the new id.
                For i = 0 To ListView3.Items.Count - 1
                    If ListView3.Items.Item(i).Text = arr(0) Then
                        cz = True
                    End If
                Next
                item = New ListViewItem
                If Not cz Then
                    lsjj = 0
                    Dim rs
                    rs = CreateObject("adodb.recordset")
                    ' Looks up the lowest recorded positive lsjj for this spid and syzt.
                    ' Apostrophes in syzt are doubled so they stay inside the SQL literal.
                    rs.Open("select min(lsjj) as mi from cjj where lsjj>0 and spid=" & cjxx.spid & "and syzt='" & Replace(cjxx.syzt, "'", "''") & "'", conn, 1, 1)
                    If Not rs.eof Then
                        lsjj = checkdbnull(rs!mi.value, 0)
                    End If
                    rs.Close()
                    item.Text = arr(0)
                    item.SubItems.Add("[" & cjxx.syzt & "]" & cjxx.spname)
                    item.SubItems.Add(cjxx.yuanjia)
                    item.SubItems.Add(cjxx.scjg)
                    item.SubItems.Add(arr(3))
                    ' Seconds left, measured from Now shifted by sjc. An end time 30 s after local
                    ' now with sjc = 10 gives 20.
                    item.SubItems.Add(DateDiff("s", Now.AddSeconds(sjc), cjxx.pmjssj))
                    item.SubItems.Add(cjxx.pmjssj)
                    item.SubItems.Add(cjxx.spid)
                    item.SubItems.Add(lsjj)
                    ListView3.Items.Add(item)
                Else
                    MsgBox("此拍卖ID已存在，如果需要重新添加请关闭程序重新打开。")
                End If
            Else
                ' Price ratio against scjg, or against yuanjia if scjg is zero. It stays 0 when
                ' both are zero, so there is no division by zero. For example, jiage 50 with scjg
                ' 200 shows "0.25".
                Dim dz As Double
                dz = 0
                If cjxx.scjg > 0 Then
                    dz = cjxx.jiage / cjxx.scjg
                ElseIf cjxx.yuanjia > 0 Then
                    dz = cjxx.jiage / cjxx.yuanjia
                End If
                Dim arr() As String
                arr = Split(s)
                Dim i As Integer, cz As Boolean, item As ListViewItem
                cz = False
                For i = 0 To ListView4.Items.Count - 1
                    If ListView4.Items.Item(i).Text = arr(0) Then
                        cz = True
                    End If
                Next
                item = New ListViewItem
                If Not cz Then
                    item.Text = arr(0)
                    item.SubItems.Add("[" & cjxx.syzt & "]" & cjxx.spname)
                    item.SubItems.Add(cjxx.yuanjia)
                    item.SubItems.Add(cjxx.scjg)
                    item.SubItems.Add(cjxx.syzt)
                    item.SubItems.Add(cjxx.jiage)
                    item.SubItems.Add(Format(dz, "0.00"))
                    item.SubItems.Add(cjxx.spid)
                    ListView4.Items.Add(item)
                Else
                    MsgBox("此拍卖ID已存在，如果需要重新添加请关闭程序重新打开。")
                End If
            End If
            Exit Sub
        End If
        Dim arr2() As String
        arr2 = Split(s)
        Dim jj As Long
        ' Val yields 0 for a missing or non-numeric limit, which is what enables the automatic
        ' limit below.
        jj = Val(arr2(1))
        ' The automatic limit is 10% of yuanjia. If that is zero, it is half the lowest recorded
        ' cjj above 1. Under 79 it drops by 5, with a floor of 0. For example, yuanjia 500 gives
        ' 50, then 45.
        If jj = 0 And CheckBox4.Checked Then
            jj = cjxx.yuanjia * 0.1
            If jj = 0 Then
                Dim rs
                Dim mjja As Long
                rs = CreateObject("adodb.recordset")
                rs.Open("select min(cjj) as mi from cjj where cjj>1 and spid=" & cjxx.spid, conn, 1, 1)
                If Not rs.eof Then
                    mjja = checkdbnull(rs!mi.value, 0)
                End If
                rs.Close()
                jj = mjja * 0.5
            End If
            If jj < 79 Then jj = jj - 5
            If jj < 0 Then jj = 0
        End If
        Dim cz2 As Boolean, item2 As ListViewItem, targetList
        cz2 = False
        ' Rows whose positive limit is above the current price go to ListView1; all others go to
        ' ListView7. A limit of 45 against a current price of 30 lands in ListView1.
        If jj > cjxx.dqjg And jj > 0 Then
            targetList = ListView1
        Else
            targetList = ListView7
        End If
        Dim ii As Integer
        For ii = 0 To (targetList.Items.Count - 1)
            If targetList.Items(ii).Text = arr2(0) Then
                cz2 = True
            End If
        Next
        item2 = New ListViewItem
        If Not cz2 Then
            item2.Text = arr2(0)
            item2.SubItems.Add("[" & cjxx.syzt & "]" & cjxx.spname)
            item2.SubItems.Add(jj)
            item2.SubItems.Add(arr2(2))
            item2.SubItems.Add(arr2(3))
            item2.SubItems.Add("")
            item2.SubItems.Add(cjxx.pmjssj)
            item2.SubItems.Add(DateDiff("s", Now.AddSeconds(sjc), cjxx.pmjssj))
            item2.SubItems.Add(Replace(cjxx.pmz, "*", ""))
            item2.SubItems.Add(cjxx.yuanjia)
            item2.SubItems.Add(cjxx.scjg)
            item2.SubItems.Add(cjxx.spid)
            item2.SubItems.Add("")
            item2.SubItems.Add("0")
            targetList.Items.Add(item2)
            ' Gray marks rows whose limit was not typed in, meaning it was derived or is zero.
            If Val(arr2(1)) = 0 Then targetList.items(targetList.items.count - 1).forecolor = Color.Gray
        End If
    End Sub
    ''' <summary>
    ''' Requires both the id and the price limit. It builds the field string that addpm splits and
    ''' passes an empty word, so the row lands in ListView1 or ListView7.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If TextBox1.Text = "" Or TextBox2.Text = "" Then
            MsgBox("添加拍卖需要填写<拍卖ID>和<最高出价>")
            Exit Sub
        End If
        Dim cjxx As xx
        cjxx = hqcjj(Val(TextBox1.Text), "")
        Dim dj As Long
        dj = 0
        ' dj becomes the fourth field: 1 when cyzg lacks the marker text, otherwise 0.
        If InStr(cjxx.cyzg, "京东银牌以下级别会员") = 0 Then
            dj = 1
        End If
        If Val(TextBox1.Text) <> 0 Then addpm(Val(TextBox1.Text) & " " & TextBox2.Text & " " & CLng(cjxx.dqjg) & " " & dj & " " & cjxx.pmjssj, cjxx, "", "拍卖")
        Label8.Enabled = False
        Label8.Text = "正在抢拍..."
    End Sub

    ''' <summary>
    ''' Opens a page in WebBrowser1, passing the product name with its version and a fixed value in
    ''' the query string.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim psw As String, ls As String
        psw = "tishi"
        ls = Application.ProductName & Application.ProductVersion
        WebBrowser1.Navigate("http://www.toolsite.example/?ly=" & ls & "&ly2=" & psw)
    End Sub

End Class
