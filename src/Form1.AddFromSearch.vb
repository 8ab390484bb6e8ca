Imports Microsoft.Win32
Imports System.Web

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        If TextBox6.Text = "" Then
            MsgBox("添加拍卖需要填写""最高出价""")
            Exit Sub
        End If
        If ListView3.SelectedItems.Count = 0 Then
            MsgBox("添加拍卖需要在下面选择商品")
            Exit Sub
        End If
        ' The first column's text goes through Val, so a leading number is read and any other text
        ' gives 0.
        Dim x = hqcjj(Val(ListView3.SelectedItems(0).Text), "")
        Dim dj As Long = 0
        ' dj becomes 1 whenever the member-level phrase is absent from cyzg, including when cyzg
        ' is empty.
        If InStr(x.cyzg, "京东银牌以下级别会员") = 0 Then dj = 1
        If x.pmid <> 0 Then addpm(x.pmid & " " & TextBox6.Text & " " & CLng(x.dqjg) & " " & dj & " " & x.pmjssj, x, "", "拍卖")
        Label8.Enabled = False
        Label8.Text = "正在抢拍..."
        TabControl1.SelectedIndex = 1
    End Sub
    Private Sub Button22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button22.Click
        '添加拍卖
        If TextBox6.Text = "" Then
            MsgBox("添加拍卖需要填写""最高出价""")
            Exit Sub
        End If
        If ListView3.SelectedItems.Count = 0 Then
            MsgBox("添加拍卖需要在下面选择商品")
            Exit Sub
        End If
        Dim x = hqcjj(Val(ListView3.SelectedItems(0).Text), "")
        Dim dj As Long = 0
        If InStr(x.cyzg, "京东银牌以下级别会员") = 0 Then dj = 1
        If x.pmid <> 0 Then
            ' The fields are pmid, the raw top-price text, dqjg rounded by CLng, dj and pmjssj;
            ' for example pmid 123, price 300, dqjg 120.6 and dj 1 give "123 300 121 1 " followed
            ' by pmjssj.
            addpm(x.pmid & " " & TextBox6.Text & " " & CLng(x.dqjg) & " " & dj & " " & x.pmjssj, x, "", "拍卖")
            Dim rset
            rset = CreateObject("adodb.recordset")
            ' The keyset cursor with optimistic locking lets the row be edited, and doubling
            ' quotes in spid keeps the SQL literal intact.
            Call rset.open("select * from zgcj where gjc='" & Replace(x.spid, "'", "''") & "'", conn, 1, 3)
            ' A new row is added only when no row has this gjc; otherwise the first matching row
            ' is overwritten.
            If rset.recordcount = 0 Then rset.addnew()
            rset("gjc").value = x.spid
            ' Val keeps only the leading number, so "300元" stores 300 and non-numeric text stores
            ' 0.
            rset("zgcj").value = Val(TextBox6.Text)
            rset("rq").value = Today()
            rset.update()
            rset.close()
            rset = Nothing
            '刷新ListView6
            ListView6.Items.Clear()
            Dim f, f2
            f = CreateObject("adodb.recordset")
            ' This is a read-only pass over the stored limits, oldest rq first.
            Call f.open("select * from zgcj order by rq asc", conn, 1, 1)
            Do While Not (f.eof)
                Dim lv As New ListViewItem()
                lv.Text = f("gjc").value
                lv.SubItems.Add(f("zgcj").value)
                lv.SubItems.Add(f("rq").value)
                f2 = CreateObject("adodb.recordset")
                ' An aggregate without GROUP BY returns one row, which holds DBNull values when no
                ' cjj rows match; a non-numeric gjc gives Val 0, and spid>0 excludes that.
                Call f2.open("select max(lsjj),min(cjj),max(spname) from cjj where spid>0 and cjj>1 and spid=" & Val(f("gjc").value) & "", conn, 1, 1)
                Dim l As String, mc As String = "??"
                If f2.recordcount > 0 Then l = "商品名称：" & f2(2).value Else l = ""
                ' mc stays "??" when there is no max(lsjj) value.
                If Not (IsDBNull(f2(0).value)) Then mc = f2(0).value
                lv.SubItems.Add(mc)
                If Not (IsDBNull(f2(1).value)) Then lv.SubItems.Add(f2(1).value) Else lv.SubItems.Add("")
                lv.SubItems.Add(l)
                ListView6.Items.Add(lv)
                f2.Close()
                f.movenext()
            Loop
            f.Close()
            TabControl1.SelectedIndex = 5
        End If
        ' Label8 is disabled and relabelled even when pmid was 0 and nothing was queued.
        Label8.Enabled = False
        Label8.Text = "正在抢拍..."
    End Sub

    Private Sub Button23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button23.Click
        If ListView3.SelectedItems.Count > 0 Then
            ' The selected row needs at least eight columns, or SubItems(7) throws.
            TextBox7.Text = ListView3.SelectedItems(0).SubItems(7).Text
            ' TextBox7 is filled before Button18_Click is called, so the product id is already in
            ' place when it runs.
            Button18_Click(sender, e)
            TabControl1.SelectedIndex = 4
        End If
    End Sub


End Class
