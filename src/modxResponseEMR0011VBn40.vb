' Converts XML documents between a prefix-free "Simple XML" form and prefixed "Complex XML" forms,
' base64-encodes and decodes the content of listed elements, validates documents against XSD
' files, and saves or displays the results. InputXMLType classifies an input and may rewrite it
' prefix-free. MakeComplexXMLLocal builds an XSLT stylesheet for the detected type and runs it
' through Transform. GetRequiredOutputXML works on a clone to produce the requested output form
' and XML declaration. Module-level state links the calls: ValidationCallBack fills
' mvarValidateException during validation, PreserveEncoding must run before a "Preserve"
' declaration is requested, and g_varConversion and mvarMinimalXML switch decoding and added
' namespace declarations.
Imports System.Xml
Imports System.Xml.Schema
Imports System.Text
Imports System.IO

Module modxResponseEMR0011VBn40

    ''' <summary>
    ''' Select the temporary file name in SaveAndLoad: 1 gives Tmp_XML.xml and 2 gives Tmp_XSL.xsl.
    ''' </summary>
    Private Const FILE_XML As Short = 1
    Private Const FILE_XSL As Short = 2
    ''' <summary>
    ''' Prefix-to-URI table read by GetRequiredOutputXML, ComplexGlobalToComplexLocal and GetNSM;
    ''' each Namespace entry holds one Prefix child and one URI child.
    ''' </summary>
    Private Const strPureNamespaces As String = "<Namespaces><Namespace><Prefix>Response</Prefix><URI>http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/</URI></Namespace><Namespace><Prefix>EMR</Prefix><URI>http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/</URI></Namespace><Namespace><Prefix>Attributes</Prefix><URI>http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/BuildingBlocks/Attributes/01/</URI></Namespace><Namespace><Prefix>Query</Prefix><URI>http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/</URI></Namespace><Namespace><Prefix>Seed</Prefix><URI>http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/Seed/01/</URI></Namespace></Namespaces>"
    ''' <summary>
    ''' Qualified names of the elements whose content GetEncryptedDOM encodes and GetDecryptedDOM
    ''' decodes, each with its namespace URI in the NS attribute; both methods handle the entries in
    ''' this order.
    ''' </summary>
    Private Const strAnyXPaths As String = "<XPaths><XPath NS=""http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"">EMR:Procedures</XPath><XPath NS=""http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"">EMR:Diagnoses</XPath><XPath NS=""http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"">EMR:ProceduresToDiagnoses</XPath><XPath NS=""http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"">EMR:DocumentTypes</XPath><XPath NS=""http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"">EMR:Template</XPath><XPath NS=""http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"">EMR:Templates</XPath><XPath NS=""http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"">EMR:Content</XPath><XPath NS=""http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"">EMR:Clauses</XPath><XPath NS=""http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"">EMR:Patient</XPath><XPath NS=""http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"">EMR:Patients</XPath><XPath NS=""http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"">EMR:Groups</XPath><XPath NS=""http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"">EMR:Documents</XPath><XPath NS=""http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"">EMR:Users</XPath><XPath NS=""http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"">EMR:UsersRoles</XPath><XPath NS=""http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"">EMR:Report</XPath><XPath NS=""http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"">EMR:AddressDetails</XPath></XPaths>"
    ''' <summary>
    ''' Empty table used instead of strPureNamespaces when mvarMinimalXML is True, so no prefix
    ''' declarations are added anywhere.
    ''' </summary>
    Private Const strMinimalNamespaces As String = "<Namespaces/>"
    ''' <summary>
    ''' Rebuilds every element from its local name and namespace URI, so prefixes disappear but each
    ''' element keeps its namespace. Attributes are copied by qualified name. Used for "Simple XML"
    ''' output and by MakeValidSolraTraXML.
    ''' </summary>
    Private Const strCXGTOSX As String = "<?xml version=""1.0"" encoding=""UTF-8""?><xsl:stylesheet xmlns:xsl=""http://www.w3.org/1999/XSL/Transform"" version=""1.0"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"">   " _
                                            & "<xsl:output method=""xml"" omit-xml-declaration=""no"" indent=""yes"" media-type=""text/xml"" encoding=""UTF-8""/>   " _
                                            & "<xsl:template match=""/"">       <xsl:apply-templates select=""node()""/>   </xsl:template>   " _
                                            & "<xsl:template match=""*"">       <xsl:element name=""{local-name(.)}"" namespace=""{namespace-uri(.)}"">           <xsl:apply-templates select=""@*""/>           <xsl:apply-templates select=""node()""/>       </xsl:element>   </xsl:template>   " _
                                            & "<xsl:template match=""@*"">       <xsl:attribute name=""{name(.)}"">           <xsl:value-of select="".""/>       </xsl:attribute>   </xsl:template></xsl:stylesheet>"
    ''' <summary>
    ''' Rebuilds each element by its qualified name with no namespace attribute, so the prefix in a
    ''' name such as EMR:Patient is resolved against the xmlns declarations on the stylesheet root;
    ''' ComplexGlobalToComplexLocal adds those declarations before the stylesheet is used.
    ''' </summary>
    Private Const strCXGTOCXL As String = "<?xml version=""1.0"" encoding=""UTF-8""?><xsl:stylesheet xmlns:xsl=""http://www.w3.org/1999/XSL/Transform"" version=""1.0"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"">    " _
                                            & "<xsl:output method=""xml"" omit-xml-declaration=""no"" indent=""yes"" media-type=""text/xml"" encoding=""UTF-8""/>    " _
                                            & "<xsl:template match=""/"">        <xsl:apply-templates select=""node()""/>    </xsl:template>    " _
                                            & "<xsl:template match=""*"">        <xsl:element name=""{name(.)}"">            <xsl:apply-templates select=""@*""/>            <xsl:apply-templates select=""node()""/>        </xsl:element>    </xsl:template>    " _
                                            & "<xsl:template match=""@*"">        <xsl:attribute name=""{name(.)}"">                <xsl:value-of select="".""/>        </xsl:attribute>    </xsl:template></xsl:stylesheet>"
    ''' <summary>
    ''' Template for SimpleToComplex: the Prefix variable names each output element, and the single
    ''' xsl:when here is removed and replaced by one branch per namespace found in the input.
    ''' </summary>
    Private Const strSXTOCXG As String = "<?xml version=""1.0"" encoding=""UTF-8""?><xsl:stylesheet xmlns:xsl=""http://www.w3.org/1999/XSL/Transform"" version=""1.0"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" exclude-result-prefixes="""">    " _
                                            & "<xsl:output method=""xml"" omit-xml-declaration=""no"" indent=""yes"" media-type=""text/xml"" encoding=""UTF-8""/>    " _
                                            & "<xsl:template match=""/"">        <xsl:apply-templates select=""node()""/>    </xsl:template>    " _
                                            & "<xsl:template match=""*"">        <xsl:variable name=""Prefix"" >        <xsl:choose>            <xsl:when test=""contains(namespace-uri(),'Person')"">                " _
                                            & "<xsl:value-of select=""concat('Person:',name(.))"" />            </xsl:when>        </xsl:choose>        </xsl:variable>        " _
                                            & "<xsl:element name=""{$Prefix}"">            <xsl:apply-templates select=""@*""/>            <xsl:apply-templates select=""node()""/>        </xsl:element >    </xsl:template>    " _
                                            & "<xsl:template match=""@*"">        <xsl:attribute name=""{name(.)}"">                <xsl:value-of select="".""/>        </xsl:attribute>    </xsl:template></xsl:stylesheet>"


    'Public Variables
    Public g_varLicenseKey As String = ""
    Public g_varUserEmail As String = ""
    Public g_varClsNamespace As String = ""
    ''' <summary>
    ''' When True, GetRequiredOutputXML skips GetDecryptedDOM and, for "Simple XML", also skips the
    ''' transform.
    ''' </summary>
    Public g_varConversion As Boolean = False
    Public mvarSTValidations As Boolean = True
    Public xmlSchemaSet As New System.Xml.Schema.XmlSchemaSet
    ''' <summary>
    ''' Holds the last error reported to ValidationCallBack; each report overwrites the previous
    ''' one, and the validators reset it to Nothing before they start.
    ''' </summary>
    Private mvarValidateException As System.Xml.Schema.XmlSchemaException
    Public strReturnRootSchema As String
    ''' <summary>
    ''' When True, strMinimalNamespaces replaces strPureNamespaces, so neither output documents nor
    ''' stylesheets gain prefix declarations from the table.
    ''' </summary>
    Public mvarMinimalXML As Boolean
    ''' <summary>
    ''' Filled at module initialisation; GetNSM also assigns this field itself, so any later call to
    ''' it replaces the shared manager.
    ''' </summary>
    Public NSManager As System.Xml.XmlNamespaceManager = GetNSM()

    'Modular Constants
    Public Const LOADERROR As Short = 1
    Public Const LOADXMLERROR As Short = 2
    Public Const VALIDATEERROR As Short = 3
    Public Const INVALIDENUMVALUE As Short = 4
    Public Const INVALIDMINLENGTHVALUE As Short = 5
    Public Const INVALIDMAXLENGTHVALUE As Short = 6
    Public Const CUSTOMDEBUGAPPPATHNOTSPECIFIED As Short = 7
    Public Const MAXCOUNTREACHED As Short = 8
    Public Const ERRORREPOSITORYDOESNOTEXIST As Short = 9
    Public Const URLBLANK As Short = 10
    Public Const NOINTERNETCONNECTION As Short = 11
    Public Const BADURL As Short = 12
    Public Const PAGENOTFOUND As Short = 13
    Public Const INTERNALSERVERERROR As Short = 14
    Public Const SERVERNOTFOUND As Short = 15
    Public Const USEROFFLINE As Short = 16
    Public Const UNKNOWN As Short = 17
    Public Const NOTLICENSED As Short = 18
    Public Const LICENSEERROR As Short = 19
    Public Const NOLICENSEMANAGER As Short = 20
    Public Const PROXYAUTHENTICATIONERROR As Short = 21
    Public Const METHODNOTALLOWED As Short = 22
    Public Const INVALIDMAXINCLUSIVE As Short = 23
    Public Const INVALIDMININCLUSIVE As Short = 24
    Public Const INVALIDPATTERN As Short = 25


    ''' <summary>
    ''' Encoding name captured by PreserveEncoding and read by the "Preserve" option of
    ''' GetRequiredOutputXML, where an empty value means the declaration is removed.
    ''' </summary>
    Private mvarPreserveEncoding As String = ""

    ''' <summary>
    ''' Writes the document to the given path, replacing any file already there.
    ''' </summary>
    Public Sub Save2Repository(ByVal strRepositoryPath As String, ByRef mvarXMLDOM As System.Xml.XmlDocument, errSrc As String)

        mvarXMLDOM.Save(strRepositoryPath)

    End Sub

    ''' <summary>
    ''' Builds a dated folder path and a time-stamped file name and creates the folders. Example:
    ''' root Repo, name Resp, suffix In and extension .xml give
    ''' Repo\yyyy\MM\dd\Resp_yyyy_MM_dd_HH_mm_ss_fff_In.xml, filled with the current values.
    ''' </summary>
    Public Function CreateRepositoryFilePath(ByVal strRepositoryPath As String, ByVal fileName As String, ByVal fileSuffix As String, ByVal fileExtensionWithDot As String) As String
        Dim strRepositoryFileStructureinDateFormat As String
        Dim strFileTimeStamp As String

        ' Only the root must already exist; the dated folders below it are created on demand.
        If Not System.IO.Directory.Exists(strRepositoryPath) Then
            Throw New System.Exception("Repository does not exist at " + strRepositoryPath)
        End If

        ' In the .NET format string each \\ yields one literal backslash, so today's date becomes
        ' three nested folders: year, month and day.
        strRepositoryFileStructureinDateFormat = strRepositoryPath + "\" & System.DateTime.Today.ToString("yyyy\\MM\\dd") & "\"
        ' Names differ only down to the millisecond; two calls with the same arguments in the same
        ' millisecond return the same path.
        strFileTimeStamp = fileName & System.DateTime.Now.ToString("_yyyy_MM_dd_HH_mm_ss_fff_") + fileSuffix + fileExtensionWithDot

        ' CreateDirectory creates every missing level and does nothing when the folder already
        ' exists.
        System.IO.Directory.CreateDirectory(strRepositoryFileStructureinDateFormat)

        Return strRepositoryFileStructureinDateFormat + strFileTimeStamp

    End Function

    ''' <summary>
    ''' Returns an exception object; a passing document gives one whose Message is "Success",
    ''' so callers compare the message rather than test for Nothing. Load and schema errors come
    ''' back the same way instead of being thrown, except a schema error with RaiseError True.
    ''' </summary>
    Public Function ValidateAgainstSchema(ByRef xmlDOM As System.Xml.XmlDocument, strSchemaLocation As String, NamespaceURI As String, ByVal errSrc As String, Optional ByRef RaiseError As Boolean = False) As System.Xml.Schema.XmlSchemaException
        Try

            ' The field persists between calls, so it is cleared before validating.
            mvarValidateException = Nothing

            ' The schema is added to the document's own schema set, so it stays attached to xmlDOM
            ' after this call returns.
            xmlDOM.Schemas.Add(NamespaceURI, strSchemaLocation)
            ' Validate reports problems through ValidationCallBack instead of throwing, which is
            ' why the field is checked afterwards.
            xmlDOM.Validate(AddressOf ValidationCallBack)

            If mvarValidateException IsNot Nothing Then
                If RaiseError = True Then
                    ' This rethrow does not pass the When filter below, so it reaches the caller.
                    Throw mvarValidateException
                End If
                Return mvarValidateException
            Else
                Return New System.Xml.Schema.XmlSchemaException("Success")
            End If

        Catch ex As System.Exception When ex IsNot mvarValidateException
            ' Any other failure, such as a schema file that cannot be read, comes back as a
            ' returned exception carrying its message.
            Return New System.Xml.Schema.XmlSchemaException(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Loads the schema and the instance and checks that they share a namespace. It then validates
    ''' either in memory ("DOM") or while streaming ("SAX"). Any other Method value skips validation
    ''' and returns "Success" once the namespaces match.
    ''' </summary>
    Public Function ValidateQuickForMethod(strXmlPath As String, strSchemaLocation As String, ByVal Method As String) As System.Xml.Schema.XmlSchemaException
        Try
            Dim xsdDom As System.Xml.XmlDocument
            Dim xmlDOM As System.Xml.XmlDocument
            Dim NamespaceURI As String

            mvarValidateException = Nothing

            xsdDom = New System.Xml.XmlDocument
            xmlDOM = New System.Xml.XmlDocument

            ' The schema is read as plain XML only to get its targetNamespace; the same file is
            ' loaded again below as a schema for validation.
            xsdDom.Load(strSchemaLocation)
            ' The schema's namespace is its targetNamespace, not the namespace of xs:schema itself.
            NamespaceURI = xsdDom.DocumentElement.GetAttribute("targetNamespace")

            xmlDOM.Load(strXmlPath)

            ' Example: a schema with targetNamespace U and a document whose root is in U go on to
            ' validation. A root in no namespace fails unless the schema has no targetNamespace,
            ' because GetAttribute returns an empty string for a missing attribute.
            If NamespaceURI <> xmlDOM.DocumentElement.NamespaceURI Then
                Return New System.Xml.Schema.XmlSchemaException("xml and schema not belongs to the same namespace")
            End If

            If Method = "DOM" Then

                xmlDOM.Schemas.Add(NamespaceURI, strSchemaLocation)
                xmlDOM.Validate(AddressOf ValidationCallBack)
                xmlDOM = Nothing

            ElseIf Method = "SAX" Then
                Dim settings As XmlReaderSettings
                Dim xmlFile As XmlTextReader
                Dim reader As XmlReader

                '
                'Validate the XML file
                '
                Try
                    settings = New XmlReaderSettings()
                    ' No ValidationEventHandler is attached, so the reader throws on the first
                    ' schema error and the inner Catch returns that message; ValidationCallBack is
                    ' not used on this path.
                    settings.ValidationType = ValidationType.Schema
                    settings.Schemas.Add(NamespaceURI, strSchemaLocation)


                    xmlFile = New XmlTextReader(strXmlPath)
                    ' With no resolver, the text reader does not fetch external resources such as
                    ' DTDs or external entities.
                    xmlFile.XmlResolver = Nothing
                    reader = XmlReader.Create(xmlFile, settings)

                    'The XML file is loaded and validated against the schema as it is read by the reader.
                    While reader.Read()
                    End While
                Catch ex As System.Exception
                    Return New System.Xml.Schema.XmlSchemaException(ex.Message)
                End Try

                xmlFile = Nothing
                reader = Nothing
            End If

            ' Only the DOM path can set the field here, so a passing SAX run and an unrecognised
            ' method both reach "Success".
            If mvarValidateException IsNot Nothing Then
                Return New System.Xml.Schema.XmlSchemaException(mvarValidateException.Message)
            Else
                Return New System.Xml.Schema.XmlSchemaException("Success")
            End If

        Catch ex As System.Exception
            Return New System.Xml.Schema.XmlSchemaException(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Each event overwrites the stored exception, so after XmlDocument.Validate only the last
    ''' reported problem remains.
    ''' </summary>
    Private Sub ValidationCallBack(ByVal sender As Object, ByVal args As ValidationEventArgs)

        mvarValidateException = args.Exception

    End Sub

    ''' <summary>
    ''' Saves the document in a temp folder under the product name plus .xml, then opens it in the
    ''' chosen viewer without waiting for the viewer to close.
    ''' </summary>
    Public Sub DebugMe(ByRef xmlDOM As System.Xml.XmlDocument, Optional ByVal DebugApp As xmlDebugApp = xmlDebugApp.Notepad, Optional ByVal CustomDebugAppPath As String = "")
        Dim strFileName As String
        Dim strTempDirectory As String

        '
        'Create file name
        '
        strFileName = System.Windows.Forms.Application.ProductName & ".xml"

        ' Each choice sets the program to launch; CustomDebugApp keeps the caller's path and
        ' requires it to be non-empty before anything is saved.
        Select Case DebugApp
            Case xmlDebugApp.CustomDebugApp
                If CustomDebugAppPath.Length = 0 Then
                    Throw New Exception("DebugAppPath property is not set")
                End If

            Case xmlDebugApp.InternetExplorer
                ' GetApplicationPath returns an empty string or Nothing when the program is not
                ' registered, and then the check after saving throws.
                CustomDebugAppPath = GetApplicationPath("iexplore.exe")

            Case xmlDebugApp.Notepad
                CustomDebugAppPath = "notepad.exe"

            Case xmlDebugApp.XMLSpy
                CustomDebugAppPath = GetApplicationPath("xmlspy.exe")

        End Select

        '
        'Create file path
        '
        strTempDirectory = Environment.GetEnvironmentVariable("TMP", EnvironmentVariableTarget.User)
        ' The user-level TMP variable is preferred, then TEMP, and finally the application base
        ' directory when both are missing or empty.
        If strTempDirectory Is Nothing Then
            strTempDirectory = Environment.GetEnvironmentVariable("TEMP", EnvironmentVariableTarget.User)
        ElseIf strTempDirectory.Length = 0 Then
            strTempDirectory = Environment.GetEnvironmentVariable("TEMP", EnvironmentVariableTarget.User)
        End If

        If strTempDirectory Is Nothing Then
            strTempDirectory = System.AppDomain.CurrentDomain.BaseDirectory
        ElseIf strTempDirectory.Length = 0 Then
            strTempDirectory = System.AppDomain.CurrentDomain.BaseDirectory
        End If
        ' The file name is appended as it is, with no separator inserted between folder and name.
        strTempDirectory = strTempDirectory & strFileName

        '
        'Save XML file
        '
        xmlDOM.Save(strTempDirectory)

        '
        'Debug
        '
        If CustomDebugAppPath Is Nothing Then
            Throw New Exception("Debug application path not found.")
        ElseIf CustomDebugAppPath.Length > 0 Then
            ' The path is quoted so that a folder containing spaces reaches the viewer as one
            ' argument; with Wait set to False the call returns at once.
            Shell(CustomDebugAppPath & " """ & strTempDirectory & """", AppWinStyle.NormalFocus, False, -1)
        Else
            Throw New Exception("Debug application path not found.")
        End If

    End Sub

    ''' <summary>
    ''' Looks up the executable under the machine-wide App Paths registry key and returns that key's
    ''' default value.
    ''' </summary>
    Private Function GetApplicationPath(ByVal ExeName As String) As String
        Dim regKey As Microsoft.Win32.RegistryKey = Nothing

        Try

            ' //-- Retrieve the App Paths key from HKEY_LOCAL_MACHINE\Software\Microsoft\Windows\CurrentVersion ... -- //
            regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\App Paths\" & ExeName)


            ' //-- If the Registry Key is found ... -- //
            If regKey IsNot Nothing Then
                ' An empty name reads the key's default value; if the key has none, CType gives
                ' Nothing, which DebugMe reports as not found.
                Return CType(regKey.GetValue(""), String)
            Else
                Return ""
            End If

        Catch
            ' Any registry failure, such as denied access, is reported as not found by returning
            ' an empty string.
            Return ""

        Finally
            ' //-- Close the Registry Key -- //
            If regKey IsNot Nothing Then
                ' Finally closes the key on every path, including the early returns.
                regKey.Close()
                regKey = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Works on a deep copy of the input, so the caller's document is not changed. strOuputType is
    ''' matched case-insensitively after trimming, while XMLDeclaration values must match exactly.
    ''' </summary>
    Public Function GetRequiredOutputXML(InputXmlDOM As System.Xml.XmlDocument, ByVal strOuputType As String, ByVal XMLDeclaration As String) As System.Xml.XmlDocument

        Dim tempXmlDOM As System.Xml.XmlDocument
        Dim tempXmlDOM1 As System.Xml.XmlDocument
        Dim tempXmlDOM2 As System.Xml.XmlDocument
        Dim colNSDocumentPrefixes As System.Xml.XmlNodeList
        Dim nodeNSDocumentPrefix As System.Xml.XmlNode
        Dim prefixURI As System.Xml.XmlNode
        Dim nPrefixCount As Integer
        Dim colNSSpecificDocumentPrefixes As System.Xml.XmlNodeList
        Dim nodeNSSpecificDocumentPrefix As System.Xml.XmlNode
        Dim xmlDeclarationNode As System.Xml.XmlDeclaration
        Dim bHasEncoding As Boolean

        tempXmlDOM = CType(InputXmlDOM.CloneNode(True), System.Xml.XmlDocument)

        ' "Complex XML Local" only decodes content; it gets no added declarations and no
        ' transform.
        If strOuputType.Trim.ToUpper = "Complex XML Local".ToUpper Then

            'Decrypt node values
            If g_varConversion = False Then
                tempXmlDOM = GetDecryptedDOM(tempXmlDOM)
            End If

        End If

        ' Every other output type first gets the table's prefix declarations on its root. Example:
        ' with strPureNamespaces, a root without xmlns:EMR gains it, while an existing xmlns:EMR
        ' keeps its current URI.
        If strOuputType.Trim.ToUpper <> "Complex XML Local".ToUpper Then

            '
            'Add Minimal NS
            '
            tempXmlDOM1 = New System.Xml.XmlDocument
            If mvarMinimalXML = True Then
                tempXmlDOM1.LoadXml(strMinimalNamespaces)
            Else
                tempXmlDOM1.LoadXml(strPureNamespaces)
            End If

            If tempXmlDOM1 IsNot Nothing Then
                colNSDocumentPrefixes = tempXmlDOM1.SelectNodes("//Namespace")
                For nPrefixCount = 0 To colNSDocumentPrefixes.Count - 1
                    nodeNSDocumentPrefix = colNSDocumentPrefixes.Item(nPrefixCount).SelectSingleNode("Prefix")
                    If nodeNSDocumentPrefix IsNot Nothing Then
                        prefixURI = colNSDocumentPrefixes.Item(nPrefixCount).SelectSingleNode("URI")
                        If tempXmlDOM.DocumentElement.Attributes.GetNamedItem("xmlns:" & nodeNSDocumentPrefix.InnerXml) Is Nothing Then
                            tempXmlDOM.DocumentElement.SetAttribute("xmlns:" & nodeNSDocumentPrefix.InnerXml, prefixURI.InnerXml)
                        End If
                    End If
                Next
            End If

            tempXmlDOM1 = Nothing
        End If

        If strOuputType.Trim.ToUpper = "Simple XML".ToUpper Then

            tempXmlDOM1 = New System.Xml.XmlDocument
            tempXmlDOM2 = New System.Xml.XmlDocument
            ' Decoding runs before the transform, so encoded content is expanded and then rebuilt
            ' prefix-free along with the rest of the document.
            tempXmlDOM1.LoadXml(strCXGTOSX)

            If g_varConversion = False Then

                'Decrypt node values
                tempXmlDOM = GetDecryptedDOM(tempXmlDOM)

                'Transform: Complex XML to simple XML
                tempXmlDOM2 = Transform(tempXmlDOM, tempXmlDOM1)

            Else
                ' When g_varConversion is True, the prefixed copy is returned unchanged apart from
                ' the declarations added above.
                tempXmlDOM2 = tempXmlDOM
            End If

            ' From here on the declaration step works on the transformed document, not on the
            ' clone.
            tempXmlDOM = tempXmlDOM2

            'Clean up
            tempXmlDOM1 = Nothing

        ElseIf strOuputType.Trim.ToUpper = "Complex XML Global".ToUpper Then

            ' Every element has the xml namespace in scope, so this selects all elements.
            colNSSpecificDocumentPrefixes = tempXmlDOM.DocumentElement.SelectNodes("//*[namespace::xml]")
            For Each nodeNSSpecificDocumentPrefix In colNSSpecificDocumentPrefixes
                With nodeNSSpecificDocumentPrefix
                    Dim nodeNSSpecificDocumentPrefixName As String = .Name
                    ' The prefix is the text before the colon. An element without a colon makes
                    ' IndexOf return -1 and Substring throw, so this branch expects every element
                    ' to be prefixed.
                    Dim Prefix As String = nodeNSSpecificDocumentPrefixName.Substring(0, nodeNSSpecificDocumentPrefixName.IndexOf(":"))
                    If Not .Attributes.GetNamedItem("xmlns:" & Prefix) Is Nothing Then
                        ' Only the declaration of the element's own prefix is removed;
                        ' declarations of other prefixes stay.
                        .Attributes.RemoveNamedItem("xmlns:" & Prefix)
                    End If
                End With
            Next

            'Decrypt node values
            If g_varConversion = False Then
                tempXmlDOM = GetDecryptedDOM(tempXmlDOM)
            End If

            'Return values
            tempXmlDOM = tempXmlDOM

        End If

        ' Utf8 and Utf16 write a declaration naming that encoding, Preserve writes the encoding
        ' recorded by PreserveEncoding, and None removes any leading declaration. Any other value
        ' leaves the declaration as it is.
        If XMLDeclaration = "Utf8" Or XMLDeclaration = "Utf16" Or XMLDeclaration = "Preserve" Then
            Try
                If XMLDeclaration = "Preserve" Then
                    ' An empty recorded encoding, whether never captured or absent from the
                    ' input's declaration, makes the branch below remove the declaration instead
                    ' of writing one.
                    If mvarPreserveEncoding = "" Then
                        bHasEncoding = True
                    End If
                    xmlDeclarationNode = tempXmlDOM.CreateXmlDeclaration("1.0", mvarPreserveEncoding, Nothing)
                Else
                    xmlDeclarationNode = tempXmlDOM.CreateXmlDeclaration("1.0", CType(IIf(XMLDeclaration = "Utf8", "UTF-8", "UTF-16"), String), Nothing)
                End If


                If bHasEncoding = False Then
                    ' An existing leading declaration is replaced; otherwise the new one is
                    ' inserted directly before the root element.
                    If tempXmlDOM.FirstChild.GetType.Name <> "XmlDeclaration" Then
                        'Insert the XMLDeclaration Node at the beginning
                        tempXmlDOM.InsertBefore(xmlDeclarationNode, tempXmlDOM.DocumentElement)
                    Else
                        tempXmlDOM.ReplaceChild(xmlDeclarationNode, tempXmlDOM.FirstChild)
                    End If
                Else
                    If tempXmlDOM.FirstChild.GetType.Name = "XmlDeclaration" Then
                        xmlDeclarationNode = CType(tempXmlDOM.FirstChild, System.Xml.XmlDeclaration)
                        tempXmlDOM.RemoveChild(xmlDeclarationNode)
                    End If
                End If

                bHasEncoding = False

            Catch ex As System.Exception
                ' The failure is wrapped with the method name, and the original is kept as
                ' InnerException.
                Throw New System.Exception("Error: GetRequiredOutputXML, for UTF " & ex.Message, ex)
            End Try

        ElseIf XMLDeclaration = "None" Then
            If tempXmlDOM.FirstChild.GetType.Name = "XmlDeclaration" Then
                xmlDeclarationNode = CType(tempXmlDOM.FirstChild, System.Xml.XmlDeclaration)
                tempXmlDOM.RemoveChild(xmlDeclarationNode)
            End If
        End If

        Return tempXmlDOM

    End Function

    ''' <summary>
    ''' Builds, but does not apply, the stylesheet that adds prefixes to a prefix-free document;
    ''' MakeComplexXMLLocal runs it through Transform.
    ''' </summary>
    Private Function SimpleToComplex(ByRef xmlDOM As System.Xml.XmlDocument) As System.Xml.XmlDocument
        Dim tempXslt As System.Xml.XmlDocument
        Dim tempNSDOM As System.Xml.XmlDocument
        Dim nodeNSHolder As System.Xml.XmlElement
        Dim docElemRoot As System.Xml.XmlElement
        Dim choose As System.Xml.XmlElement
        Dim [when] As System.Xml.XmlElement
        Dim valueOf As System.Xml.XmlElement
        Dim test As String
        Dim prefix As String
        Dim bNoNamespace As Boolean

        tempXslt = New System.Xml.XmlDocument
        tempNSDOM = New System.Xml.XmlDocument

        tempNSDOM = GetNamespacesXML(xmlDOM)

        tempXslt.LoadXml(strSXTOCXG)

        docElemRoot = tempXslt.DocumentElement

        ' local-name() is used because the stylesheet's xsl prefix is not registered for these
        ' XPath queries.
        choose = CType(tempXslt.SelectSingleNode("//*[local-name()='choose']"), System.Xml.XmlElement)
        ' The path starts with //, so it finds the first xsl:when in the whole stylesheet, which
        ' is the single branch inside choose.
        choose.RemoveChild(choose.SelectSingleNode("//*[local-name()='when']"))

        ' Example: for namespace U with prefix EMR, the stylesheet root gains xmlns:EMR=U, and
        ' choose gains a branch that tests namespace-uri()='U' and sets Prefix to
        ' concat('EMR:',name(.)). An element Patient in U therefore comes out as EMR:Patient.
        For Each nodeNSHolder In tempNSDOM.SelectNodes("//Namespace")
            ' Elements in no namespace inside a namespaced document (embedded XML) keep their bare
            ' names, and no prefix is declared for them.
            bNoNamespace = nodeNSHolder.GetAttribute("URI").Length = 0 And xmlDOM.DocumentElement.NamespaceURI.Length > 0
            If nodeNSHolder.GetAttribute("Prefix").Length = 0 Then
                prefix = xmlDOM.DocumentElement.BaseURI
            Else
                prefix = nodeNSHolder.GetAttribute("Prefix")
            End If
            If Not bNoNamespace Then docElemRoot.SetAttribute("xmlns:" & prefix, nodeNSHolder.GetAttribute("URI"))

            [when] = tempXslt.CreateElement("xsl", "when", "http://www.w3.org/1999/XSL/Transform")
            ' The URI is placed between single quotes, so the test compares namespace-uri() with
            ' that exact string.
            test = "namespace-uri()='" & nodeNSHolder.GetAttribute("URI") & "'"
            [when].SetAttribute("test", test)

            valueOf = tempXslt.CreateElement("xsl", "value-of", "http://www.w3.org/1999/XSL/Transform")
            ' For elements in no namespace inside a namespaced document, the branch yields name(.)
            ' alone, so those elements keep their bare names.
            valueOf.SetAttribute("select", If(bNoNamespace, "name(.)", "concat('" & nodeNSHolder.GetAttribute("Prefix") & ":',name(.))"))

            [when].AppendChild(valueOf)

            ' A clone is appended, so releasing the loop variables does not affect the stylesheet.
            choose.AppendChild([when].Clone)

            'Release the memory
            valueOf = Nothing
            [when] = Nothing
        Next

        docElemRoot.SelectSingleNode("//*[local-name()='choose']").ParentNode.ReplaceChild(docElemRoot.SelectSingleNode("//*[local-name()='choose']"), choose)
        tempXslt.DocumentElement.InnerXml = docElemRoot.InnerXml

        ' The stylesheet is saved to Tmp_XSL.xsl and loaded again, so the caller receives a
        ' freshly parsed copy, or Nothing if loading it back fails.
        Return SaveAndLoad(tempXslt, FILE_XSL)

    End Function

    ''' <summary>
    ''' Lists each namespace used by an element as a Namespace record with URI and Prefix
    ''' attributes, starting with the root's namespace. Each prefix is read from
    ''' Schema.NamespacePrefix after LXNamespace is set.
    ''' </summary>
    Private Function GetNamespacesXML(ByRef xmlFile As Xml.XmlDocument) As Xml.XmlDocument
        Dim tempNSDOM As New Xml.XmlDocument
        Dim objSchema As New Schema
        Dim rootElem As Xml.XmlElement
        Dim mvarNSRecord As Xml.XmlElement
        Dim strPrefix As String
        Dim nCount As Int16
        Dim xmlNodes As XmlNodeList
        Dim nMax As Int16

        rootElem = tempNSDOM.CreateElement("Namespaces")
        tempNSDOM.AppendChild(rootElem)

        mvarNSRecord = tempNSDOM.CreateElement("Namespace")
        mvarNSRecord.SetAttribute("URI", xmlFile.DocumentElement.NamespaceURI)
        objSchema.LXNamespace = xmlFile.DocumentElement.NamespaceURI
        strPrefix = objSchema.NamespacePrefix
        mvarNSRecord.SetAttribute("Prefix", strPrefix)
        rootElem.AppendChild(mvarNSRecord)

        xmlNodes = xmlFile.SelectNodes("//*")
        ' nMax is Int16, so CShort throws an overflow error for a document with more than 32768
        ' elements.
        nMax = CShort(xmlNodes.Count - 1)

        For nCount = 0 To nMax
            objSchema.LXNamespace = xmlNodes.Item(nCount).NamespaceURI
            strPrefix = objSchema.NamespacePrefix
            ' Records are keyed by prefix: a later URI that yields a prefix already listed is not
            ' added, so the first URI seen for each prefix is kept.
            If tempNSDOM.SelectSingleNode("//Namespace[@Prefix='" & strPrefix & "']") Is Nothing Then
                mvarNSRecord = tempNSDOM.CreateElement("Namespace")
                mvarNSRecord.SetAttribute("URI", xmlNodes(nCount).NamespaceURI)
                mvarNSRecord.SetAttribute("Prefix", strPrefix)
                rootElem.AppendChild(mvarNSRecord)
                mvarNSRecord = Nothing
            End If
        Next

        GetNamespacesXML = tempNSDOM

        rootElem = Nothing
        tempNSDOM = Nothing

    End Function

    ''' <summary>
    ''' Returns "Simple XML" when every element is unprefixed and "Complex XML Global" when every
    ''' element is prefixed. When prefixed and unprefixed elements are mixed, it returns "Hybrid
    ''' XML" after rewriting the document prefix-free.
    ''' </summary>
    Public Function InputXMLType(ByRef InputXmlDOM As System.Xml.XmlDocument) As String
        Dim strInputXMLType As String
        Dim bIsValidSolraTraXML As Boolean
        Dim nCount As Short
        Dim nURILength As Short
        Dim nNSAttributesCount As Short
        strInputXMLType = "Simple XML"

        bIsValidSolraTraXML = IsValidSolraTraXML(InputXmlDOM)

        If bIsValidSolraTraXML = False Then
            ' InputXmlDOM is ByRef here and in MakeValidSolraTraXML, so the caller's own variable
            ' ends up pointing at the prefix-free copy, not just this local.
            MakeValidSolraTraXML(InputXmlDOM)
            strInputXMLType = "Hybrid XML"
        End If

        ' After MakeValidSolraTraXML the root carries no prefix, so a document reported as "Hybrid
        ' XML" keeps that type here.
        If InputXmlDOM.DocumentElement.Name.IndexOf(":") > -1 Then
            nURILength = CShort(InputXmlDOM.NamespaceURI.Length)
            For nCount = 0 To InputXmlDOM.DocumentElement.Attributes.Count - 1
                If InputXmlDOM.DocumentElement.Attributes.Item(nCount).Name.IndexOf("xmlns:") > -1 Then
                    nNSAttributesCount += 1
                End If
            Next
            ' Both outcomes of this comparison set the same type, so the declaration count does
            ' not change the result.
            If nURILength = nNSAttributesCount Then
                strInputXMLType = "Complex XML Global"
            Else
                strInputXMLType = "Complex XML Global"
            End If
        End If

        Return strInputXMLType

    End Function

    ''' <summary>
    ''' Picks the stylesheet for the detected input type and applies it. Any type other than
    ''' "Complex XML Global" or "Simple XML" leaves an empty stylesheet, which fails to load. Every
    ''' failure here returns Nothing instead of throwing.
    ''' </summary>
    Public Function MakeComplexXMLLocal(InputXmlDOM As Xml.XmlDocument, strXMLType As String) As Xml.XmlDocument
        Dim ComplexToComplexDOM As New Xml.XmlDocument

        Try
            If strXMLType = "Complex XML Global" Then
                ComplexToComplexDOM = ComplexGlobalToComplexLocal(InputXmlDOM)
            ElseIf strXMLType = "Simple XML" Then
                ComplexToComplexDOM = SimpleToComplex(InputXmlDOM)
            End If

            ' If SaveAndLoad returned Nothing, Transform throws, and the Catch turns that into a
            ' Nothing result.
            MakeComplexXMLLocal = Transform(InputXmlDOM, ComplexToComplexDOM)

        Catch ex As System.Exception
            MakeComplexXMLLocal = Nothing
        Finally
            ComplexToComplexDOM = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns, without applying it, the strCXGTOCXL stylesheet with each table prefix declared on
    ''' its root, so the prefixed names it emits can be resolved during the transform.
    ''' </summary>
    Private Function ComplexGlobalToComplexLocal(ByRef InputXmlDOM As System.Xml.XmlDocument) As Xml.XmlDocument
        Dim namespacesXml As New System.Xml.XmlDocument
        Dim xsltTempXmlDOM As System.Xml.XmlDocument
        Dim prefixNode As System.Xml.XmlNode
        Dim namespaceNode As System.Xml.XmlNode
        Dim i As Integer
        Dim colNSDocumentPrefixes As System.Xml.XmlNodeList

        If mvarMinimalXML = True Then
            namespacesXml.LoadXml(strMinimalNamespaces)
        Else
            namespacesXml.LoadXml(strPureNamespaces)
        End If

        'Transform the namespaces in the XmlDocumemt instance to complex XML Local
        xsltTempXmlDOM = New System.Xml.XmlDocument
        xsltTempXmlDOM.LoadXml(strCXGTOCXL)

        If Not namespacesXml Is Nothing Then
            colNSDocumentPrefixes = namespacesXml.SelectNodes("//Namespace")
            For i = 0 To colNSDocumentPrefixes.Count - 1

                prefixNode = colNSDocumentPrefixes.Item(i).SelectSingleNode("Prefix")
                If Not prefixNode Is Nothing Then
                    namespaceNode = colNSDocumentPrefixes.Item(i).SelectSingleNode("URI")
                    ' Declarations already on the stylesheet root, such as xsl and xsi, are not
                    ' overwritten.
                    If xsltTempXmlDOM.DocumentElement.Attributes.GetNamedItem("xmlns:" & prefixNode.InnerXml) Is Nothing Then
                        xsltTempXmlDOM.DocumentElement.SetAttribute("xmlns:" & prefixNode.InnerXml, namespaceNode.InnerXml)
                    End If
                End If
            Next
        End If

        ComplexGlobalToComplexLocal = xsltTempXmlDOM

        'Release the memory
        namespacesXml = Nothing

    End Function

    ''' <summary>
    ''' Round-trips a document through a fixed file in the application base directory, deleting the
    ''' file before saving and after loading. A failed load returns Nothing, while a failed save
    ''' throws to the caller.
    ''' </summary>
    Private Function SaveAndLoad(ByRef InputDOM As Xml.XmlDocument, nPurpose As Int16) As Xml.XmlDocument
        Dim tempXmlDOM As New Xml.XmlDocument
        Dim tempFilePath As String = ""

        If nPurpose = FILE_XML Then
            tempFilePath = System.AppDomain.CurrentDomain.BaseDirectory & "\Tmp_XML.xml"
        ElseIf nPurpose = FILE_XSL Then
            tempFilePath = System.AppDomain.CurrentDomain.BaseDirectory & "\Tmp_XSL.xsl"
        End If

        If System.IO.File.Exists(tempFilePath) Then
            System.IO.File.Delete(tempFilePath)
        End If


        InputDOM.Save(tempFilePath)

        Try
            tempXmlDOM.Load(tempFilePath)
            If System.IO.File.Exists(tempFilePath) Then
                System.IO.File.Delete(tempFilePath)
            End If

            SaveAndLoad = tempXmlDOM

        Catch ex As System.Exception
            If System.IO.File.Exists(tempFilePath) Then
                System.IO.File.Delete(tempFilePath)
            End If
            SaveAndLoad = Nothing
        Finally
            'Release the memory
            tempXmlDOM = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Compiles the stylesheet and runs it on the input, reading both back from their InnerXml
    ''' text, then parses the output into a new document. Any failure is rethrown as "Error:
    ''' Transform", with the cause kept as InnerException.
    ''' </summary>
    Public Function Transform(InputXMLDoc As System.Xml.XmlDocument, xsltXMLDoc As System.Xml.XmlDocument) As Xml.XmlDocument

        Dim result As String
        Dim tempXmlDOM As Xml.XmlDocument

        Try
            'Create XslCompiledTransform
            Dim xct As New Xml.Xsl.XslCompiledTransform()
            tempXmlDOM = New System.Xml.XmlDocument
            Dim tr1 As New System.IO.StringReader(xsltXMLDoc.InnerXml)
            ' Passing Nothing for settings and resolver uses the XslCompiledTransform defaults,
            ' under which document() and embedded script are disabled.
            xct.Load(New System.Xml.XPath.XPathDocument(tr1), Nothing, Nothing)

            'Create output TextWriter
            Dim tr2 As New System.IO.StringReader(InputXMLDoc.InnerXml)
            ' A plain StringWriter reports UTF-16, which the writer would put in the output
            ' declaration; this subclass reports UTF-8 to match the stylesheets' xsl:output.
            Dim tw As New Utf8StringWriter()

            ' We want indented output in UTF-8, as configured in the stylesheets

            'Transform the file
            xct.Transform(New System.Xml.XPath.XPathDocument(tr2), Nothing, tw)
            result = tw.ToString()

            ' Setting InnerXml parses the text, so the output must be a single well-formed
            ' document.
            tempXmlDOM.InnerXml = result
            Transform = tempXmlDOM

            tr2.Close()
            xct = Nothing
        Catch ex As System.Exception
            Throw New Exception("Error: Transform " & ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Performs the same compile and transform as Transform but returns the raw text, so the output
    ''' need not have a single root. Because a plain StringWriter is used, any declaration written
    ''' names UTF-16.
    ''' </summary>
    Public Function TransformToString(InputXMLDoc As System.Xml.XmlDocument, xsltXMLDoc As System.Xml.XmlDocument) As String

        Try

            Dim xct As New Xml.Xsl.XslCompiledTransform()
            Dim tr1 As New System.IO.StringReader(xsltXMLDoc.InnerXml)
            xct.Load(New System.Xml.XPath.XPathDocument(tr1), Nothing, Nothing)

            Dim tr2 As New System.IO.StringReader(InputXMLDoc.InnerXml)
            Dim tw As New StringWriter()

            'Transform the file
            xct.Transform(New System.Xml.XPath.XPathDocument(tr2), Nothing, tw)
            Return tw.ToString()

        Catch ex As System.Exception
            Throw New Exception("Error: Transform " & ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Walks the tree depth first and removes each non-text child whose text content is empty.
    ''' Example: &lt;a x="1"/&gt; and &lt;a&gt;&lt;b/&gt;&lt;/a&gt; are both removed despite the
    ''' attribute, while &lt;a&gt;t&lt;/a&gt; stays; empty text nodes themselves are kept.
    ''' </summary>
    Private Function RemoveEmptyTags(xmlTempXMLNode As Xml.XmlNode) As Xml.XmlNode

        If xmlTempXMLNode.ChildNodes.Count > 0 Then

            For Each subNode As XmlNode In xmlTempXMLNode.ChildNodes

                If subNode.InnerText.Length = 0 Then
                    If subNode.NodeType = Xml.XmlNodeType.Text Then
                    Else
                        subNode.ParentNode.RemoveChild(subNode)
                    End If
                End If

                RemoveEmptyTags(subNode)

            Next

        End If

        RemoveEmptyTags = xmlTempXMLNode

    End Function

    ''' <summary>
    ''' Builds a namespace manager from strPureNamespaces for XPath queries that use those prefixes;
    ''' mvarMinimalXML does not affect it.
    ''' </summary>
    Public Function GetNSM() As System.Xml.XmlNamespaceManager

        Dim xmlNamespacesDOM As New Xml.XmlDocument
        Dim namespaceNodes As System.Xml.XmlNodeList
        Dim namespaceNode As Xml.XmlNode

        xmlNamespacesDOM.LoadXml(strPureNamespaces)
        namespaceNodes = xmlNamespacesDOM.SelectNodes("//Namespace")

        'namespacemanager is needed to avoid exceptions when dealing with the default namespace.
        Dim nt As New NameTable()
        NSManager = New XmlNamespaceManager(nt)

        For Each namespaceNode In namespaceNodes

            NSManager.AddNamespace(namespaceNode.SelectSingleNode("Prefix").InnerText, namespaceNode.SelectSingleNode("URI").InnerText)

        Next

        Return NSManager

    End Function

    ''' <summary>
    ''' Replaces the content of each element listed in strAnyXPaths with a single text value,
    ''' changing the passed document itself and returning it.
    ''' </summary>
    Public Function GetEncryptedDOM(xmlDOM As Xml.XmlDocument) As Xml.XmlDocument
        Dim tempXmlDOM As New Xml.XmlDocument
        Dim xmlNodeListEncryptNodes As Xml.XmlNodeList
        Dim xmlNodeEncryptNode As Xml.XmlNode
        Dim xmlNodeEncrypeNodeNew As Xml.XmlNode
        Dim bytString As String

        tempXmlDOM.LoadXml(strAnyXPaths)

        ' With a prefix-free root, elements match by local name plus the entry's NS URI; with a
        ' prefixed root, they match by exact qualified name, so such documents must use the listed
        ' prefix.
        If InStr(1, xmlDOM.DocumentElement.Name, ":", vbBinaryCompare) = 0 Then
            If tempXmlDOM IsNot Nothing And tempXmlDOM.InnerXml <> "" Then
                For Each xmlNodeEncryptNode In tempXmlDOM.DocumentElement.ChildNodes
                    ' Mid and InStr take the part after the colon. Example: for EMR:Procedures,
                    ' InStr gives 4 and Mid(text, 5, 14 - 4) gives Procedures.
                    xmlNodeListEncryptNodes = xmlDOM.SelectNodes("//*[local-name()='" + Mid(xmlNodeEncryptNode.InnerText, InStr(1, xmlNodeEncryptNode.InnerText, ":", vbBinaryCompare) + 1, Len(xmlNodeEncryptNode.InnerText) - InStr(1, xmlNodeEncryptNode.InnerText, ":", vbBinaryCompare)) + "']")
                    For Each xmlNodeEncrypeNodeNew In xmlNodeListEncryptNodes
                        ' An empty element has no FirstChild and is left as it is.
                        If xmlNodeEncrypeNodeNew.NamespaceURI = xmlNodeEncryptNode.Attributes.GetNamedItem("NS").InnerText And xmlNodeEncrypeNodeNew.HasChildNodes Then
                            If xmlNodeEncrypeNodeNew.FirstChild.NodeType <> Xml.XmlNodeType.Text Then
                                ' Element content is encoded as the whole inner markup, converted
                                ' to UTF-8 and then base64. GetDecryptedDOM decodes the same UTF-8,
                                ' so every character is kept.
                                bytString = System.Convert.ToBase64String(Encoding.UTF8.GetBytes(xmlNodeEncrypeNodeNew.InnerXml))
                            Else
                                ' Content that starts with text is stored as its inner markup
                                ' after a Mixed: marker; setting InnerText escapes any markup it
                                ' contains.
                                bytString = "Mixed:" & xmlNodeEncrypeNodeNew.InnerXml
                            End If
                            ' Entries run in list order against the current document, so an
                            ' element listed before one of its listed ancestors, such as Patient
                            ' before Patients, is encoded first, and its encoded text is then part
                            ' of the ancestor's encoding.
                            xmlNodeEncrypeNodeNew.InnerText = bytString
                        End If
                    Next
                Next
            End If
        Else
            If tempXmlDOM IsNot Nothing And tempXmlDOM.InnerXml <> "" Then
                For Each xmlNodeEncryptNode In tempXmlDOM.DocumentElement.ChildNodes
                    xmlNodeListEncryptNodes = xmlDOM.SelectNodes("//*[local-name()='" + Mid(xmlNodeEncryptNode.InnerText, InStr(1, xmlNodeEncryptNode.InnerText, ":", vbBinaryCompare) + 1, Len(xmlNodeEncryptNode.InnerText) - InStr(1, xmlNodeEncryptNode.InnerText, ":", vbBinaryCompare)) + "']")
                    For Each xmlNodeEncrypeNodeNew In xmlNodeListEncryptNodes
                        ' Same selection as the prefix-free branch, but the element's qualified
                        ' name must equal the entry text, so the NS attribute is not consulted.
                        If xmlNodeEncrypeNodeNew.Name = xmlNodeEncryptNode.InnerText And xmlNodeEncrypeNodeNew.HasChildNodes Then
                            If xmlNodeEncrypeNodeNew.FirstChild.NodeType <> Xml.XmlNodeType.Text Then
                                bytString = System.Convert.ToBase64String(Encoding.UTF8.GetBytes(xmlNodeEncrypeNodeNew.InnerXml))
                            Else
                                bytString = "Mixed:" & xmlNodeEncrypeNodeNew.InnerXml
                            End If
                            xmlNodeEncrypeNodeNew.InnerText = bytString
                        End If
                    Next
                Next
            End If
        End If

        GetEncryptedDOM = xmlDOM

    End Function

    ''' <summary>
    ''' Reverses GetEncryptedDOM on the passed document for elements whose qualified name equals a
    ''' listed entry, such as EMR:Patients; unprefixed elements are not matched.
    ''' </summary>
    Private Function GetDecryptedDOM(xmlDOM As Xml.XmlDocument) As Xml.XmlDocument
        Dim tempXmlDOM As New Xml.XmlDocument
        Dim tempXmlDOM1 As New Xml.XmlDocument
        Dim xmlNodeListDecryptNodes As Xml.XmlNodeList
        Dim xmlNodeDecryptNodePrefix As Xml.XmlNode
        Dim xmlNodeDecryptNodeResult As Xml.XmlNode
        Dim xmlNodeDecrypeNodeNew As Xml.XmlNode
        Dim bytString As Byte()

        tempXmlDOM.LoadXml(strAnyXPaths)

        If tempXmlDOM IsNot Nothing And tempXmlDOM.InnerXml <> "" Then

            For Each xmlNodeDecryptNodePrefix In tempXmlDOM.DocumentElement.ChildNodes

                xmlNodeListDecryptNodes = xmlDOM.SelectNodes("//*[name()='" + xmlNodeDecryptNodePrefix.InnerText + "']")

                For Each xmlNodeDecrypeNodeNew In xmlNodeListDecryptNodes

                    If xmlNodeDecrypeNodeNew.InnerText.StartsWith("Mixed:") = True Then
                        ' Replace removes every occurrence of "Mixed:" in the text, and assigning
                        ' InnerText keeps the restored markup as text, not as child elements.
                        xmlNodeDecrypeNodeNew.InnerText = xmlNodeDecrypeNodeNew.InnerText.Replace("Mixed:", "")
                    Else
                        ' This call is outside the Try, so text that is not valid base64 raises
                        ' FormatException unwrapped; an empty element decodes to zero bytes and is
                        ' left unchanged.
                        bytString = System.Convert.FromBase64String(xmlNodeDecrypeNodeNew.InnerText)
                        Try
                            If bytString.Length > 0 Then

                                ' The decoded markup must have exactly one root element; only that
                                ' element is imported and appended, and a parse failure is
                                ' rethrown with the method name.
                                tempXmlDOM1.LoadXml(Encoding.UTF8.GetString(bytString))

                                ' ImportNode is required because the decoded node belongs to
                                ' another document.
                                xmlNodeDecryptNodeResult = xmlDOM.ImportNode(tempXmlDOM1.DocumentElement.CloneNode(True), True)
                                ' Clearing the text first removes the encoded value, so the
                                ' element ends up holding only the decoded subtree.
                                xmlNodeDecrypeNodeNew.InnerText = ""
                                xmlNodeDecrypeNodeNew.AppendChild(xmlNodeDecryptNodeResult)
                            End If
                        Catch ex As Xml.XmlException
                            Throw New Exception("Error in GetDecryptedDOM " & ex.Message, ex)
                        End Try
                    End If
                Next
            Next

        End If

        GetDecryptedDOM = xmlDOM

    End Function
    ''' <summary>
    ''' Returns True when every element is prefixed or every element is unprefixed, and False when
    ''' the two are mixed. Example: &lt;a&gt;&lt;EMR:b/&gt;&lt;/a&gt; starts unprefixed, reaches
    ''' EMR:b and ends with False.
    ''' </summary>
    Private Function IsValidSolraTraXML(InputXmlDOM As System.Xml.XmlDocument) As Boolean
        Dim xmlDOMNodeList As XmlNodeList
        Dim xmlDOMNode As XmlNode
        Dim boolWithNamespace As Boolean
        Dim boolWithNoNamespace As Boolean
        Dim boolRootWithNamespace As Boolean

        IsValidSolraTraXML = False

        xmlDOMNodeList = InputXmlDOM.SelectNodes("descendant-or-self::*")

        ' The root's form sets the form that every other element must follow.
        If InStr(1, InputXmlDOM.DocumentElement.Name, ":", vbBinaryCompare) > 0 Then
            boolWithNamespace = True
            boolRootWithNamespace = True
        Else
            boolWithNamespace = False
            boolWithNoNamespace = True
        End If

        ' The first element whose prefix state differs from the root's ends the loop with the flag
        ' flipped, which makes both tests below fail.
        For Each xmlDOMNode In xmlDOMNodeList
            If Not xmlDOMNode.NodeType = Xml.XmlNodeType.Text Then
                If InStr(1, xmlDOMNode.Name, ":", vbBinaryCompare) > 0 Then
                    If boolWithNamespace = True Then
                        boolWithNamespace = True
                    Else
                        boolWithNamespace = True
                        Exit For
                    End If
                Else
                    If boolWithNamespace = False Then
                        boolWithNamespace = False
                    Else
                        boolWithNamespace = False
                        Exit For
                    End If
                End If
            End If
        Next

        If boolRootWithNamespace = True And boolWithNamespace = True Then
            IsValidSolraTraXML = True
        ElseIf boolWithNoNamespace = True And boolWithNamespace = False Then
            IsValidSolraTraXML = True
        Else
            'Do nothing
        End If

    End Function

    ''' <summary>
    ''' Replaces the caller's document with the strCXGTOSX output, which keeps every namespace but
    ''' drops all prefixes; a transform failure propagates to the caller.
    ''' </summary>
    Private Sub MakeValidSolraTraXML(ByRef InputXmlDOM As System.Xml.XmlDocument)
        Dim NSRemoverDOM As New System.Xml.XmlDocument
        Dim tempXmlDOM As New Xml.XmlDocument

        NSRemoverDOM.LoadXml(strCXGTOSX)

        If NSRemoverDOM.InnerXml <> "" Then
            tempXmlDOM = Transform(InputXmlDOM, NSRemoverDOM)
        End If

        InputXmlDOM = tempXmlDOM

    End Sub

    ''' <summary>
    ''' Records the encoding from the input's declaration for later "Preserve" output. A document
    ''' without a declaration leaves the earlier value unchanged, and a declaration without an
    ''' encoding records an empty string.
    ''' </summary>
    Public Sub PreserveEncoding(InputXMLDom As System.Xml.XmlDocument)
        '20190624 The following code is to preserve the encoding of the input
        'This returned value can be used in 'GetRequiredOutputXML'
        '====================================================================================================
        Dim xmlDeclaration As System.Xml.XmlDeclaration
        If InputXMLDom.FirstChild.GetType.Name = "XmlDeclaration" Then
            xmlDeclaration = CType(InputXMLDom.FirstChild, System.Xml.XmlDeclaration)
            mvarPreserveEncoding = xmlDeclaration.Encoding
        End If
        '====================================================================================================

    End Sub
    ''' <summary>
    ''' Only the reported Encoding changes: the text is still held as a .NET string, but an
    ''' XmlWriter writing into it puts encoding="utf-8" in the declaration.
    ''' </summary>
    Public Class Utf8StringWriter
        Inherits StringWriter

        ' Inherits everything from StringWriter
        ' Implement a UTF-8 Text Writer.  since this is expected

        Public Overrides ReadOnly Property Encoding() As System.Text.Encoding
            Get
                Return System.Text.Encoding.UTF8
            End Get
        End Property
    End Class

End Module
