Option Strict Off
Imports System.Drawing.Imaging

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The button stays disabled until the list has been rebuilt at the end of this handler.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Button8.Enabled = False

        Dim rs As Object
        rs = CreateObject("adodb.recordset")

        ' Doubling single quotes keeps the key a valid SQL literal. The ADODB values 1 and 3
        ' (keyset cursor, optimistic lock) let this recordset be edited in place.
        rs.Open("select * from zgcj where gjc='" & Replace(TextBox3.Text, "'", "''") & "'", conn, 1, 3)

        ' A new row is added when the key is not found; otherwise the first matching row is
        ' overwritten.
        If rs.recordcount = 0 Then

            rs.addnew()

        End If

        rs("gjc").value = TextBox3.Text
        ' Val reads only the leading number, so "12.5x" saves 12.5 and non-numeric text saves 0.
        rs("zgcj").value = Val(TextBox10.Text)
        rs("rq").value = Today
        rs.update()

        rs.close()
        rs = Nothing


        ListView6.Items.Clear()
        Dim item As ListViewItem
        Dim rs1 As Object
        Dim rs2 As Object


        rs1 = CreateObject("adodb.recordset")
        ' The rebuild lists the oldest saved limits first; the values 1 and 1 open a read-only
        ' keyset.
        rs1.Open("select * from zgcj order by rq asc", conn, 1, 1)

        Do While Not rs1.eof

            item = New ListViewItem

            item.Text = rs1("gjc").value

            item.SubItems.Add(rs1("zgcj").value)


            item.SubItems.Add(rs1("rq").value)

            rs2 = CreateObject("adodb.recordset")
            ' Val turns the key into a numeric spid. A key such as "abc" gives 0, which spid>0
            ' excludes, so all three aggregates come back null.
            rs2.Open("select max(lsjj),min(cjj),max(spname) from cjj where spid>0 and cjj>1 and spid=" & Val(rs1("gjc").value) & "", conn, 1, 1)
            Dim f1, f2 As String
            If rs2.recordcount > 0 Then
                f1 = "商品名称：" & rs2(2).value
            Else
                f1 = ""
            End If

            ' "??" marks an item with no matching cjj rows; the lowest-deal column is left blank
            ' in that case.
            f2 = "??"
            If Not IsDBNull(rs2(0).value) Then
                f2 = rs2(0).value
            End If
            item.SubItems.Add(f2)

            If Not IsDBNull(rs2(1).value) Then
                item.SubItems.Add(rs2(1).value)
            Else
                item.SubItems.Add("")
            End If


            ' The six columns are: key, limit, save date, top list price, lowest deal price, and
            ' the name label.
            item.SubItems.Add(f1)

            ListView6.Items.Add(item)
            rs2.Close()

            rs1.movenext()
        Loop
        rs1.Close()

        TextBox3.Text = ""
        TextBox10.Text = ""
        Button8.Enabled = True
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click

        Dim rs As Object
        rs = CreateObject("adodb.recordset")

        ' Only the first matching row is deleted.
        rs.Open("select * from zgcj where gjc='" & Replace(TextBox3.Text, "'", "''") & "'", conn, 1, 3)

        If rs.recordcount > 0 Then


            rs.delete()

            rs.update()


        End If
        rs.close()
        rs = Nothing


        ' This rebuild repeats the one in Button8_Click line for line, so a column change must be
        ' made in both.
        ListView6.Items.Clear()
        Dim item As ListViewItem
        Dim rs1 As Object
        Dim rs2 As Object


        rs1 = CreateObject("adodb.recordset")
        rs1.Open("select * from zgcj order by rq asc", conn, 1, 1)

        Do While Not rs1.eof

            item = New ListViewItem

            item.Text = rs1("gjc").value

            item.SubItems.Add(rs1("zgcj").value)


            item.SubItems.Add(rs1("rq").value)

            rs2 = CreateObject("adodb.recordset")
            rs2.Open("select max(lsjj),min(cjj),max(spname) from cjj where spid>0 and cjj>1 and spid=" & Val(rs1("gjc").value) & "", conn, 1, 1)
            Dim f1, f2 As String
            If rs2.recordcount > 0 Then
                f1 = "商品名称：" & rs2(2).value
            Else
                f1 = ""
            End If

            f2 = "??"
            If Not IsDBNull(rs2(0).value) Then
                f2 = rs2(0).value
            End If
            item.SubItems.Add(f2)

            If Not IsDBNull(rs2(1).value) Then
                item.SubItems.Add(rs2(1).value)
            Else
                item.SubItems.Add("")
            End If


            item.SubItems.Add(f1)

            ListView6.Items.Add(item)
            rs2.Close()

            rs1.movenext()
        Loop
        rs1.Close()

        TextBox3.Text = ""
        TextBox10.Text = ""
        Button8.Enabled = True


    End Sub

    Private Sub TextBox3_TextChanged(sender As Object, e As EventArgs) Handles TextBox3.TextChanged
        ' Returns at once on an empty box, such as after the save and delete handlers clear it.
        If TextBox3.Text = "" Then Exit Sub


        Dim rs As Object
        rs = CreateObject("adodb.recordset")

        rs.Open("select * from zgcj where gjc='" & Replace(TextBox3.Text, "'", "''") & "'", conn, 1, 1)

        If Not rs.eof Then
            ' Typing an existing key loads its stored limit for editing; an unknown key blanks
            ' TextBox10.
            TextBox10.Text = rs("zgcj").value
        Else
            TextBox10.Text = ""
        End If
        rs.Close()

    End Sub

    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        If ListView7.SelectedItems.Count > 0 Then


            ' The selected row's text is appended as a path to the auction address; with no
            ' selection, the home page opens.
            openurl("http://paimai.jd.com/" & ListView7.SelectedItems(0).Text)

        Else
            openurl("http://paimai.jd.com/")
        End If
    End Sub

    Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click
        If ListView7.SelectedItems.Count > 0 Then
            ' Reads the twelfth column (index 11), so this throws if the row has fewer subitems.
            ' The value goes to TextBox7 before Button18_Click runs with it, and then the fifth
            ' tab is shown.
            TextBox7.Text = ListView7.SelectedItems(0).SubItems(11).Text

            Button18_Click(sender, e)

            TabControl1.SelectedIndex = 4

        Else
            Exit Sub
        End If
    End Sub
End Class
