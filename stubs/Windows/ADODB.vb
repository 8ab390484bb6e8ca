' Stand-in for ADO over Jet (ProgIds ADODB.Connection and ADODB.Recordset): the database file
' keeps its name, but it is an SQLite file read through Mono.Data.Sqlite. The Jet SQL the program
' writes is turned into SQLite's dialect before it runs; dates are stored as Julian day numbers,
' so Jet's day arithmetic such as now-pmjssj<30 keeps its meaning.
Imports System.Data
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace ADODB

    <ProgId("ADODB.Connection")>
    Public Class Connection
        Public ConnectionString As String = ""
        Friend db As SqliteConnection

        ''' <summary>
        ''' Only Data Source is taken from the string here. Provider and every other key are
        ''' ignored, whereas ADO uses Provider to choose the engine.
        ''' </summary>
        Public Sub Open(Optional ByVal cs As String = "")
            If cs <> "" Then ConnectionString = cs
            db = New SqliteConnection("Data Source=" & DataSource(ConnectionString) & ";DateTimeFormat=JulianDay")
            db.Open()
        End Sub

        Public ReadOnly Property State As Integer
            Get
                If db IsNot Nothing AndAlso db.State = ConnectionState.Open Then Return 1
                Return 0
            End Get
        End Property

        Public Sub Close()
            db.Close()
        End Sub

        Public Function Execute(ByVal sql As String) As Recordset
            Dim rs As New Recordset
            rs.Open(sql, Me)
            Return rs
        End Function

        ''' <summary>The file named by "Data Source=" in a Jet connection string, as a local path.</summary>
        Friend Shared Function DataSource(ByVal cs As String) As String
            Dim m = Regex.Match(cs, "Data Source=([^;]+)", RegexOptions.IgnoreCase)
            Return m.Groups(1).Value.Trim().Replace("\"c, IO.Path.DirectorySeparatorChar)
        End Function

        ''' <summary>Rewrites Jet SQL as SQLite SQL, leaving the quoted strings as they are.</summary>
        Friend Shared Function ToSqlite(ByVal sql As String) As String
            Dim parts = Regex.Split(sql, "('(?:[^']|'')*')")
            For i = 0 To parts.Length - 1 Step 2
                Dim s = parts(i)
                s = Regex.Replace(s, "#([^#]+)#", Function(m) "julianday('" & Date.Parse(m.Groups(1).Value, CultureInfo.CurrentCulture).ToString("yyyy-MM-dd HH:mm:ss") & "')")
                s = Regex.Replace(s, "\bnow\b(?!\s*\()", "julianday('now','localtime')", RegexOptions.IgnoreCase)
                s = Regex.Replace(s, "\bisnull\s*\(([^()]*)\)", "(($1) IS NULL)", RegexOptions.IgnoreCase)
                s = Regex.Replace(s, "\bdelete\s+\*\s+from\b", "DELETE FROM", RegexOptions.IgnoreCase)
                s = Regex.Replace(s, "\b(\d+(?:\.\d+)?)(and|or)\b", "$1 $2", RegexOptions.IgnoreCase)
                parts(i) = s
            Next
            sql = String.Join("", parts)
            Dim top = Regex.Match(sql, "^(\s*select\s+(?:distinct\s+)?)top\s+(\d+)\s", RegexOptions.IgnoreCase)
            If top.Success Then sql = top.Groups(1).Value & sql.Substring(top.Length) & " LIMIT " & top.Groups(2).Value
            Return sql
        End Function
    End Class

    <ProgId("ADODB.Recordset")>
    Public Class Recordset
        Private conn As Connection
        Private table As String
        Private names As New List(Of String), types As New List(Of String)
        Private rows As New List(Of Object()), rowids As New List(Of Object)
        Private changed As New HashSet(Of Integer)
        Private pos As Integer
        Public State As Integer

        ''' <summary>
        ''' Runs the statement; a query's rows are read at once. For "select * from table" the rowid
        ''' is read too, so AddNew, Update and Delete can write the row back.
        ''' </summary>
        Public Sub Open(ByVal sql As String, ByVal activeConnection As Object, Optional ByVal cursorType As Object = 0, Optional ByVal lockType As Object = 1)
            ' cursorType and lockType are ignored here, so every recordset can be edited and
            ' RecordCount always gives the row count. In ADO, the default forward-only, read-only
            ' cursor rejects AddNew and Update and reports a RecordCount of -1.
            conn = activeConnection
            Close()
            sql = Connection.ToSqlite(sql)
            Dim m = Regex.Match(sql, "^\s*select\s+\*\s+from\s+(\w+)", RegexOptions.IgnoreCase)
            If m.Success Then
                table = m.Groups(1).Value
                sql = "SELECT rowid AS rowid__, " & sql.Substring(sql.IndexOf("*"c))
            End If
            Using cmd As New SqliteCommand(sql, conn.db)
                If Not Regex.IsMatch(sql, "^\s*select\b", RegexOptions.IgnoreCase) Then
                    cmd.ExecuteNonQuery()
                    Exit Sub
                End If
                Using r = cmd.ExecuteReader()
                    Dim first = If(table Is Nothing, 0, 1)
                    For i = first To r.FieldCount - 1
                        names.Add(r.GetName(i))
                        types.Add(UCase(r.GetDataTypeName(i)))
                    Next
                    Do While r.Read()
                        Dim row(names.Count - 1) As Object
                        For i = 0 To row.Length - 1
                            row(i) = r.GetValue(i + first)
                        Next
                        rows.Add(row)
                        rowids.Add(If(first = 1, r.GetValue(0), Nothing))
                    Loop
                End Using
            End Using
            State = 1
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                Return pos >= rows.Count
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                Return rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Moving past the end only raises pos here, whereas ADO raises an error when MoveNext is
        ''' called with EOF already true.
        ''' </summary>
        Public Sub MoveNext()
            pos += 1
        End Sub

        Public Sub AddNew()
            Dim row(names.Count - 1) As Object
            For i = 0 To row.Length - 1
                row(i) = DBNull.Value
            Next
            rows.Add(row)
            rowids.Add(Nothing)
            pos = rows.Count - 1
            changed.Clear()
        End Sub

        ''' <summary>Writes the changed fields of the current row, as parameters.</summary>
        Public Sub Update()
            If EOF Or changed.Count = 0 Then Exit Sub
            Using cmd As New SqliteCommand("", conn.db)
                Dim cols As New List(Of String)
                For Each i In changed
                    cmd.Parameters.AddWithValue("@p" & i, rows(pos)(i))
                    cols.Add(i)
                Next
                If rowids(pos) Is Nothing Then
                    cmd.CommandText = "INSERT INTO " & table & " (" & String.Join(",", cols.ConvertAll(Function(i) names(i))) & ") VALUES (" & String.Join(",", cols.ConvertAll(Function(i) "@p" & i)) & ")"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "SELECT last_insert_rowid()"
                    rowids(pos) = cmd.ExecuteScalar()
                Else
                    cmd.CommandText = "UPDATE " & table & " SET " & String.Join(",", cols.ConvertAll(Function(i) names(i) & "=@p" & i)) & " WHERE rowid=@id"
                    cmd.Parameters.AddWithValue("@id", rowids(pos))
                    cmd.ExecuteNonQuery()
                End If
            End Using
            changed.Clear()
        End Sub

        ''' <summary>
        ''' The row leaves the list at once, so pos then names the following row and a MoveNext
        ''' passes over it. ADO keeps the deleted record current until the cursor moves.
        ''' </summary>
        Public Sub Delete()
            Using cmd As New SqliteCommand("DELETE FROM " & table & " WHERE rowid=@id", conn.db)
                cmd.Parameters.AddWithValue("@id", rowids(pos))
                cmd.ExecuteNonQuery()
            End Using
            rows.RemoveAt(pos)
            rowids.RemoveAt(pos)
            changed.Clear()
        End Sub

        Public Sub Close()
            table = Nothing
            names.Clear() : types.Clear() : rows.Clear() : rowids.Clear() : changed.Clear()
            pos = 0
            State = 0
        End Sub

        ''' <summary>The field by name or ordinal: rs("x").Value, rs!x, rs(0); rs("x") = v sets its value.</summary>
        Default Public Property Item(ByVal index As Object) As Object
            Get
                Return New Field(Me, Ordinal(index))
            End Get
            Set(ByVal value As Object)
                SetValue(Ordinal(index), value)
            End Set
        End Property

        Private Function Ordinal(ByVal index As Object) As Integer
            If TypeOf index Is String Then
                Dim i = names.FindIndex(Function(n) String.Equals(n, index, StringComparison.OrdinalIgnoreCase))
                If i < 0 Then Throw New IndexOutOfRangeException("Item cannot be found: " & index)
                Return i
            End If
            Return CInt(index)
        End Function

        Friend Function GetValue(ByVal i As Integer) As Object
            Return rows(pos)(i)
        End Function

        ''' <summary>Stores the value as the column's type: text for a date column becomes a date.</summary>
        Friend Sub SetValue(ByVal i As Integer, ByVal value As Object)
            If value Is Nothing Then value = DBNull.Value
            If types(i).Contains("DATE") And TypeOf value Is String Then value = CDate(value)
            rows(pos)(i) = value
            changed.Add(i)
        End Sub
    End Class

    Public Class Field
        Private ReadOnly rs As Recordset, i As Integer

        Friend Sub New(ByVal rs As Recordset, ByVal i As Integer)
            Me.rs = rs
            Me.i = i
        End Sub

        Public Property Value As Object
            Get
                Return rs.GetValue(i)
            End Get
            Set(ByVal v As Object)
                rs.SetValue(i, v)
            End Set
        End Property
    End Class

End Namespace
