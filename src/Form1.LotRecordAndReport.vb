Imports System.IO
Imports System.Text
Imports System.Collections.Specialized.StringDictionary
Imports System.Net.NetworkInformation
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Structure xx
        Dim jiage As Double '价格
        Dim dqjg As Double '当前价格
        Dim spid As Long '商品ID
        Dim pmid As Long '拍卖ID
        Dim zt As Long '自动出价状态
        Dim pmz As String '	拍卖组
        Dim pmzid As String
        Dim syzt As String '商品状态
        Dim spname As String '商品名
        Dim zdjj As Long '最低加价
        Dim zgjj As Long	'最高加价
        Dim pmjssj As Date '	拍卖结束时间
        Dim bzwg As String '是否包装完整
        Dim fjqd As String '配件清单
        Dim yuanjia As Double '原价
        Dim zhekou As Double '折扣
        Dim scjg As Double	'市场价格
        Dim cyzg As String '参与资格
        Dim pmlx As String	'拍卖类型
        Dim ssnf As Long	'实时年份
    End Structure
    ''' <summary>
    ''' Late-bound ADO connection handed to every recordset opened below; it must already be open
    ''' before the export button is clicked.
    ''' </summary>
    Private conn As Object

    Private Sub Button24_Click(sender As System.Object, e As System.EventArgs) Handles Button24.Click
        Dim i As Integer
        Dim rs1 As Object
        Dim rs2 As Object
        Dim rs3 As Object
        Dim rs4 As Object
        Dim 文字 As String
        Dim 商品ID As String
        Dim 商品状态 As String
        Dim 设置出价 As Long
        ' The report name carries today's date, so only one export per day is possible, and an
        ' existing file stops the export before any query runs.
        If System.IO.File.Exists(Application.StartupPath & "\" & Format(Now, "yyyyMMdd") & "夺宝岛商品历史价格统计表（数据不完整仅供参考）.xls") = True Then
            MsgBox("文件已存在，需要重新导出统计表需要删除今天的统计表才能导出。")
            Exit Sub
        End If
        ' The button stays disabled until the file has been written, which keeps a second export
        ' from starting.
        Button24.Enabled = False

        rs1 = CreateObject("adodb.recordset")
        ' Cursor type 1 with lock type 1 gives a keyset, read-only cursor; because lsjj and lsjjsj
        ' are part of the DISTINCT, one item and status can come back on several rows, newest
        ' first.
        rs1.Open("select distinct top 3500 spid,syzt,lsjj,lsjjsj from cjj where syzt<>'' order by lsjjsj desc", conn, 1, 1)
        文字 = "夺宝岛部分商品30天数据统计（不完全统计）" & vbCrLf
        文字 = 文字 & "商品ID" & vbTab & "商品名" & vbTab & "状态" & vbTab & "原价" & vbTab & "折扣" & vbTab & "均价" & vbTab & "最低价" & vbTab & "最高价" & vbTab & "商品数" & vbTab & "设置出价" & vbCrLf
        ' i counts only rows written to the report, so the loop ends after 3000 report lines or
        ' when rs1 runs out.
        Do While Not rs1.eof And i < 3000
            商品ID = rs1("spid").value
            商品状态 = rs1("syzt").value
            rs2 = CreateObject("adodb.recordset")
            rs2.Open("select spname from cjj where spid=" & 商品ID & " and syzt='" & Replace(商品状态, "'", "''") & "'", conn, 1, 1)
            rs3 = CreateObject("adodb.recordset")
            ' Prices of 1 or less are left out of the min, max and count; min(yuanjia) fills the
            ' original-price column.
            rs3.Open("select min(cjj),max(cjj),count(cjj),min(yuanjia) from cjj where cjj>1 and spid=" & rs1("spid").value & " and syzt='" & Replace(rs1("syzt").value, "'", "''") & "'", conn, 1, 1)
            rs4 = CreateObject("adodb.recordset")
            rs4.Open("select zgcj from zgcj where gjc='" & Replace(商品ID, "'", "''") & "'", conn, 1, 1)
            设置出价 = -1
            ' The suggested bid stays -1 when zgcj has no row; a Long holds it, so 999 for a
            ' repaired item gives 699.3 and is stored as 699.
            If Not rs4.eof Then
                设置出价 = rs4(0).value
                If 商品状态 = "使用过" Then 设置出价 = 设置出价 * 0.8
                If 商品状态 = "维修过" Then 设置出价 = 设置出价 * 0.7
            End If
            ' An aggregate query always returns one row, so a missing original price shows up as a
            ' null fourth column rather than as end of file.
            If Not rs2.eof And Not rs3.eof And Not IsDBNull(rs3(3).value) Then
                i = i + 1
                Dim 折扣 As Double
                折扣 = -1
                ' This is the lowest deal price over the lowest original price, for example
                ' 300/1000 gives 0.3; it fills the discount column and stays -1 when the original
                ' price is zero.
                If rs3(3).value > 0 Then 折扣 = FormatNumber(rs3(0).value / rs3(3).value, 2)
                文字 = 文字 & rs1("spid").value & vbTab
                文字 = 文字 & Replace(rs2("spname").value, vbCrLf, "") & vbTab
                文字 = 文字 & rs1("syzt").value & vbTab
                文字 = 文字 & rs3(3).value & vbTab
                文字 = 文字 & 折扣 & "+" & vbTab
                文字 = 文字 & rs1("lsjj").value & vbTab
                文字 = 文字 & rs3(0).value & vbTab
                文字 = 文字 & rs3(1).value & vbTab
                文字 = 文字 & rs3(2).value & vbTab
                文字 = 文字 & 设置出价 & vbTab & vbCrLf
            End If
            rs2.Close()
            rs3.Close()
            rs4.Close()
            rs1.movenext()
        Loop
        rs1.Close()
        ' The tab-separated text is written in the system ANSI code page under an .xls name, so a
        ' spreadsheet program can open it.
        File.WriteAllText(Application.StartupPath & "\" & Format(Now, "yyyyMMdd") & "夺宝岛商品历史价格统计表（数据不完整仅供参考）.xls", 文字, System.Text.Encoding.Default)
        Button24.Enabled = True
    End Sub

    ''' <summary>
    ''' The first column text of the selected row is used as the auction path; with nothing
    ''' selected, the site root opens.
    ''' </summary>
    Private Sub Button17_Click(sender As System.Object, e As System.EventArgs) Handles Button17.Click
        If ListView3.SelectedItems.Count > 0 Then
            openurl("http://paimai.jd.com/" & ListView3.SelectedItems(0).Text)
        Else
            openurl("http://paimai.jd.com/")
        End If
    End Sub
End Class
