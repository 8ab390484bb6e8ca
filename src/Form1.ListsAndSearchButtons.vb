Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents Button14 As System.Windows.Forms.Button

    ''' <summary>
    ''' Rows are removed while indexing forward, so removed counts the rows taken out; the For bound is
    ''' fixed at the starting count, and i - removed always reaches the next unvisited row. Example:
    ''' with rows A, B, C and A moved, i=1 reads index 0, which is now B.
    ''' </summary>
    Public Sub zlpmlb()
        '整理排卖列表
        Dim str As String
        Dim removed As Integer
        With ListView1
            For i = 0 To .Items.Count - 1
                Dim tf As Boolean = False
                ' A ListView2 row whose text starts with this row's id counts as a duplicate, so
                ' this row stays in ListView1.
                For I1 = 0 To ListView2.Items.Count - 1
                    '匹配拍卖列表中与竞拍列表相同的id
                    If InStr(ListView2.Items(I1).Text, ListView1.Items(i - removed).Text) = 1 Then tf = True
                Next
                ' Column 5 holds the status text; a row moves only when it mentions both a final
                ' price and failure.
                str = ListView1.Items(i - removed).SubItems(5).Text
                '匹配成交列表
                If (InStr(str, "成交价") > 0 And InStr(str, "失败") > 0 And tf = False) Then
                    Dim li As New ListViewItem
                    li.Text = ListView1.Items(i - removed).Text
                    li.SubItems.Add(ListView1.Items(i - removed).SubItems(1).Text)
                    li.SubItems.Add(ListView1.Items(i - removed).SubItems(2).Text)
                    li.SubItems.Add(ListView1.Items(i - removed).SubItems(3).Text)
                    li.SubItems.Add(ListView1.Items(i - removed).SubItems(4).Text)
                    li.SubItems.Add(ListView1.Items(i - removed).SubItems(5).Text)
                    li.SubItems.Add(ListView1.Items(i - removed).SubItems(6).Text)
                    li.SubItems.Add(ListView1.Items(i - removed).SubItems(7).Text)
                    li.SubItems.Add(ListView1.Items(i - removed).SubItems(8).Text)
                    li.SubItems.Add(ListView1.Items(i - removed).SubItems(9).Text)
                    li.SubItems.Add(ListView1.Items(i - removed).SubItems(10).Text)
                    li.SubItems.Add(ListView1.Items(i - removed).SubItems(11).Text)
                    li.SubItems.Add(ListView1.Items(i - removed).SubItems(12).Text)
                    li.SubItems.Add(ListView1.Items(i - removed).SubItems(13).Text)
                    ListView2.Items.Add(li)
                    ' Per-subitem colours apply only with UseItemStyleForSubItems off; only
                    ' columns 3 and 8 keep the source row's colour.
                    ListView2.Items(ListView2.Items.Count - 1).UseItemStyleForSubItems = False
                    ListView2.Items(ListView2.Items.Count - 1).SubItems(3).ForeColor = .Items(i - removed).SubItems(3).ForeColor
                    ListView2.Items(ListView2.Items.Count - 1).SubItems(8).ForeColor = .Items(i - removed).SubItems(8).ForeColor
                    ' Remove shifts later rows up by one, which the removed increment below offsets.
                    .Items(i - removed).Remove()
                    removed = removed + 1
                End If
            Next
        End With
        With ListView2
            For i = 0 To .Items.Count - 1
                ' Column 7 becomes the seconds from the offset clock to the time in column 6,
                ' negative once that time has passed; a time 90 seconds after Now plus sjc shows
                ' 90. Column 6 text that doesn't convert to a date throws.
                .Items(i).SubItems(7).Text = DateDiff("s", Now.AddSeconds(sjc), .Items(i).SubItems(6).Text)
            Next
        End With
        With ListView1
            For i = 0 To .Items.Count - 1
                .Items(i).SubItems(7).Text = DateDiff("s", Now.AddSeconds(sjc), .Items(i).SubItems(6).Text)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Item pages are the site root followed by the row text, used as the item id.
    ''' </summary>
    Private Sub Button6_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If ListView1.SelectedItems.Count > 0 Then
            openurl("http://paimai.jd.com/" & ListView1.SelectedItems.Item(0).Text)
        Else
            openurl("http://paimai.jd.com/")
        End If
    End Sub

    Private Sub Button9_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button9.Click
        If ListView2.SelectedItems.Count > 0 Then
            openurl("http://paimai.jd.com/" & ListView2.SelectedItems.Item(0).Text)
        Else
            openurl("http://paimai.jd.com/")
        End If
    End Sub

    ''' <summary>
    ''' Process.Start hands the URL to the shell, which opens it in the default browser.
    ''' </summary>
    Sub openurl(ByVal url As String)
        Process.Start(url)
    End Sub

    ''' <summary>
    ''' Old results are cleared first; the button stays disabled until getdata returns, and an empty
    ''' keyword only shows a prompt.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        ListView3.Items.Clear()
        Button11.Enabled = False
        If TextBox5.Text <> "" Then
            getdata(TextBox5.Text, "拍卖")
        Else
            MsgBox("请输入关键词")
        End If
        Button11.Enabled = True
    End Sub

    ''' <summary>
    ''' Same flow as the auction search, but it searches fixed-price offers and fills ListView4.
    ''' </summary>
    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        Button14.Enabled = False
        ListView4.Items.Clear()
        If TextBox8.Text <> "" Then
            getdata(TextBox8.Text, "一口价")
        Else
            MsgBox("请输入关键词")
        End If
        Button14.Enabled = True
    End Sub

    ''' <summary>
    ''' Uses the same URL rule as the other open handlers, applied to ListView4.
    ''' </summary>
    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        If ListView4.SelectedItems.Count > 0 Then
            openurl("http://paimai.jd.com/" & ListView4.SelectedItems.Item(0).Text)
        Else
            openurl("http://paimai.jd.com/")
        End If
    End Sub
End Class
