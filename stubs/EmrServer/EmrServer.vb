' Stand-in for the EMR service that receives the responses: an HttpListener on the prefix given
' as the argument (a 127.0.0.1 address, e.g. http://127.0.0.1:8085/). It reads each POSTed body,
' answers 200 when it is well-formed XML and 500 otherwise, and prints what it received.
Imports System.IO
Imports System.Net
Imports System.Xml

Module EmrServer

    Sub Main(ByVal args() As String)
        Dim objListener As New HttpListener
        objListener.Prefixes.Add(args(0))
        objListener.Start()
        Console.WriteLine("Listening on " & args(0))

        Do
            Dim objContext As HttpListenerContext = objListener.GetContext()
            Dim strBody As String
            Using objReader As New StreamReader(objContext.Request.InputStream, objContext.Request.ContentEncoding)
                strBody = objReader.ReadToEnd()
            End Using

            Try
                Dim objDOM As New XmlDocument
                objDOM.LoadXml(strBody)
                objContext.Response.StatusCode = 200
            Catch ex As XmlException
                objContext.Response.StatusCode = 500
            End Try
            Console.WriteLine("Received " & objContext.Request.HttpMethod & " " & objContext.Request.ContentType & ", answered " & objContext.Response.StatusCode & ": " & strBody)
            objContext.Response.Close()
        Loop
    End Sub

End Module
