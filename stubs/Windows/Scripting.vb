' Stand-ins for the Windows scripting components the program creates by ProgId:
' JRO.JetEngine (compacting the database), Scripting.FileSystemObject and WScript.Shell's Popup.
Imports System.IO
Imports System.Windows.Forms
Imports Mono.Data.Sqlite

Namespace JRO
    <ProgId("JRO.JetEngine")>
    Public Class JetEngine
        ''' <summary>Writes a compacted copy of the source database to the target.</summary>
        Public Sub CompactDatabase(ByVal source As String, ByVal target As String)
            Using db As New SqliteConnection("Data Source=" & ADODB.Connection.DataSource(source))
                db.Open()
                Using cmd As New SqliteCommand("VACUUM INTO @target", db)
                    cmd.Parameters.AddWithValue("@target", ADODB.Connection.DataSource(target))
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub
    End Class
End Namespace

Namespace Scripting
    <ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject
        Public Function FileExists(ByVal path As String) As Boolean
            Return File.Exists(Local(path))
        End Function

        ''' <summary>
        ''' File.Delete returns quietly when the file is missing, while FileSystemObject.DeleteFile
        ''' raises a file-not-found error.
        ''' </summary>
        Public Sub DeleteFile(ByVal path As String)
            File.Delete(Local(path))
        End Sub

        Public Sub MoveFile(ByVal source As String, ByVal target As String)
            File.Move(Local(source), Local(target))
        End Sub

        Private Shared Function Local(ByVal path As String) As String
            Return path.Replace("\"c, IO.Path.DirectorySeparatorChar)
        End Function
    End Class
End Namespace

Namespace WScript
    <ProgId("WScript.Shell")>
    Public Class Shell
        ''' <summary>Shows the message and closes it after the given seconds; -1 when nobody answered.</summary>
        Public Function Popup(ByVal text As String, Optional ByVal seconds As Integer = 0, Optional ByVal title As String = "") As Integer
            Using f As New Form, l As New Label, t As New Timer
                f.Text = title
                f.ClientSize = New Drawing.Size(380, 80)
                f.StartPosition = FormStartPosition.CenterScreen
                l.Text = text
                l.Dock = DockStyle.Fill
                l.TextAlign = Drawing.ContentAlignment.MiddleCenter
                f.Controls.Add(l)
                If seconds > 0 Then
                    t.Interval = seconds * 1000
                    AddHandler t.Tick, Sub() f.Close()
                    t.Start()
                End If
                f.ShowDialog()
            End Using
            ' This is always -1 here, since the box has no buttons. WScript.Shell's Popup returns
            ' the pressed button's value when the user answers.
            Return -1
        End Function
    End Class
End Namespace
