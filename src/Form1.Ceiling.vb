Imports System.CodeDom
Imports System.Net.Sockets
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox

#Region "////系统定义函数"
    Public Sub CompactDB(ByVal strDBFileName)
        ' Any failing step is skipped and the next statement still runs, so no error ever reaches
        ' the caller; only a failed compaction keeps the original file as it is.
        On Error Resume Next
        'strDBFileName 要压缩的数据库的文件名
        Dim objJe, objFSO, obj, strDBFileName2, strTempDB
        objFSO = CreateObject("Scripting.FileSystemObject")
        strDBFileName2 = strDBFileName
        strTempDB = strDBFileName & "New"
        If objFSO.FileExists(strDBFileName2) = True Then
            objJe = CreateObject("JRO.JetEngine")
            obj = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source="
            ' Jet writes a compacted copy to the name with "New" appended; the original is deleted
            ' and the copy renamed only after this call returns without an error.
            objJe.CompactDatabase(obj & strDBFileName2, obj & strTempDB)
            objJe = Nothing
            If Err.Number <> 0 Then Exit Sub
            objFSO.DeleteFile(strDBFileName2)
            objFSO.MoveFile(strTempDB, strDBFileName2)
            Debug.Print("数据库压缩完毕!")
        Else
            Debug.Print("找不到指定的数据库文件!")
        End If
        objFSO = Nothing
    End Sub
#End Region

    '计算价格
    Sub jszgcj(ByVal pmid As Long, ByRef zgcj As Long, ByRef cjxx As xx, ByRef jj As Long)
        cjxx = hqcjj(pmid, "")
        zgcj = 0
        Dim rs
        Dim npm As Long = 30
        Dim wx, you, ws, minjj As Long
        rs = CreateObject("adodb.recordset")
        ' Counts unused sales of the same product whose auction ended fewer than npm (30) days
        ' ago; Jet date subtraction yields days.
        rs.open("select count(*) as sl,avg(cjj) as avg1,max(cjj) as ma,min(cjj) as mi from cjj where cjj>1 and syzt='未使用' and spid=" & cjxx.spid & " and now-pmjssj<" & npm, conn, 1, 1)
        ws = rs("sl").value
        rs.Close()
        rs = CreateObject("adodb.recordset")
        rs.open("select count(*) as sl,avg(cjj) as avg1,max(cjj) as ma,min(cjj) as mi from cjj where cjj>1 and syzt='维修过' and spid=" & cjxx.spid & " and now-pmjssj<" & npm, conn, 1, 1)
        wx = rs("sl").value
        rs.Close()
        rs = CreateObject("adodb.recordset")
        ' Counts all recent sales of the product, unused or not, and takes their average and
        ' minimum.
        rs.open("select count(*) as sl,avg(cjj) as avg1,max(cjj) as ma,min(cjj) as mi from cjj where cjj>1 and spid=" & cjxx.spid & " and now-pmjssj<" & npm, conn, 1, 1)
        If rs("sl").value > 0 Then
            you = rs("sl").value
            minjj = rs("mi").value
            jj = rs("avg1").value
        Else
            jj = 0
        End If
        rs.Close()
        '计算二手价及历史价
        If CheckBox6.Checked = True Then
            ' The start is the midpoint of average and minimum; for example, jj=200 and minjj=100
            ' give 150, and because 150 lies between 100 and 250 it becomes 135. zgcj is Long, so
            ' each assignment rounds.
            zgcj = (jj + minjj) / 2
            If jj = minjj Then zgcj = zgcj * 0.95
            If zgcj <= 100 Then zgcj = zgcj * 0.7
            If zgcj < 79 Then zgcj = zgcj - 3
            If zgcj < 25 Then zgcj = zgcj * 0.5 - 2
            If zgcj > 100 And zgcj < 250 Then zgcj = zgcj * 0.9
            If cjxx.syzt = "使用过" Then zgcj = zgcj * 0.95
            If cjxx.syzt = "维修过" Then zgcj = zgcj * 0.9

            If InStr(cjxx.spname, "眼镜") > 0 Then zgcj = 1
            If InStr(cjxx.spname, "鞋") > 0 Then zgcj = 1
            If InStr(cjxx.spname, "纸尿裤") > 0 Then zgcj = 1
            If InStr(cjxx.spname, "炒锅") > 0 Then zgcj = 1
            If InStr(cjxx.spname, "GEAR") > 0 Then zgcj = 1
            If InStr(cjxx.spname, "手环") > 0 Then zgcj = 1
            If InStr(cjxx.spname, "洁面仪") > 0 Then zgcj = 1
            If InStr(cjxx.spname, "吸尘器") > 0 Then zgcj = 1
        End If
        '固定价
        Dim jdj As Double = 1
        If CheckBox10.Checked = True Then jdj = 0
        Dim rs0
        rs0 = CreateObject("adodb.recordset")
        rs0.open("select * from zgcj", conn, 1, 1)

        Do While Not rs0.eof
            ' Keyword rows with a value of 1 or less only ever lower jdj, so the smallest such
            ' matching factor wins.
            If InStr(LCase(cjxx.spname), LCase(rs0("gjc").value)) > 0 Then
                If jdj > rs0("zgcj").value Then jdj = rs0("zgcj").value
            End If
            If InStr(LCase(cjxx.spname), LCase(rs0("gjc").value)) > 0 Then
                If rs0("zgcj").value > 1 Then
                    ' A keyword row above 1 replaces the price and stops the scan; the price is
                    ' still multiplied by jdj at the end, for example 300 times 1 stays 300.
                    zgcj = rs0("zgcj").value
                    Exit Do
                End If
            End If
            If IsNumeric(rs0("gjc").value) = True Then
                ' A numeric gjc matching the product or auction id sets jdj outright, even above
                ' 1, and ends the scan.
                If cjxx.spid = CLng(rs0("gjc").value) Then
                    jdj = rs0("zgcj").value
                    Exit Do
                End If
                If cjxx.pmid = CLng(rs0("gjc").value) Then
                    jdj = rs0("zgcj").value
                    Exit Do
                End If
            End If
            rs0.movenext()
        Loop
        rs0.Close()
        If jdj <= 1 Then
            zgcj = zgcj * jdj
        Else
            zgcj = jdj
        End If
        '调整
        If cjxx.syzt = "使用过" And ws > 0 Then
            zgcj = zgcj * 0.8
        End If
        If cjxx.syzt = "维修过" And you > wx Then
            zgcj = zgcj * 0.7
        End If
        If InStr(cjxx.fjqd, "无耗材") > 0 Then
            zgcj = zgcj * 0.5
        End If
        If InStr(cjxx.fjqd, "耳机罩脱胶") > 0 Then
            zgcj = zgcj * 0.5
        End If
        If InStr(cjxx.fjqd, "表带可能被截过") > 0 Then
            zgcj = zgcj * 0.5
        End If
        If InStr(cjxx.fjqd, "表带磨损明显") > 0 Then
            zgcj = zgcj * 0.5
        End If
        If InStr(cjxx.bzwg, "磨损") > 0 Or InStr(cjxx.fjqd, "磨损") > 0 Then
            zgcj = zgcj * 0.8
        End If
        If InStr(cjxx.bzwg, "简易包装") > 0 Or InStr(cjxx.bzwg, "破损") > 0 Then
            zgcj = zgcj * 0.8
        End If
        If InStr(cjxx.fjqd, "略有瑕疵") > 0 Then
            zgcj = zgcj * 0.8
        End If
        If InStr(cjxx.fjqd, "磕痕") > 0 Then
            zgcj = zgcj * 0.7
        End If
        If InStr(cjxx.fjqd, "无耗材") > 0 Then
            zgcj = zgcj * 0.7
        End If
        If InStr(cjxx.bzwg, "划") > 0 Or InStr(cjxx.fjqd, "划") > 0 Then
            zgcj = zgcj * 0.7
        End If
        If cjxx.syzt = "未使用" And CheckBox7.Checked = False Then
            zgcj = 1
        End If
        If cjxx.syzt = "使用过" And CheckBox8.Checked = False Then
            zgcj = 1
        End If
        If cjxx.syzt = "维修过" And CheckBox9.Checked = False Then
            zgcj = 1
        End If

        ' A result of 0 or below becomes 1.
        If zgcj <= 0 Then zgcj = 1
        ' With more than one recent sale, the bid is capped at their average price.
        If zgcj > jj And jj > 0 And you > 1 Then zgcj = jj
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Dim cjxx As xx
        ' Every field of cjxx is assigned before it is passed ByRef, so none of them is left
        ' uninitialized.
        cjxx.pmid = 0
        cjxx.pmz = ""
        cjxx.spid = 0
        cjxx.spname = ""
        cjxx.cyzg = ""
        cjxx.dqjg = 0
        cjxx.fjqd = ""
        cjxx.jiage = 0
        cjxx.pmjssj = Now()
        cjxx.scjg = 0
        cjxx.syzt = ""
        cjxx.zdjj = 0
        cjxx.zhekou = 0
        cjxx.zt = 0
        cjxx.yuanjia = 0
        cjxx.bzwg = ""
        cjxx.pmzid = ""
        cjxx.pmlx = "拍卖"
        Dim zgcj1, jj As Long
        If TextBox1.Text <> "" Then
            ' Val turns non-numeric text into 0, which is then used as the auction id; zgcj1 and
            ' jj receive the results through ByRef.
            jszgcj(Val(Me.TextBox1.Text), zgcj1, cjxx, jj)
            Me.TextBox2.Text = zgcj1
        End If
    End Sub

End Class
