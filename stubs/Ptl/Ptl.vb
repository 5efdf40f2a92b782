' Stand-in for the p.tl shortening service.
Imports System.Net

Module Ptl

    Sub Main(args As String())
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://*:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("Listening on " & args(0))

        Dim shortUrls As New Dictionary(Of String, String)
        Do
            Dim context = listener.GetContext()
            Dim longUrl = context.Request.QueryString("url")
            If Not shortUrls.ContainsKey(longUrl) Then shortUrls(longUrl) = "http://p.tl/" & (shortUrls.Count + 1)
            context.Response.Close(Text.Json.JsonSerializer.SerializeToUtf8Bytes(New With {.short_url = shortUrls(longUrl), .long_url = longUrl}), False)
        Loop
    End Sub

End Module
