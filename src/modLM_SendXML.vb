' Posts an XML document's markup to a URL over HTTP and turns the server's reply into either a
' normal return or an exception. SendXMLToURL rejects a blank URL, then asks WinINet whether the
' host is reachable. Only after that does it build a POST with optional credentials, write the
' UTF-8 body and read the status. Every failure leaves by throwing, so callers must catch to learn
' why a send failed.
Imports System.Net
Imports System.IO
Imports System.Xml
Imports System.Windows.Forms
Imports System.Text.ASCIIEncoding
Module modLM_SendXML
    
    Private Declare Function InternetCheckConnection Lib "wininet.dll" Alias "InternetCheckConnectionA" (ByVal lpszUrl As String, ByVal dwFlags As Integer, ByVal dwReserved As Integer) As Integer
    ''' <summary>
    ''' Passed to InternetCheckConnection so it attempts a real connection to the URL's host.
    ''' </summary>
    Const FLAG_ICC_FORCE_CONNECTION As Short = &H1S
    ''' <summary>
    ''' Returns only when the server answers 200. Credentials are attached only when both
    ''' strLoginName and strPswd are non-empty.
    ''' </summary>
    Public Function SendXMLToURL(ByVal errSrc As String, ByRef xmlDOM As System.Xml.XmlDocument, ByVal strUrl As String, Optional ByVal strLoginName As String = "", Optional ByVal strPswd As String = "") As String
        If strUrl.Trim.Length = 0 Then
            Throw New Exception("URL not supplied")
        End If
        ' Lets the Windows Forms message loop process pending events before the blocking
        ' connection check and request.
        Application.DoEvents()
        Dim intReturn As Integer
        Dim bCheck As Boolean

        ' Checks the connection to the server
        intReturn = InternetCheckConnection(strUrl, FLAG_ICC_FORCE_CONNECTION, 0)
        ' A nonzero result means success, so zero stops the send before any request is built.
        bCheck = (intReturn <> 0)
        If bCheck = False Then
            Throw New Exception("Not connected to Internet / Server is down")
        Else
            Dim theResponse As System.Net.HttpWebResponse
            Try
                Dim theRequest As HttpWebRequest = WebRequest.Create(strUrl)
                If strLoginName.Length > 0 And strPswd.Length > 0 Then
                    theRequest.Credentials = New NetworkCredential(strLoginName, strPswd)
                End If
                theRequest.Method = "POST"
                Dim strMessage As String
                strMessage = xmlDOM.InnerXml
                ' Encode the parameters as form data:
                ' UTF-8 keeps every character of the XML; the length is that of the bytes.
                Dim encoding As New System.Text.UTF8Encoding
                Dim formData As Byte() = encoding.GetBytes(strMessage)
                theRequest.ContentType = "text/xml"
                ' This must be set before GetRequestStream. For example, a body of "é" is one
                ' character but two UTF-8 bytes, so ContentLength is 2.
                theRequest.ContentLength = formData.Length
                ' Write the form values into the request message:
                Dim newStream As Stream = theRequest.GetRequestStream()
                newStream.Write(formData, 0, formData.Length)
                newStream.Close()
                ' Get the response; an error status comes as a WebException that carries it.
                Try
                    theResponse = theRequest.GetResponse()
                Catch webEx As WebException When webEx.Response IsNot Nothing
                    theResponse = webEx.Response
                End Try
                ' For 404, 405 and 407 the exception carries the server's own status description.
                ' For 500 and any unmatched status it carries a fixed message.
                Select Case theResponse.StatusCode
                    Case System.Net.HttpStatusCode.OK
                        Return HttpStatusCode.OK
                    Case HttpStatusCode.NotFound
                        Throw New Exception(theResponse.StatusDescription)
                    Case HttpStatusCode.MethodNotAllowed
                        Throw New Exception(theResponse.StatusDescription)
                    Case HttpStatusCode.ProxyAuthenticationRequired
                        Throw New Exception(theResponse.StatusDescription)
                    Case HttpStatusCode.InternalServerError
                        Throw New Exception("Some error occurred at the web server")
                    Case 12007
                        Throw New Exception("Server could not be contacted")
                    Case 12029
                        Throw New Exception("User might not be connected to Internet/LAN")
                    Case Else
                        Throw New Exception("XML could not be sent. Please make sure that you are connected to the Internet")
                End Select
            Catch ex As Exception
                Throw (ex)
            Finally
                ' An open response holds its connection, and the host's connections run out.
                If theResponse IsNot Nothing Then theResponse.Close()
            End Try
        End If
    End Function
End Module
