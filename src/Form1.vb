Imports System.Threading
Imports System.Web.HttpUtility
Imports System.IO.Compression

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fetches the auction server's clock and sends form posts for the window, with Timer1 as the
    ''' timer those network calls must pause. GetJDTime reads the server's Date response header,
    ''' GMT_Trans reorders it into a year-month-day string, and the result is parsed and shifted to
    ''' local time. xmlpost sends URL-encoded form data with an optional cookie and returns the
    ''' response body through its ByRef argument. Both network calls switch Timer1 off while waiting
    ''' for the reply and then put it back as it was. On closing, settings are saved before the
    ''' process ends.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CheckBox9 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents CheckBox10 As System.Windows.Forms.CheckBox
    Friend WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Button22 As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader69 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Button23 As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader70 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Button24 As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader71 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader88 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader89 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Button17 As System.Windows.Forms.Button


    ''' <summary>
    ''' The request is opened asynchronously but waited on straight away, so the caller still blocks
    ''' until the headers arrive.
    ''' </summary>
    Function GetJDTime()
        Dim xmlhttp As New WinHttp.WinHttpRequest
        '实例化xmlhttp

        xmlhttp.Open("get", "http://paimai.jd.com/", True)
        xmlhttp.Send()
        With Timer1
            ' The timer's previous state is saved so that waiting never switches on a timer that
            ' was off.
            Dim ts As Boolean = .Enabled
            .Enabled = False
            xmlhttp.WaitForResponse() ’停止线程，等待返回
            .Enabled = ts
        End With

        ' Adds a fixed 28800 seconds, which is eight hours, instead of using the machine's own
        ' time zone.
        Return CDate(GMT_Trans(xmlhttp.GetResponseHeader("Date"))).AddSeconds(28800) '加上时区
    End Function
    Function GMT_Trans(ByVal s_time) '格林尼治转换
        Dim time1 As String, datestr As String, datearr()
        ' For a header such as "Day, DD Mon YYYY HH:MM:SS GMT", this keeps the text between the
        ' comma and "GMT", which is "DD Mon YYYY HH:MM:SS".
        time1 = Mid(s_time, InStr(1, s_time, ",") + 1, InStr(1, s_time, "GMT") - InStr(1, s_time, ",") - 1) '初步去除日期中的星期
        time1 = Trim(time1) '去除开头空格
        ' The split yields day, month name, year and time at indexes 0 to 3, and a shorter string
        ' fails here with an index error.
        datearr = Split(time1, " ", -1, CompareMethod.Text)
        datestr = datearr(1)
        Select Case datestr
            Case "Jan"
                datestr = "01"
            Case "Feb"
                datestr = "02"
            Case "Mar"
                datestr = "03"
            Case "Apr"
                datestr = "04"
            Case "May"
                datestr = "05"
            Case "Jun"
                datestr = "06"
            Case "Jul"
                datestr = "07"
            Case "Aug"
                datestr = "08"
            Case "Sep"
                datestr = "09"
            Case "Oct"
                datestr = "10"
            Case "Nov"
                datestr = "11"
            Case "Dec"
                datestr = "12"
            ' An unrecognised month name quietly becomes January rather than raising an error.
            Case Else
                datestr = "01"
        End Select
        ' Builds "YYYY-MM-DD HH:MM:SS" so that CDate can parse it the same way under any culture.
        GMT_Trans = datearr(2) & "-" & datestr & "-" & datearr(0) & " " & datearr(3)
    End Function
    Private Sub xmlpost(ByVal url As String, ByVal data As String, ByRef sc As String, ByVal cookie As String)
        ' If any step fails, execution simply continues, and sc keeps whatever value it held
        ' before.
        On Error Resume Next
        Dim xmlhttp As New WinHttp.WinHttpRequest
        '实例化
        xmlhttp.Open("post", url, True)
        ' Sets the resolve, connect, send and receive limits in milliseconds, so a slow server is
        ' abandoned within a few seconds.
        xmlhttp.SetTimeouts(1500, 1500, 3000, 3000)
        xmlhttp.SetRequestHeader("Content-Type", "application/x-www-form-urlencoded")
        ' An empty cookie means no Cookie header is sent.
        If cookie <> "" Then
            xmlhttp.SetRequestHeader("Cookie", cookie)
        End If

        xmlhttp.Send(data)
        With Timer1
            Dim ts As Boolean = .Enabled
            .Enabled = False
            xmlhttp.WaitForResponse() ’停止线程，等待返回
            .Enabled = ts
        End With
        sc = xmlhttp.ResponseText '返回数据
    End Sub



    ''' <summary>
    ''' Returns e when d is DBNull, and otherwise returns d unchanged.
    ''' </summary>
    Function checkdbnull(ByVal d, ByVal e)
        If IsDBNull(d) Then
            Return e
        Else
            Return d
        End If
    End Function


    '保存设置
    ''' <summary>
    ''' Writes 设置.ini in the line order Form1_Load reads it back; only the save button tells the
    ''' user.
    ''' </summary>
    Sub savesz(ByVal tishi As Boolean)
        Dim s As String
        s = "扫描计算出价=" & CheckBox1.Checked & vbCrLf
        s = s & "最后几秒出价=" & CheckBox3.Checked & vbCrLf
        s = s & "提前出价=" & CheckBox2.Checked & vbCrLf
        s = s & "自动出价=" & CheckBox4.Checked & vbCrLf
        s = s & "每秒出价数=" & ComboBox2.SelectedIndex + 1 & vbCrLf
        s = s & "扫描位置=" & p_id & vbCrLf
        s = s & "计算二手价=" & CheckBox6.Checked & vbCrLf
        s = s & "计算未使用=" & CheckBox7.Checked & vbCrLf
        s = s & "计算使用过=" & CheckBox8.Checked & vbCrLf
        s = s & "计算维修过=" & CheckBox9.Checked & vbCrLf
        s = s & "固定出价=" & CheckBox10.Checked
        System.IO.File.WriteAllText(Application.StartupPath & "\设置.ini", s, System.Text.Encoding.Default)
        If tishi Then MsgBox("设置已保存。")
    End Sub

    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Settings are saved before End, because End stops the process immediately.
        savesz(False)

        End
    End Sub

End Class
