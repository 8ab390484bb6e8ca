Imports System.Threading
Imports System.IO
Imports System.Security.Cryptography
Imports System.Web

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Dim p_tjjls As Long
    ''' <summary>
    ''' Called with bInvert = 1 to flash the form when a win is first logged or when ipsxbz stops
    ''' the timer.
    ''' </summary>
    Public Declare Function FlashWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal bInvert As Integer) As Integer

    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl


    Public Sub adddata()

        ' A failing statement is skipped and the method carries on. A failed query therefore
        ' leaves its variable at its default instead of ending the method.
        On Error Resume Next


        If conn Is Nothing Then
            Exit Sub
        End If
        Dim d As Integer
        ' Runs backwards so that Remove does not shift the rows that are still to be visited.
        For n As Integer = ListView7.Items.Count - 1 To 0 Step -1
            Dim xx = hqcjj(ListView7.Items(n).Text, "")
            ' Remaining seconds is the end time pmjssj minus the adjusted clock, so it turns
            ' negative once the lot has ended.
            ListView7.Items(n).SubItems(7).Text = DateDiff("s", (Now().AddSeconds(sjc)), xx.pmjssj)
            ' More than 5 seconds after the end, the average of cjj above 1 for rows with the same
            ' spid and syzt (0 when there is none) is stored as lsjj on all of them. The row is
            ' then dropped.
            If ListView7.Items(n).SubItems(7).Text < -5 Then
                Dim spid As Long = ListView7.Items(n).SubItems(11).Text

                Dim lsjj As Long = checkdbnull(conn.execute("select avg(cjj) from cjj where cjj>1 and spid=" & spid & " and syzt='" & Replace(xx.syzt, "'", "''") & "'")(0).value, 0)
                conn.execute("update cjj set lsjjsj=now,lsjj=" & lsjj & " where spid=" & spid & " and syzt='" & Replace(xx.syzt, "'", "''") & "'")
                ListView7.Items(n).Remove()

            End If
        Next
        Dim rst = CreateObject("adodb.recordset")
        rst.Open("select max(pmid) from cjj", conn, 1, 1)
        ' Clamps the cursor. For example, with max(pmid) = 950000 and p_id = 0, scanning resumes
        ' at 850000.
        If p_id < rst(0).value - 100000 Then
            p_id = rst(0).value - 100000
        End If
        rst.Close()
        Dim rs As Object = CreateObject("adodb.recordset")
        rst = CreateObject("adodb.recordset")
        rst.Open("select * from cjj where pmid>" & p_id & " order by pmid asc", conn, 1, 1)
        Dim i, ii As Long
        ' zjs reaches 0 only when every watched lot has more than 60 seconds left, or when the
        ' list is empty. Only then does the id scan below run.
        Dim zjs As Integer = ListView1.Items.Count
        ' After this loop, d equals the number of watched rows, and the scan offsets start from
        ' that value.
        For d = 0 To ListView1.Items.Count - 1
            Dim sc As Long = ListView1.Items(d).SubItems(7).Text
            If sc > 60 Then
                zjs = zjs - 1
            End If
        Next
        ' The scan probes at most 6 new records per call, and fewer when many ids are already
        ' stored.
        Do While i < 6 And Not rst.EOF And zjs = 0


            ' rst is never advanced, so ii steps through consecutive ids from the first stored
            ' pmid above p_id plus the counter d.
            ii = rst("pmid").value + d
            If rs.State <> 0 Then rs.Close()
            rs.Open("select * from cjj where pmid=" & ii, conn, 1, 3)
            ' Only ids that have no row in cjj are looked up through hqcjj.
            If rs.recordcount = 0 Then


                Dim xx = hqcjj(ii, "")


                ' A result counts when pmid is positive and syzt is non-empty, and either jiage is
                ' positive or zt is not 2.
                If xx.pmid > 0 And xx.syzt <> "" And (xx.jiage > 0 Or xx.zt <> 2) Then

                    If xx.pmlx = "一口价" And xx.zhekou < 0.8 And xx.zhekou > 0 Then
                    End If
                    p_tjjls = p_tjjls + 1

                    Label10.Text = "已添加数据" & p_tjjls & "条"
                    i = i + 1
                End If

            End If
            ' Every odd d also advances i, which bounds the loop even when nothing is added.
            ' Starting at d = 0, i reaches 6 after d = 11, so 12 ids are probed.
            If d Mod 2 = 1 Then
                i = i + 1
            End If
            d = d + 1
            If rs.State <> 0 Then rs.Close()
        Loop
        ' The next call resumes from the last id probed.
        If ii > 0 Then
            p_id = ii
        End If
        If rst.recordcount = 0 Then
            p_id = 0
        End If
        rst.Close()
    End Sub
    ''' <summary>
    ''' When fugai is True the file is overwritten; otherwise the text is appended. A CRLF is always
    ''' added after s.
    ''' </summary>
    Public Sub savetxt(ByVal fname As String, ByVal s As String, Optional ByVal fugai As Boolean = False)
        Dim fstream As Object
        If fugai = True Then
            fstream = IO.File.CreateText(fname)
        Else
            fstream = IO.File.AppendText(fname)
        End If
        fstream.Write(s & vbCrLf)
        fstream.Close()
    End Sub

    ''' <summary>
    ''' Bids the current price plus the lowest raise with the current account. An accepted bid
    ''' sets cjcg and counts in cjcs; the site's bid-limit answer sets ipsxbz; any other refusal
    ''' moves on to the next account.
    ''' </summary>
    Sub qp(ByVal pmid As Long, ByVal zxcjjg As Long, ByRef cjcs As Long, ByRef cjcg As Boolean, ByVal xx As xx)
        Dim sc As String = ""
        cjcg = False
        xmlpost("http://paimai.jd.com/services/bid.action?paimaiId=" & pmid & "&price=" & (xx.dqjg + xx.zdjj), "", sc, p_cookies(p_account))
        If InStr(sc, "出价成功") > 0 Then
            cjcg = True
            cjcs = cjcs + 1
        ElseIf InStr(sc, "上限") > 0 Then
            ipsxbz = True
        Else
            dqzh(True, False)
        End If
    End Sub

    ''' <summary>
    ''' Works in two passes. The first refreshes price and time and may call qp. The second runs
    ''' only on ticks with no bid, and it settles ended lots and records their outcome.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        Dim xx As xx
        Dim dqjg As Long
        Dim sc As Long
        Dim i As Long
        Dim cjcs As Long
        Dim cjcg As Boolean
        Dim zxcjjg As Long
        Dim pmz As String
        Dim zjpmzz As String
        ' Starts at the row count and loses one for each lot that is outside the bidding
        ' conditions. Zero means no lot is currently a bidding candidate.
        Dim zjs As Integer = ListView1.Items.Count
        For d = 0 To ListView1.Items.Count - 1
            Dim pmid As Long = ListView1.Items(d).Text
            xx = hqcjj(pmid, "")
            ' sc is read before column 7 is refreshed, so this tick's decisions use the previous
            ' tick's remaining time.
            sc = ListView1.Items(d).SubItems(7).Text
            zxcjjg = ListView1.Items(d).SubItems(2).Text
            dqjg = xx.dqjg
            ListView1.Items(d).SubItems(7).Text = DateDiff("s", (Now().AddSeconds(sjc)), ListView1.Items(d).SubItems(6).Text)
            If xx.dqjg > 0 Then
                ListView1.Items(d).SubItems(3).Text = xx.dqjg
                ListView1.Items(d).SubItems(8).Text = Replace(xx.pmz, "*", "")
                Dim yb As Boolean = False
                Dim jc As Boolean = False

                ' Early bid: under 55 seconds left, and the ceiling in column 2 still clears dqjg
                ' + zgjj. For example, a ceiling of 100 with dqjg 80 and zgjj 10 passes, because
                ' 100 > 90.
                yb = sc > 0 And sc < 55 And zxcjjg > xx.dqjg + xx.zgjj And CheckBox2.Checked
                ' Final bid: from 12 seconds before the end until 5 seconds after it, with the
                ' ceiling above dqjg + zdjj. The number of qp calls this tick must stay below the
                ' ComboBox2 value.
                jc = i < Val(ComboBox2.Text) And sc < 12 And zxcjjg > xx.dqjg + xx.zdjj And CheckBox3.Checked And sc > -5
                ' A bid also requires the form caption to contain "<".
                If (jc Or yb) And InStr(Me.Text, "<") > 0 Then
                    i = i + 1
                    qp(pmid, zxcjjg, cjcs, cjcg, xx)
                    ' Column 13 counts the ticks where cjcg came back True. The settlement pass
                    ' uses it to tell "outbid" apart from "no bid made".
                    If cjcg = True Then
                        ListView1.Items(d).SubItems(13).Text = CLng(ListView1.Items(d).SubItems(13).Text) + 1
                    End If
                End If
                ' The current price turns red once it exceeds the ceiling in column 2.
                If CLng(ListView1.Items(d).SubItems(3).Text) > CLng(ListView1.Items(d).SubItems(2).Text) Then

                    ListView1.Items(d).SubItems(3).ForeColor = Color.Red

                Else
                    ListView1.Items(d).SubItems(3).ForeColor = Color.Gray
                End If
            End If

            ' A lot is dropped from zjs when it has more than 60 seconds left, has ended, is
            ' priced above the ceiling, or leaves less than zgjj of headroom while CheckBox3 is
            ' off.
            If sc > 60 Or sc < 0 Or dqjg > zxcjjg Or (dqjg + xx.zgjj > zxcjjg And Not CheckBox3.Checked) Then
                If sc > 0 And sc < 60 Then
                    ListView1.Items(d).SubItems(5).Text = "当前价格过高"
                    ' The InStr guard keeps the same status from being appended to the column-12
                    ' log on every tick.
                    If InStr(ListView1.Items(d).SubItems(12).Text, ListView1.Items(d).SubItems(5).Text) = 0 Then
                        ListView1.Items(d).SubItems(12).Text = ListView1.Items(d).SubItems(12).Text & ListView1.Items(d).SubItems(5).Text & " " & TimeOfDay & vbCrLf
                    End If
                End If

                zjs = zjs - 1

            End If
        Next

        zlpmlb()


        ' When no lot is a bidding candidate, the tick scans for new records. If ipsxbz is set, it
        ' stops the timer, shows the message on the first tab and flashes the window.
        If zjs = 0 Then
            Label8.Text = "暂无抢拍"
            adddata()

            Thread.Sleep(100)
            If ipsxbz = True Then
                TabControl1.SelectedIndex = 0
                Dim err As String = "用户IP出价次数达到上限，请更换IP后重新打开软件。"
                Timer1.Enabled = False
                Label18.Text = "错误提示：" & err

                FlashWindow(Handle, 1)
            End If

        End If

        ' Settlement runs only on ticks where no qp call was made.
        If i = 0 Then
            For d = 0 To ListView1.Items.Count - 1
                Dim pmid As Long = ListView1.Items(d).Text

                xx = hqcjj(pmid, "")
                ListView1.Items(d).SubItems(7).Text = DateDiff("s", (Now().AddSeconds(sjc)), ListView1.Items(d).SubItems(6).Text)

                zxcjjg = ListView1.Items(d).SubItems(2).Text
                pmz = ListView1.Items(d).SubItems(5).Text
                sc = ListView1.Items(d).SubItems(7).Text
                Dim spid As Long = ListView1.Items(d).SubItems(11).Text

                ' The average is null when no rows match, so checkdbnull supplies 0 instead.
                Dim lsjj As Long = checkdbnull(conn.execute("select avg(cjj) from cjj where cjj>1 and spid=" & spid & " and syzt='" & Replace(xx.syzt, "'", "''") & "'")(0).value, 0)


                ' A lot is settled as won or lost only when it has ended (sc < 0), zt is 2 and
                ' jiage is positive.
                If xx.jiage > 0 And xx.zt = 2 And sc < 0 Then


                    conn.execute("update cjj set lsjjsj=now,lsjj=" & lsjj & " where spid=" & spid & " and syzt='" & Replace(xx.syzt, "'", "''") & "'")

                    zjpmzz = Replace(xx.pmz, "*", "")
                    Dim cg As Boolean = False
                    ' The win test is a suffix match. With pmz "***e123", zjpmzz is "e123", and a
                    ' p_nick entry "alice123" is longer and ends with it, so cg becomes True.
                    For mm = 0 To 4
                        If Len(p_nick(mm)) > Len(zjpmzz) Then
                            If p_nick(mm).Substring(Len(p_nick(mm)) - Len(zjpmzz)) = zjpmzz And zjpmzz <> "" Then
                                cg = True
                            End If
                        End If
                    Next

                    ListView1.Items(d).SubItems(8).Text = zjpmzz
                    ListView1.Items(d).UseItemStyleForSubItems = False


                    If cg = False Then

                        ' The reason is chosen in order: final price above the ceiling, then at
                        ' least one successful qp call, otherwise no bid was made.
                        Dim bg As String = "" '失败原因
                        If xx.jiage > zxcjjg Then

                            bg = "价格过高"
                        Else
                            If Val(ListView1.Items(d).SubItems(13).Text) > 0 Then
                                bg = "没抢过别人"
                            Else
                                bg = "没有出价，可能账号受限。"
                            End If
                        End If

                        ListView1.Items(d).SubItems(5).Text = "成交价" & xx.jiage & " 拍卖失败(" & bg & "," & Replace(xx.pmz, "*", "") & ")"
                        If InStr(ListView1.Items(d).SubItems(12).Text, ListView1.Items(d).SubItems(5).Text) = 0 Then
                            ListView1.Items(d).SubItems(12).Text = ListView1.Items(d).SubItems(12).Text & ListView1.Items(d).SubItems(5).Text & " " & TimeOfDay & vbCrLf
                        End If
                        If CLng(ListView1.Items(d).SubItems(3).Text) > CLng(ListView1.Items(d).SubItems(2).Text) Then

                            ListView1.Items(d).SubItems(3).ForeColor = Color.Red

                        Else
                            ListView1.Items(d).SubItems(3).ForeColor = Color.Gray
                        End If
                        ListView1.Items(d).SubItems(8).ForeColor = Color.Gray
                    Else
                        ListView1.Items(d).SubItems(5).Text = "成交价" & xx.jiage & " 拍卖成功(" & zjpmzz & "," & Replace(xx.pmz, "*", "") & ")"
                        If InStr(ListView1.Items(d).SubItems(12).Text, ListView1.Items(d).SubItems(5).Text) = 0 Then
                            ListView1.Items(d).SubItems(12).Text = ListView1.Items(d).SubItems(12).Text & ListView1.Items(d).SubItems(5).Text & " " & TimeOfDay & vbCrLf
                            ' The window flash and the notification run only when the win line is
                            ' first added to the log.
                            FlashWindow(Handle, 1)

                            ' The product name, lot page and masked winner name are sent to the
                            ' notification page as URL-encoded query-string values.
                            WebBrowser1.Navigate("http://www.notify-host.example/dbd.asp?spname=" & HttpUtility.UrlEncode(xx.spname) & "&pmym=http://paimai.jd.com/" & pmid & "&user=" & HttpUtility.UrlEncode(Replace(xx.pmz, "*", "")))


                        End If
                        ListView1.Items(d).UseItemStyleForSubItems = False
                        If CLng(ListView1.Items(d).SubItems(3).Text) > CLng(ListView1.Items(d).SubItems(2).Text) Then

                            ListView1.Items(d).SubItems(3).ForeColor = Color.Red

                        Else
                            ListView1.Items(d).SubItems(3).ForeColor = Color.Gray
                        End If

                        ListView1.Items(d).SubItems(8).ForeColor = Color.Red
                    End If


                Else

                    ' Lots that are more than 5 seconds past the end but do not meet the
                    ' settlement condition are marked failed. The price shown is jiage, or dqjg
                    ' when jiage is 0.
                    If sc < -5 Then

                        Dim dj As Integer = xx.jiage
                        If dj = 0 Then
                            dj = xx.dqjg
                        End If

                        ListView1.Items(d).SubItems(5).Text = "成交价" & dj & ",拍卖失败 " & TimeOfDay
                        ListView1.Items(d).SubItems(12).Text = ListView1.Items(d).SubItems(12).Text & ListView1.Items(d).SubItems(5).Text & vbCrLf
                    End If
                End If

            Next
        End If
        ' getdata runs after settlement whenever no lot was a bidding candidate this tick, unless
        ' the bid limit stopped the timer (getdata would switch it back on).
        If zjs = 0 And Not ipsxbz Then
            getdata("", "拍卖")
        End If
    End Sub

End Class
