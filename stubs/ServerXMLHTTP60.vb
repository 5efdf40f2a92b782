' Stand-in for MSXML 6.0's COM class ServerXMLHTTP60.
Imports System.Net.Http

Namespace MSXML2

    Public Class ServerXMLHTTP60

        Private client As New HttpClient

        Private request As HttpRequestMessage

        Public ReadOnly Property responseText As String

        Public Sub setTimeouts(resolveTimeout As Integer, connectTimeout As Integer, sendTimeout As Integer, receiveTimeout As Integer)
            ' Sums all four into one timeout, whereas MSXML times each phase separately.
            client.Timeout = TimeSpan.FromMilliseconds(resolveTimeout + connectTimeout + sendTimeout + receiveTimeout)
        End Sub

        Public Sub open(method As String, url As String, async As Boolean)
            request = New HttpRequestMessage(New HttpMethod(method), url)
        End Sub

        Public Sub send()
            _responseText = client.Send(request).Content.ReadAsStringAsync().Result
        End Sub

    End Class

End Namespace
