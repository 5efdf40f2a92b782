' Takes an API key and a target URL from the command line and sends them in a blocking GET to a
' web API. It prints the raw reply, parses it as JSON, and prints its short_url field and each
' top-level property.
Imports System.Web
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Module Module1

    Sub Main()

        Dim o_xmlhttp As New MSXML2.ServerXMLHTTP60

        ' Each timeout is in milliseconds, so 60000 gives one minute for each of resolve, connect,
        ' send and receive.
        Dim ms, mo, mr, ma As Integer
        ms = 60000
        mo = 60000
        mr = 60000
        ma = 60000
        'タイムアウト処理
        'さんざんハマったスクリプトタイムアウト…
        'http://msdn.microsoft.com/library/cc817723.aspx
        o_xmlhttp.setTimeouts(ms, mo, mr, ma)

        Dim strOUT As String
        Dim strURL As String = "http://p.tl/api/api_simple.php"
        Dim argarr As String() = Environment.GetCommandLineArgs

        ' Index 0 holds the program path, so 3 means exactly two user arguments: the key and the
        ' URL.
        If argarr.Length <> 3 Then
            Console.WriteLine("引数を指定して下さい")
        Else
            strURL = strURL & "?key=" & argarr(1)

            strOUT = argarr(2)
            ' Encoding stops characters such as & or ? in the target from splitting the query
            ' string.
            strOUT = System.Web.HttpUtility.UrlEncode(strOUT)

            strURL = strURL & "&url=" & strOUT

            ' False makes send block until the reply arrives or a timeout fires.
            o_xmlhttp.open("GET", strURL, False)

            o_xmlhttp.send()

            Console.WriteLine(o_xmlhttp.responseText())

            Dim o_object As Object
            ' Late binding lets the parsed JObject be indexed by name and looped over as JProperty
            ' items.
            o_object = JsonConvert.DeserializeObject(o_xmlhttp.responseText)

            Console.WriteLine(o_object("short_url"))

            For Each x As JProperty In o_object
                Console.WriteLine(x.Name & " : " & x.Value.ToString())
            Next

            Console.ReadLine()
        End If

    End Sub

End Module
