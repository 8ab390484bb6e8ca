Imports System.Math
Imports Microsoft.Win32
Imports WinHttp
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ListView5.Items.Clear()
        Button5.Enabled = False
        ' The button is enabled again also when the search fails.
        Try
        Dim rs
        rs = CreateObject("adodb.recordset")
        Dim zddd As Long, i As Long
        Dim sort As String = "lrsj desc"
        ' SelectedIndex is shifted down by one, so the first entry (index 0) gives -1 and keeps
        ' the default lrsj desc order, while index 1 sorts by cjj ascending.
        Select Case ComboBox8.SelectedIndex - 1
            Case 0
                sort = "cjj asc"
            Case 1
                sort = "pmjssj desc"
            Case 2
                sort = "lrsj desc"
        End Select
        Dim sql As String, isspid As Boolean = IsNumeric(TextBox7.Text)
        Dim sqlex As String
        ' Numeric input below 200000 is searched as a keyword instead of an ID. For example, 12345
        ' is matched against spname and pmzid text.
        If isspid Then If Val(TextBox7.Text) < 200000 Then isspid = False
        ' The row cap is the number after 最近. For example, 最近100 stops the loop after 100 rows.
        zddd = Val(Split(ComboBox4.Text, "最近")(1))
        sqlex = ""
        If ComboBox1.Text <> "全部" Then sqlex &= " and syzt='" & Replace(ComboBox1.Text, "'", "''") & "'"
        ' Entries have the form low-high. For example, 0.3-0.5 adds zhekou>=0.3 and zhekou<=0.5,
        ' and entries past index 5 add no discount filter.
        If ComboBox7.Text <> "折扣" Then If ComboBox7.SelectedIndex <= 5 Then sqlex &= " and zhekou>=" & Val(Split(ComboBox7.Text, "-")(0)) & " and zhekou<=" & Val(Split(ComboBox7.Text, "-")(1)) & ""
        ' List-price entries past index 6 select only lots whose yuanjia is 0.
        If ComboBox3.Text <> "原价" Then If ComboBox3.SelectedIndex <= 6 Then sqlex &= " and yuanjia>=" & Val(Split(ComboBox3.Text, "-")(0)) & " and yuanjia<=" & Val(Split(ComboBox3.Text, "-")(1)) & "" Else sqlex &= " and yuanjia=0"
        If ComboBox6.Text <> "成交价" Then If ComboBox6.SelectedIndex <= 6 Then sqlex &= " and cjj>=" & Val(Split(ComboBox6.Text, "-")(0)) & " and cjj<=" & Val(Split(ComboBox6.Text, "-")(1)) & ""
        If isspid Then
            ' The numeric text is inserted unquoted and matched against both pmid and spid. Both
            ' queries keep only 一口价 lots that ended within the last 10 days and are not flagged
            ' sold (spzt 0 or null).
            sql = "select * FROM cjj WHERE pmlx='一口价' and now-pmjssj<10 and (spzt=0 or isnull(spzt)) and pmjssj<now " & sqlex & " and (pmid=" & TextBox7.Text & " or spid=" & TextBox7.Text & ") order by " & sort
        Else
            Dim gjz As String = Replace(TextBox7.Text, "'", "''")
            ' Single quotes are doubled so the keyword sits inside a string literal, and instr
            ' does the substring match on spname or pmzid.
            sql = "select * FROM cjj WHERE pmlx='一口价' and now-pmjssj<10 and (spzt=0 or isnull(spzt)) and pmjssj<now " & sqlex & " and (instr(spname,'" & gjz & "')>0 or instr(pmzid,'" & gjz & "')>0) order by " & sort
        End If

        ' Cursor type 1 (keyset) with lock type 1 (read-only) makes recordcount return the real
        ' row count.
        rs.open(sql, conn, 1, 1)
        If rs.recordcount = 0 Then MsgBox("没有任何数据符合条件。")
        i = 0
        Dim zt As Long
        Dim ztwz As String
        Dim lvi As ListViewItem
        Do While Not rs.eof And i < zddd
            i += 1
            lvi = New ListViewItem
            lvi.Text = rs("pmid").Value
            lvi.SubItems.Add("[" & rs("syzt").Value & "]" & rs("spname").Value)
            ' A zero cjj on an ended lot is looked up through hqcjj for display only. The ratio
            ' column below divides the price shown.
            If rs("cjj").Value = 0 And rs("pmjssj").Value < Now Then
                lvi.SubItems.Add(hqcjj(rs("pmid").Value, "").jiage)
            Else
                lvi.SubItems.Add(rs("cjj").Value)
            End If
            lvi.SubItems.Add(rs("yuanjia").Value)
            ' The ratio is final price over list price. For example, cjj 45 and yuanjia 150 give
            ' 0.30.
            If rs("yuanjia").Value > 0 Then lvi.SubItems.Add(Format(lvi.SubItems(2).Text / rs("yuanjia").Value, "0.00")) Else lvi.SubItems.Add("未知")
            lvi.SubItems.Add(rs("pmjssj").Value)
            lvi.SubItems.Add(rs("spid").Value)
            ' The query returns only 一口价 lots, so a null pmz yields an empty cell in this handler.
            If Not IsDBNull(rs("pmz").Value) Then lvi.SubItems.Add(rs("pmz").Value) Else If rs("pmlx").Value = "一口价" Then lvi.SubItems.Add("") Else lvi.SubItems.Add(hqcjj(rs("pmid").Value, "").pmzid)
            If Not IsDBNull(rs("spzt").Value) Then zt = rs("spzt").Value Else zt = 0
            ztwz = ""
            Select Case zt
                Case 0
                    ztwz = "未知"
                Case 1
                    ztwz = "已售出"
            End Select
            lvi.SubItems.Add(ztwz)
            lvi.SubItems.Add("")
            ListView5.Items.Add(lvi)
            rs.movenext()
        Loop
        rs.Close()
        Finally
        Button5.Enabled = True
        End Try
    End Sub

    Private Sub ListView2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView2.SelectedIndexChanged
        On Error Resume Next
        TextBox9.Text = ListView2.SelectedItems(0).SubItems(12).Text
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        savesz(True)
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        TextBox2.Text = ""
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Flags the first selected lot by its pmid and updates the row in place. A later search no
        ' longer returns it because of the spzt filter. With no row selected it does nothing.
        If ListView5.SelectedItems.Count = 0 Then Exit Sub
        conn.execute("update cjj set spzt=1 where pmid=" & ListView5.SelectedItems(0).SubItems(0).Text)
        ListView5.SelectedItems(0).SubItems(8).Text = "已售出"
        ListView5.SelectedItems(0).ForeColor = System.Drawing.Color.Red
        ' The count covers every fixed-price lot flagged sold in the table, not only the rows
        ' listed.
        Label17.Text = "已标记售出状态记录数：" & conn.execute("select count(*) from cjj where pmlx='一口价' and spzt=1")(0).value
    End Sub

    Private Sub ListView5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView5.SelectedIndexChanged
        On Error Resume Next
        Dim i As Integer
        Dim zhekou As Double = 0
        ' A ListView6 row counts when its column 0 equals this spid and its column 2 date is today
        ' or later. Its column 1 value becomes the discount, the last matching row wins, and no
        ' match shows 0.
        Dim spid As Long = ListView5.SelectedItems(0).SubItems(6).Text
        For i = 0 To ListView6.Items.Count - 1
            If spid = Val(ListView6.Items(i).SubItems(0).Text) And Today <= ListView6.Items(i).SubItems(2).Text Then zhekou = ListView6.Items(i).SubItems(1).Text
        Next
        Label16.Text = "当前设置拍卖折扣：" & zhekou
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        If ListView1.SelectedItems.Count > 0 Then
            ' Column 11 of the selected row becomes the search text, and index 4 selects the fifth
            ' tab.
            TextBox7.Text = ListView1.SelectedItems(0).SubItems(11).Text
            Button18_Click(sender, e)
            TabControl1.SelectedIndex = 4
        End If
    End Sub

    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        If ListView2.SelectedItems.Count > 0 Then
            TextBox7.Text = ListView2.SelectedItems(0).SubItems(11).Text
            Button18_Click(sender, e)
            TabControl1.SelectedIndex = 4
        End If
    End Sub

    Private Sub ListView6_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView6.SelectedIndexChanged
        If ListView6.SelectedItems.Count > 0 Then
            TextBox3.Text = ListView6.SelectedItems(0).Text
            TextBox10.Text = ListView6.SelectedItems(0).SubItems(1).Text
        End If
    End Sub
End Class
