Imports System.Web
Imports System.IO.Compression
Imports Microsoft.Win32

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents ListView5 As System.Windows.Forms.ListView
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox

    Private Sub Button18_Click(sender As System.Object, e As System.EventArgs) Handles Button18.Click
        ListView5.Items.Clear()
        Button18.Enabled = False
        ' The button is enabled again also when the search fails.
        Try
        Dim tj As Long
        Dim zd As String
        zd = "cjj asc"
        ' Index 1 sorts by cjj ascending, 2 by pmjssj descending and 3 by lrsj descending; index 0
        ' or any other index keeps the cjj ascending default.
        Select Case ComboBox8.SelectedIndex - 1
            Case 0
                zd = "cjj asc"
            Case 1
                zd = "pmjssj desc"
            Case 2
                zd = "lrsj desc"
        End Select
        'Execute SQL query.
        Dim rs
        rs = CreateObject("adodb.recordset")
        Dim sql As String
        Dim bsid As Boolean
        ' Only a numeric entry of at least 100000 is matched as an ID, so "12345" is searched as
        ' text in the name and group fields.
        bsid = IsNumeric(TextBox7.Text)
        If bsid = True Then
            If Val(TextBox7.Text) < 100000 Then
                bsid = False
            End If
        End If

        ' The row cap is the number after "最近", so "最近200" shows at most 200 rows; text without
        ' "最近" has no second part and the indexing fails.
        tj = Val(Split(ComboBox4.Text, "最近")(1))
        'cjj在1和不为0之中
        Dim zsql As String
        zsql = ""
        If ComboBox1.Text <> "全部" Then
            zsql = " and syzt='" & Replace(ComboBox1.Text, "'", "''") & "'"
        End If
        If ComboBox7.Text <> "折扣" Then
            If ComboBox7.SelectedIndex <= 5 Then
                ' A choice such as "0.3-0.5" becomes zhekou>0.3 and zhekou<=0.5; indices above 5
                ' add no discount filter.
                zsql = zsql & " and zhekou>" & Val(Split(ComboBox7.Text, "-")(0)) & " and zhekou<=" & Val(Split(ComboBox7.Text, "-")(1)) & ""
            End If
        End If
        If ComboBox3.Text <> "原价" Then
            ' Ranges use both ends inclusive; any index above 6 restricts to rows whose original
            ' price is zero.
            If ComboBox3.SelectedIndex <= 6 Then
                zsql = zsql & " and yuanjia>=" & Val(Split(ComboBox3.Text, "-")(0)) & " and yuanjia<=" & Val(Split(ComboBox3.Text, "-")(1)) & ""
            Else
                zsql = zsql & " and yuanjia=0"
            End If
        End If
        If ComboBox6.Text <> "成交价" Then
            If ComboBox6.SelectedIndex <= 6 Then
                zsql = zsql & " and cjj>=" & Val(Split(ComboBox6.Text, "-")(0)) & " and cjj<=" & Val(Split(ComboBox6.Text, "-")(1)) & ""
            End If
        Else
            ' With the placeholder still shown, rows with a final price of 1 or less are excluded;
            ' on the other branch, indices above 6 add no price filter.
            zsql = zsql & " and cjj>1"
        End If
        If bsid = True Then
            ' Limits results to auction rows that have already ended, matching the number against
            ' either the auction ID or the item ID.
            sql = "select * FROM cjj WHERE pmlx='拍卖' and pmjssj<now " & zsql & " and (pmid=" & TextBox7.Text & " or spid=" & TextBox7.Text & ") order by " & zd
        Else
            sql = "select * FROM cjj WHERE pmlx='拍卖' and pmjssj<now " & zsql & " and (instr(spname,'" & Replace(TextBox7.Text, "'", "''") & "')>0 or instr(pmzid,'" & Replace(TextBox7.Text, "'", "''") & "')>0) order by " & zd
        End If


        ' Cursor type 1 with lock type 1 is a read-only keyset cursor, which reports recordcount.
        rs.Open(sql, conn, 1, 1)
        If rs.recordcount = 0 Then
            MsgBox("没有任何数据符合条件。")
        End If
        Dim tempint As Long
        Dim zt As Long
        Dim tempstr As String
        Dim tempstr2 As String
        tempint = 0
        ' Reads until the records run out or tj rows have been added.
        Do While Not rs.EOF And tempint < tj
            tempint = tempint + 1
            Dim list As New ListViewItem
            list.Text = rs("pmid").value
            ' An empty or null state is taken from hqcjj instead.
            If IsDBNull(rs("syzt").value) OrElse rs("syzt").value = "" Then
                tempstr2 = hqcjj(rs("pmid").value, "").syzt
            Else
                tempstr2 = rs("syzt").value
            End If
            list.SubItems.Add("[" & tempstr2 & "]" & rs("spname").value)
            If rs("cjj").value = 0 And rs("pmjssj").value < Now() Then
                list.SubItems.Add(hqcjj(rs("pmid").value, "").jiage)
            Else
                list.SubItems.Add(rs("cjj").value)
            End If
            list.SubItems.Add(rs("yuanjia").value)
            ' A price of 30 against an original of 100 shows "0.30" and stores it in zhekou for
            ' that pmid, so later discount filters see it. The price is the one shown, looked up
            ' above when the stored one is 0.
            If rs("yuanjia").value > 0 Then
                list.SubItems.Add(Format(list.SubItems(2).Text / rs("yuanjia").value, "0.00"))
                conn.execute("update cjj set zhekou='" & Format(list.SubItems(2).Text / rs("yuanjia").value, "0.00") & "' where pmid=" & rs("pmid").value)
            Else
                list.SubItems.Add("未知")
            End If
            list.SubItems.Add(rs("pmjssj").value)
            list.SubItems.Add(rs("spid").value)
            If IsDBNull(rs("pmz").value) = False Then
                list.SubItems.Add(rs("pmz").value)
            Else
                ' Fixed-price rows get a blank group cell instead of a lookup.
                If rs("pmlx").value = "一口价" Then
                    list.SubItems.Add("")
                Else
                    list.SubItems.Add(hqcjj(rs("pmid").value, "").pmzid)
                End If
            End If
            If IsDBNull(rs("spzt").value) = False Then
                zt = rs("spzt").value
            Else
                zt = 0
            End If
            tempstr = ""
            ' States 0, 1 and 2, including a null treated as 0, all show the same label; any other
            ' value leaves the cell blank.
            Select Case zt
                Case 0
                    tempstr = "已成交"
                Case 1
                    tempstr = "已成交"
                Case 2
                    tempstr = "已成交"
            End Select
            list.SubItems.Add(tempstr)
            list.SubItems.Add("")
            ListView5.Items.Add(list)
            rs.movenext()
        Loop
        rs.Close()
        Finally
        Button18.Enabled = True
        End Try
    End Sub


    ''' <summary>
    ''' Opens the selected row's auction page by its pmid, or the site's root page when nothing is
    ''' selected.
    ''' </summary>
    Private Sub Button19_Click(sender As System.Object, e As System.EventArgs) Handles Button19.Click
        If ListView5.SelectedItems.Count > 0 Then
            openurl("http://paimai.jd.com/" & ListView5.SelectedItems(0).Text)
        Else
            openurl("http://paimai.jd.com/")
        End If
    End Sub

    Private Sub ListView1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        ' Suppresses the error raised when nothing is selected or the row has fewer than thirteen
        ' columns, leaving TextBox9 unchanged.
        On Error Resume Next
        TextBox9.Text = ListView1.SelectedItems(0).SubItems(12).Text
    End Sub

End Class
