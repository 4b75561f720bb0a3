Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Xunit

Public Class SendTests

    ''' <summary>
    ''' Port 0 lets the system choose a free port, which is read back and then released for the
    ''' server to bind.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Dim objProbe As New TcpListener(IPAddress.Loopback, 0)
        objProbe.Start()
        FreePort = CType(objProbe.LocalEndpoint, IPEndPoint).Port
        objProbe.Stop()
    End Function

    Private Shared Function Response() As xResponseEMR
        Dim objResponse As New xResponseEMR
        objResponse.eGetPatient.eInstance.vString = "sent"
        Return objResponse
    End Function

    <Fact>
    Public Sub SendXMLPostsToTheServerAgainAndAgain()
        Dim strUrl As String = "http://127.0.0.1:" & FreePort() & "/"
        ' Runs the stub server under mono from the test output folder and passes the URL as its
        ' listening prefix.
        Dim objStart As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "EmrServer.exe") & """ " & strUrl)
        objStart.UseShellExecute = False
        ' Standard output is redirected because the server prints one line at start and one line
        ' for each request, and the test reads them in step.
        objStart.RedirectStandardOutput = True
        Using objServer As Process = Process.Start(objStart)
            Try
                ' Waiting for the "Listening" line keeps the first send from racing the server's
                ' start.
                Assert.StartsWith("Listening", objServer.StandardOutput.ReadLine())
                For intSend As Integer = 1 To 3
                    ' SendXML returns the HTTP status code as text.
                    Assert.Equal("200", Response().SendXML(strUrl))
                    Dim strReceived As String = objServer.StandardOutput.ReadLine()
                    ' The server's line shows the method, the content type and the body it
                    ' received.
                    Assert.StartsWith("Received POST text/xml, answered 200", strReceived)
                    Assert.Contains("<EMR:Instance>sent</EMR:Instance>", strReceived)
                Next
            Finally
                ' Killing the server in Finally keeps it from outliving a failed assertion.
                objServer.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub SendXMLReportsNoServerAndNoUrl()
        ' Nothing listens on a freshly freed port, so the connection fails with this message.
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Function() Response().SendXML("http://127.0.0.1:" & FreePort() & "/"))
        Assert.Equal("Not connected to Internet / Server is down", ex.Message)

        ' An empty URL is rejected with its own message.
        ex = Assert.ThrowsAny(Of Exception)(Function() Response().SendXML(""))
        Assert.Equal("URL not supplied", ex.Message)
    End Sub

    <Fact>
    Public Sub SendXMLReportsAnErrorStatusInItsOwnWords()
        Dim strUrl As String = "http://127.0.0.1:" & FreePort() & "/"
        Dim objListener As New HttpListener
        objListener.Prefixes.Add(strUrl)
        objListener.Start()
        Dim strBody As String = Nothing
        ' A one-shot listener thread answers a single request with 500 and keeps the body.
        Dim objAnswer As New Threading.Thread(
            Sub()
                Dim objContext As HttpListenerContext = objListener.GetContext()
                ' The body is decoded as UTF-8 whatever charset the request declares, so the final
                ' assertion holds only if the bytes sent were UTF-8.
                strBody = New StreamReader(objContext.Request.InputStream, Text.Encoding.UTF8).ReadToEnd()
                objContext.Response.StatusCode = 500
                objContext.Response.Close()
            End Sub)
        objAnswer.Start()
        Try
            Dim objResponse As xResponseEMR = Response()
            objResponse.eGetPatient.eInstance.vString = "Müller Жук"
            Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Function() objResponse.SendXML(strUrl))
            Assert.Equal("Some error occurred at the web server", ex.Message)
        Finally
            ' The join is bounded at ten seconds so that a request that never arrives cannot hang
            ' the test.
            objAnswer.Join(10000)
            objListener.Close()
        End Try
        ' The body is the XML in UTF-8, with every character kept.
        Assert.Contains("<EMR:Instance>Müller Жук</EMR:Instance>", strBody)
    End Sub

End Class
