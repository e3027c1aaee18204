' Stand-in for Chilkat.Http, HttpRequest and HttpResponse: form posts over System.Net.
Imports System.Collections.Generic
Imports System.Net

Namespace Chilkat
    Public Class Http
        Implements IDisposable

        ''' <summary>
        ''' HeartbeatMs is never read here, whereas Chilkat uses it to fire periodic progress
        ''' callbacks during a request.
        ''' </summary>
        Public Property HeartbeatMs As Integer
        ''' <summary>Seconds.</summary>
        Public Property ConnectTimeout As Integer = 30
        ''' <summary>Seconds.</summary>
        Public Property ReadTimeout As Integer = 30

        ''' <summary>The product's unlock code is not known here: nothing is unlocked and no member depends on it.</summary>
        Public Function UnlockComponent(ByVal unlockCode As String) As Boolean
            Return False
        End Function

        ''' <summary>Sends the request to host:port; Nothing when no answer comes.</summary>
        Public Function SynchronousRequest(ByVal domain As String, ByVal port As Integer, ByVal ssl As Boolean, ByVal request As HttpRequest) As HttpResponse
            Dim web As HttpWebRequest = CType(WebRequest.Create(String.Format("{0}://{1}:{2}{3}", If(ssl, "https", "http"), domain, port, request.Path)), HttpWebRequest)
            web.Method = request.Method
            ' ConnectTimeout bounds the whole wait for the response here, through
            ' HttpWebRequest.Timeout, not just the connection phase as in Chilkat.
            web.Timeout = ConnectTimeout * 1000
            web.ReadWriteTimeout = ReadTimeout * 1000
            Try
                If request.Method = "POST" Then
                    Dim body As Byte() = Encoding.UTF8.GetBytes(request.FormBody())
                    web.ContentType = "application/x-www-form-urlencoded"
                    Using stream As Stream = web.GetRequestStream()
                        stream.Write(body, 0, body.Length)
                    End Using
                End If
                Return New HttpResponse(CType(web.GetResponse(), HttpWebResponse))
            Catch ex As WebException When ex.Response IsNot Nothing
                Return New HttpResponse(CType(ex.Response, HttpWebResponse))
            Catch ex As WebException
                Return Nothing
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class HttpRequest
        Implements IDisposable

        Public Property Path As String = "/"
        Friend Property Method As String = "GET"
        Private ReadOnly params As New List(Of KeyValuePair(Of String, String))

        Public Sub UsePost()
            Method = "POST"
        End Sub

        Public Sub AddParam(ByVal name As String, ByVal value As String)
            params.Add(New KeyValuePair(Of String, String)(name, value))
        End Sub

        Friend Function FormBody() As String
            Dim pairs As New List(Of String)
            For Each param In params
                pairs.Add(Uri.EscapeDataString(param.Key) & "=" & Uri.EscapeDataString(param.Value))
            Next
            Return String.Join("&", pairs)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class HttpResponse
        Implements IDisposable

        Public ReadOnly Property BodyStr As String

        Friend Sub New(ByVal response As HttpWebResponse)
            Using reader As New StreamReader(response.GetResponseStream(), Encoding.UTF8)
                BodyStr = reader.ReadToEnd()
            End Using
            response.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
