Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One program start for a test: a fresh site stand-in on the run's loopback port (http_proxy
''' points there), fresh dbd.mdb, 设置.ini and cookie files beside the program, and Form1 shown as
''' the program shows it. Modal boxes are closed at once and their texts kept in Boxes.
''' </summary>
Public Class Harness
    Implements IDisposable

    Shared ReadOnly Port As Integer = FreePort()
    Shared ReadOnly Dir As String = Application.StartupPath
    Shared ReadOnly Repo As String = Path.GetFullPath(Path.Combine(New Uri(GetType(Harness).Assembly.CodeBase).LocalPath, "..", "..", "..", "..", ".."))
    Public Site As Site
    Public TimerStarted As Boolean
    Public F As Form1
    Public ReadOnly Boxes As New List(Of String)
    Private ReadOnly closer As New Timer With {.Interval = 50}

    Public Sub New(Optional ByVal bidLimit As Integer = 100, Optional ByVal prepare As Action(Of Site) = Nothing, Optional ByVal sql As String() = Nothing)
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & Port)
        Site = New Site(Path.Combine(Repo, "stubs", "Site", "site.txt"), bidLimit)
        If prepare IsNot Nothing Then prepare(Site)
        Site.Start(Port)
        File.Copy(Path.Combine(Repo, "src", "dbd.mdb"), Path.Combine(Dir, "dbd.mdb"), True)
        File.Copy(Path.Combine(Repo, "src", "设置.ini"), Path.Combine(Dir, "设置.ini"), True)
        For n = 1 To 5
            File.Delete(Path.Combine(Dir, "cookie" & n & ".txt"))
        Next
        File.Copy(Path.Combine(Repo, "stubs", "Site", "cookie1.txt"), Path.Combine(Dir, "cookie1.txt"))
        For Each s In If(sql, {})
            Db(s)
        Next
        AddHandler closer.Tick, AddressOf CloseBoxes
        closer.Start()
        F = New Form1
        F.Show()
        ' The tests tick Timer1 themselves.
        TimerStarted = F.Timer1.Enabled
        F.Timer1.Enabled = False
    End Sub

    Private Sub CloseBoxes()
        For Each box In Application.OpenForms.Cast(Of Form).Where(Function(x) Not TypeOf x Is Form1).ToList()
            Boxes.Add(String.Join("|", box.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) CStr(x.GetValue(box)))) & "|" & box.Text & "|" & String.Join("|", box.Controls.Cast(Of Control).Select(Function(c) c.Text)))
            box.Close()
        Next
    End Sub

    ''' <summary>Runs one of Form1's private handlers, as its control's event does.</summary>
    Public Sub Run(ByVal handler As String)
        GetType(Form1).GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(F, {F, EventArgs.Empty})
    End Sub

    ''' <summary>Adds a lot to the watch list with a ceiling, as the user does with Button2.</summary>
    Public Sub Watch(ByVal pmid As String, ByVal ceiling As String)
        F.TextBox1.Text = pmid
        F.TextBox2.Text = ceiling
        Run("Button2_Click")
    End Sub

    Public Function Field(ByVal name As String) As Object
        Return GetType(Form1).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(F)
    End Function

    ''' <summary>Runs SQL on the program's database file, or reads the first value it gives.</summary>
    Public Function Db(ByVal sql As String) As Object
        Dim c As New ADODB.Connection
        c.Open("Data Source=" & Path.Combine(Dir, "dbd.mdb"))
        Dim rs = c.Execute(sql)
        Db = If(rs.EOF, Nothing, rs(0).Value)
        c.Close()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        closer.Stop()
        F.Timer1.Enabled = False
        F.Hide()
        Site.Stop()
        For Each name In Directory.GetFiles(Dir).Where(Function(x) x.EndsWith(".xls") Or x.Contains(".mdb") Or x.EndsWith(".ini") Or Path.GetFileName(x).StartsWith("cookie"))
            File.Delete(name)
        Next
    End Sub

    Private Shared Function FreePort() As Integer
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
    End Function
End Class
