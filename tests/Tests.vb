' Runs the built App as a child process and checks its captured output: one argument must bring
' the argument prompt, and two must print the long_url field the Ptl stub returns.
Imports Microsoft.VisualStudio.TestTools.UnitTesting

<TestClass>
Public Class Tests

    Private Function RunApp(ParamArray arguments As String()) As String
        Dim info As New ProcessStartInfo("./App", arguments) With {.RedirectStandardInput = True, .RedirectStandardOutput = True}
        ' Routes the App's HTTP traffic through port 8081, where the second test starts the Ptl
        ' stub.
        info.Environment("http_proxy") = "http://127.0.0.1:8081"
        Dim app = Process.Start(info)
        app.StandardInput.Close()
        Return app.StandardOutput.ReadToEnd()
    End Function

    <TestMethod>
    Public Sub WrongArgumentCountAsksForArguments()
        Assert.Contains("引数を指定して下さい", RunApp("KEY"))
    End Sub

    <TestMethod>
    Public Sub ShortensAddressAndPrintsEveryField()
        Dim ptl = Process.Start(New ProcessStartInfo("./Ptl", "8081") With {.RedirectStandardOutput = True})
        ' Waits for the stub's listening line, so the listener is up before the App sends its
        ' request.
        ptl.StandardOutput.ReadLine()
        Dim output = RunApp("KEY", "http://example.com/?a=1&b=2")
        ptl.Kill()
        Assert.Contains("long_url : http://example.com/?a=1&b=2", output)
    End Sub

End Class
