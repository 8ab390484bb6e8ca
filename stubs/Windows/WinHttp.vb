' Stand-in for the Windows HTTP components WinHttp.WinHttpRequest (early bound and ProgId
' WinHttp.WinHttpRequest.5.1) and Microsoft.XMLHTTP: real HTTP through System.Net, so the proxy
' comes from the http_proxy setting. The request is sent synchronously; WaitForResponse returns
' at once.
Imports System.IO
Imports System.Net
Imports System.Text

Namespace WinHttp

    <ProgId("WinHttp.WinHttpRequest.5.1")>
    Public Class WinHttpRequest
        Private method, url As String
        Private headers As New List(Of String())
        Private timeout As Integer = 30000
        Private reply As HttpWebResponse
        Private text As String = ""

        Public Sub Open(ByVal method As String, ByVal url As String, Optional ByVal async As Object = False)
            Me.method = UCase(method)
            Me.url = url
        End Sub

        ''' <summary>
        ''' resolve is ignored, and the other three are added into one timeout for the whole
        ''' request. WinHttp applies each of the four to its own phase.
        ''' </summary>
        Public Sub SetTimeouts(ByVal resolve As Integer, ByVal connect As Integer, ByVal send As Integer, ByVal receive As Integer)
            timeout = connect + send + receive
        End Sub

        Public Sub SetRequestHeader(ByVal name As String, ByVal value As String)
            headers.Add({name, value})
        End Sub

        Public Sub Send(Optional ByVal body As Object = Nothing)
            Dim req As HttpWebRequest = WebRequest.Create(url)
            req.Method = method
            req.Timeout = timeout
            req.ReadWriteTimeout = timeout
            For Each h In headers
                Select Case LCase(h(0))
                    Case "content-type" : req.ContentType = h(1)
                    Case "referer" : req.Referer = h(1)
                    Case Else : req.Headers(h(0)) = h(1)
                End Select
            Next
            If method <> "GET" Then
                Dim data = Encoding.UTF8.GetBytes(If(body Is Nothing, "", CStr(body)))
                req.ContentLength = data.Length
                Using s = req.GetRequestStream()
                    s.Write(data, 0, data.Length)
                End Using
            End If
            Try
                reply = req.GetResponse()
            Catch ex As WebException When ex.Response IsNot Nothing
                reply = ex.Response
            End Try
            Dim enc As Encoding = Encoding.UTF8
            Dim i = InStr(LCase(reply.ContentType), "charset=")
            If i > 0 Then enc = Encoding.GetEncoding(Trim(Split(Mid(reply.ContentType, i + 8), ";")(0)))
            Using r As New StreamReader(reply.GetResponseStream(), enc)
                text = r.ReadToEnd()
            End Using
        End Sub

        Public Function WaitForResponse(Optional ByVal seconds As Object = Nothing) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' An absent header gives Nothing here, whereas WinHttp raises a header-not-found error.
        ''' </summary>
        Public Function GetResponseHeader(ByVal name As String) As String
            Return reply.Headers(name)
        End Function

        Public ReadOnly Property ResponseText As String
            Get
                Return text
            End Get
        End Property
    End Class

    <ProgId("Microsoft.XMLHTTP")>
    Public Class XMLHTTP
        Inherits WinHttpRequest
    End Class

End Namespace
