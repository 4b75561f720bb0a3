Option Explicit On

Imports System.Runtime.CompilerServices
Imports System.Windows.Forms.Application
Imports System.Xml
Imports System.Xml.NameTable
Imports System.Xml.Schema

#Region "Legal XML Related Enumerations"
''' <summary>
''' Unnumbered members count from zero in declaration order, so Yes is 0 and No is 1; reordering
''' members changes any cast or stored value.
''' </summary>
Public Enum Empty
    Yes
    No
End Enum

Public Enum ValidateQuickMethod
    DOM
    SAX
End Enum

Public Enum xmlDebugApp
    Notepad
    InternetExplorer
    CustomDebugApp
    XMLSpy
End Enum

Public Enum xmlEncodingFormat
    ePreserve
    eNone
    eUtf8
    eUtf16
End Enum

Public Enum xmlOutputFormat
    ComplexXMLGlobal
    ComplexXMLLocal
    SimpleXML
End Enum
#End Region

''' <summary>
''' The public entry to the module's read, write, validate, save, send and debug functions.
''' </summary>
Partial Public Class xResponseEMR

    ''' <summary>
    ''' Takes a document in any form (Complex XML Global or Local, Simple or Hybrid XML) and fills
    ''' the sections from it.
    ''' </summary>
    Public Function LoadXML(ByVal InputXmlDOM As XmlDocument) As Boolean
        Dim strType As String
        Dim objLocalDOM As XmlDocument

        PreserveEncoding(InputXmlDOM)
        ' A Hybrid document comes back in the Simple form.
        strType = InputXMLType(InputXmlDOM)
        If strType = "Hybrid XML" Then strType = "Simple XML"

        objLocalDOM = MakeComplexXMLLocal(InputXmlDOM, strType)
        If objLocalDOM Is Nothing Then Return False

        Return Me.LoadXMLNode(GetEncryptedDOM(objLocalDOM).DocumentElement)
    End Function

    Public Function GetXML(Optional ByVal OutputFormat As xmlOutputFormat = xmlOutputFormat.ComplexXMLGlobal, Optional ByVal EncodingFormat As xmlEncodingFormat = xmlEncodingFormat.eUtf8) As XmlDocument
        Dim objDOM As New XmlDocument

        objDOM.AppendChild(objDOM.ImportNode(Me.xmlNode, True))
        Return GetRequiredOutputXML(objDOM, Choose(OutputFormat + 1, "Complex XML Global", "Complex XML Local", "Simple XML"), Choose(EncodingFormat + 1, "Preserve", "None", "Utf8", "Utf16"))
    End Function

    Public Function Validate(ByVal SchemaLocation As String) As XmlSchemaException
        Return ValidateAgainstSchema(GetXML(), SchemaLocation, ClsNamespace, "xResponseEMR.Validate")
    End Function

    Public Function ValidateQuick(ByVal XmlPath As String, ByVal SchemaLocation As String, Optional ByVal Method As ValidateQuickMethod = ValidateQuickMethod.DOM) As XmlSchemaException
        Return ValidateQuickForMethod(XmlPath, SchemaLocation, Choose(Method + 1, "DOM", "SAX"))
    End Function

    ''' <summary>
    ''' Writes the response to RepositoryPath\yyyy\MM\dd\FileName_yyyy_MM_dd_HH_mm_ss_fff_FileSuffix.xml
    ''' and returns that path.
    ''' </summary>
    Public Function SaveToRepository(ByVal RepositoryPath As String, ByVal FileName As String, Optional ByVal FileSuffix As String = "") As String
        Dim strFilePath As String

        strFilePath = CreateRepositoryFilePath(RepositoryPath, FileName, FileSuffix, ".xml")
        Save2Repository(strFilePath, GetXML(), "xResponseEMR.SaveToRepository")
        Return strFilePath
    End Function

    ''' <summary>
    ''' Posts the response to Url as text/xml and returns "200".
    ''' </summary>
    Public Function SendXML(ByVal Url As String, Optional ByVal LoginName As String = "", Optional ByVal Password As String = "") As String
        Return SendXMLToURL("xResponseEMR.SendXML", GetXML(), Url, LoginName, Password)
    End Function

    Public Sub DebugXML(Optional ByVal DebugApp As xmlDebugApp = xmlDebugApp.Notepad, Optional ByVal CustomDebugAppPath As String = "")
        DebugMe(GetXML(), DebugApp, CustomDebugAppPath)
    End Sub

End Class
