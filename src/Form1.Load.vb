Imports System.Text
Imports System.IO


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents ListView6 As System.Windows.Forms.ListView
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel

    Dim connstr As String

    Dim p_id As Long

    Dim p_htmlsc As String

    '系统当前时间
    Dim pmjl As String

    Dim ipsxbz As Boolean

    ''' <summary>
    ''' Seconds of d1 minus local time, set at the end of Form1_Load; positive when the server clock
    ''' is ahead.
    ''' </summary>
    Dim sjc As Long






    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i, i2 As Long, n As Integer, d1 As Date
        Dim r1 As xx
        Dim s, s1, s2, s3 As String, y As ListViewItem
        Dim rs, rs2
        Dim a() As String

        ipsxbz = False

        p_htmlsc = ""
        pmjl = Now.ToString("yyyyMMddHHmmss")

        ToolStripStatusLabel1.Text = "本程序地址：" & Application.StartupPath & "\" & Application.ProductName & ".exe"

        ' The check runs before any connection is attempted, and End quits the whole program if
        ' the file is missing.
        If Not System.IO.File.Exists(Application.StartupPath & "\dbd.mdb") Then
            MsgBox("数据库文件data.mdb不存在。。")
            End
        End If

        CreateObject("wscript.shell").popup("启动程序需要先处理数据，可能需要较长时间才能显示出来。", 5, "本提示窗口将在5秒后关闭")


        CompactDB(Application.StartupPath & "\dbd.mdb")

        conn = CreateObject("adodb.connection")
        connstr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\dbd.mdb"
        conn.ConnectionString = connstr
        conn.Open()

        ' ComboBox2 gets its four items here, before its SelectedIndex is set to 0 below; setting
        ' an index on an empty list would throw.
        For n = 1 To 4
            ComboBox2.Items.Add(CStr(n) & "个")
        Next

        ComboBox8.SelectedIndex = 0
        ComboBox7.SelectedIndex = 0
        ComboBox6.SelectedIndex = 0
        ComboBox4.SelectedIndex = 0
        ComboBox3.SelectedIndex = 0
        ComboBox2.SelectedIndex = 0
        ComboBox1.SelectedIndex = 0

        rs = CreateObject("adodb.recordset")
        ' Only rows of type 拍卖 whose pmjssj is earlier than 30 days before today are removed; rows
        ' of other types survive this step.
        rs.open("DELETE * FROM cjj WHERE pmjssj<#" & DateAdd(DateInterval.Day, -30, Today.Date) & "# and pmlx='拍卖'", conn, 1, 3)

        rs = CreateObject("adodb.recordset")
        rs.open("select min(pmid) FROM cjj WHERE pmlx='拍卖'", conn, 1, 1)
        ' After that pruning, rows of any type with a pmid below the smallest remaining 拍卖 pmid
        ' are also deleted.
        s3 = "DELETE * FROM cjj WHERE pmid<" & checkdbnull(rs(0).value, 0)
        rs = CreateObject("adodb.recordset")
        rs.open(s3, conn, 1, 3)

        '读取设置.ini
        s1 = System.IO.File.ReadAllText(Application.StartupPath & "\设置.ini", System.Text.Encoding.Default)
        ' Values are taken by line order, not by key, so 设置.ini must keep at least 11 lines of the
        ' form key=value in this order; each value text is converted implicitly to the target
        ' type.
        a = Split(s1, vbCrLf)
        CheckBox1.Checked = Split(a(0), "=")(1)
        CheckBox3.Checked = Split(a(1), "=")(1)
        CheckBox2.Checked = Split(a(2), "=")(1)
        CheckBox4.Checked = Split(a(3), "=")(1)
        ' The stored count is 1-based: a value of 3 selects index 2, the item 3个.
        ComboBox2.SelectedIndex = Split(a(4), "=")(1) - 1
        p_id = Split(a(5), "=")(1)
        CheckBox6.Checked = Split(a(6), "=")(1)
        CheckBox7.Checked = Split(a(7), "=")(1)
        CheckBox8.Checked = Split(a(8), "=")(1)
        CheckBox9.Checked = Split(a(9), "=")(1)
        CheckBox10.Checked = Split(a(10), "=")(1)

        ListView6.Items.Clear()

        rs = CreateObject("adodb.recordset")
        rs.open("select * from zgcj order by rq asc", conn, 1, 1)
        Do While Not rs.eof
            y = New ListViewItem
            y.Text = rs("gjc").value
            y.SubItems.Add(rs("zgcj").value)
            y.SubItems.Add(rs("rq").value)

            rs2 = CreateObject("adodb.recordset")
            ' The aggregate query always yields exactly one row, even when nothing matches, so
            ' missing data shows up as DBNull in its columns. Val turns a non-numeric gjc into 0,
            ' which the spid>0 condition then excludes.
            rs2.open("select max(lsjj),min(cjj),max(spname) from cjj where spid>0 and cjj>1 and spid=" & Val(rs("gjc").value) & "", conn, 1, 1)
            If rs2.recordcount > 0 Then
                s2 = "商品名称：" & rs2(2).value
            Else
                s2 = ""
            End If

            ' ?? is shown when no lsjj was recorded for the item.
            s = "??"
            If Not IsDBNull(rs2(0).value) Then
                s = rs2(0).value
            End If
            y.SubItems.Add(s)
            If Not IsDBNull(rs2(1).value) Then
                y.SubItems.Add(rs2(1).value)
            Else
                y.SubItems.Add("")
            End If
            y.SubItems.Add(s2)

            ListView6.Items.Add(y)
            rs.movenext()
        Loop

        dqzh(False, True)

        r1 = hqcjj(11117207, "")

        Timer1.Enabled = True


        d1 = GetJDTime()
        ' DateDiff returns d1 minus Now in whole seconds: a server time of 10:00:05 against a
        ' local 10:00:00 gives sjc = 5.
        sjc = DateDiff(DateInterval.Second, Now, d1)

        jszgcj(11222077, i2, r1, i)


    End Sub


End Class
