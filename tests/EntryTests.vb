Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Xunit

' The module keeps state (the preserved encoding, the last validation error), so tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class EntryTests

    ''' <summary>
    ''' Namespace of the section elements and their children; Friend so the other test classes can
    ''' reach it through Nsm, and reused in Embedded so the embedded record sits in the same
    ''' namespace as the sections around it.
    ''' </summary>
    Friend Const EMRNamespace As String = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
    Private Const ResponseNamespace As String = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/"
    ''' <summary>
    ''' Carries its own xmlns declaration, and every round trip compares AnyXMLString against this
    ''' exact text, so the reader must give back the declaration, prefix and quoting unchanged.
    ''' </summary>
    Private Const Embedded As String = "<EMR:Record xmlns:EMR=""" & EMRNamespace & """><EMR:LastName>Smith</EMR:LastName></EMR:Record>"

    ''' <summary>
    ''' The schema must be copied beside the test assembly, because Validate and ValidateQuick read
    ''' it from the base directory.
    ''' </summary>
    Private Shared ReadOnly SchemaPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sgEMR_01_RRResponses.xsd")

    ''' <summary>
    ''' One GetPatients section with a string, a positive integer and embedded XML, so a single
    ''' object covers text, numeric and any-XML content in every test that uses it.
    ''' </summary>
    Private Shared Function PatientsResponse() As xResponseEMR
        Dim objResponse As New xResponseEMR
        With objResponse.eGetPatients
            .eInstance.vString = "inst"
            .eQuery.eRequest.eGetRecords.vPositiveInteger = 10
            .ePatients.AnyXMLString = Embedded
        End With
        Return objResponse
    End Function

    ''' <summary>
    ''' Built fresh on each call; XPath needs the EMR and Response prefixes bound here, because it
    ''' does not take prefixes from the document's own declarations.
    ''' </summary>
    Friend Shared Function Nsm() As XmlNamespaceManager
        Dim objNsm As New XmlNamespaceManager(New NameTable)
        objNsm.AddNamespace("EMR", EMRNamespace)
        objNsm.AddNamespace("Response", ResponseNamespace)
        Return objNsm
    End Function

    ''' <summary>
    ''' A GUID in "N" form gives each call its own folder under the temp path, so repeated runs
    ''' never find an earlier test's files.
    ''' </summary>
    Private Shared Function NewFolder() As String
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strFolder)
        Return strFolder
    End Function

    <Fact>
    Public Sub GetXMLWritesEachFormWithEmbeddedXMLDecoded()
        Dim objResponse As xResponseEMR = PatientsResponse()

        ' The global form declares the EMR prefix once, on the root element.
        Dim objGlobal As XmlDocument = objResponse.GetXML(xmlOutputFormat.ComplexXMLGlobal)
        Assert.Equal(EMRNamespace, objGlobal.DocumentElement.GetAttribute("xmlns:EMR"))
        Assert.Equal("Smith", objGlobal.SelectSingleNode("/Response:EMR/EMR:GetPatients/EMR:Patients/EMR:Record/EMR:LastName", Nsm()).InnerText)
        Assert.Contains("<EMR:GetPatients>", objGlobal.OuterXml)

        ' The local form leaves the root without xmlns:EMR and declares it on each section element
        ' instead; GetAttribute returns "" when the attribute is absent.
        Dim objLocal As XmlDocument = objResponse.GetXML(xmlOutputFormat.ComplexXMLLocal)
        Assert.Equal("", objLocal.DocumentElement.GetAttribute("xmlns:EMR"))
        Assert.Contains("<EMR:GetPatients xmlns:EMR=""" & EMRNamespace & """>", objLocal.OuterXml)
        Assert.Equal("Smith", objLocal.SelectSingleNode("//EMR:Record/EMR:LastName", Nsm()).InnerText)

        ' The simple form keeps the root in the Response namespace but writes inner elements with
        ' no prefix, so LastName is found by local-name() and its Name has no prefix.
        Dim objSimple As XmlDocument = objResponse.GetXML(xmlOutputFormat.SimpleXML)
        Assert.Equal("EMR", objSimple.DocumentElement.Name)
        Assert.Equal(ResponseNamespace, objSimple.DocumentElement.NamespaceURI)
        Dim objLastName As XmlNode = objSimple.SelectSingleNode("//*[local-name()='LastName']")
        Assert.Equal("LastName", objLastName.Name)
        Assert.Equal("Smith", objLastName.InnerText)
    End Sub

    <Fact>
    Public Sub GetXMLWritesTheChosenDeclaration()
        Dim objResponse As xResponseEMR = PatientsResponse()

        ' With no arguments GetXML writes a UTF-8 declaration, eUtf16 writes UTF-16, and eNone
        ' writes none, so the root element becomes the first child.
        Assert.Equal("UTF-8", CType(objResponse.GetXML().FirstChild, XmlDeclaration).Encoding)
        Assert.Equal("UTF-16", CType(objResponse.GetXML(xmlOutputFormat.SimpleXML, xmlEncodingFormat.eUtf16).FirstChild, XmlDeclaration).Encoding)
        Assert.IsNotType(Of XmlDeclaration)(objResponse.GetXML(xmlOutputFormat.ComplexXMLLocal, xmlEncodingFormat.eNone).FirstChild)

        ' Preserve keeps the encoding of the document last read.
        Dim objInput As New XmlDocument
        objInput.LoadXml("<?xml version=""1.0"" encoding=""ISO-8859-1""?>" & objResponse.GetXML(xmlOutputFormat.ComplexXMLGlobal, xmlEncodingFormat.eNone).OuterXml)
        Assert.True(New xResponseEMR().LoadXML(objInput))
        Assert.Equal("ISO-8859-1", CType(objResponse.GetXML(xmlOutputFormat.ComplexXMLGlobal, xmlEncodingFormat.ePreserve).FirstChild, XmlDeclaration).Encoding)
    End Sub

    <Fact>
    Public Sub LoadXMLReadsEveryFormBack()
        Dim objResponse As xResponseEMR = PatientsResponse()
        ' A snapshot of the composed XML, so each reload can be compared with it character for
        ' character.
        Dim strWritten As String = objResponse.xmlNode.OuterXml

        ' Enum.GetValues walks every output format, so a format added to the enum is covered here
        ' without any change to the test.
        For Each enmFormat As xmlOutputFormat In [Enum].GetValues(GetType(xmlOutputFormat))
            Dim objLoaded As New xResponseEMR
            ' The format name is the assertion message, which shows which form failed to load.
            Assert.True(objLoaded.LoadXML(objResponse.GetXML(enmFormat)), enmFormat.ToString())
            Assert.Equal("inst", objLoaded.eGetPatients.eInstance.vString)
            Assert.Equal(10L, objLoaded.eGetPatients.eQuery.eRequest.eGetRecords.vPositiveInteger)
            Assert.Equal(Embedded, objLoaded.eGetPatients.ePatients.AnyXMLString)
            ' Every form reloads to the same composed XML, so the reader normalises all three
            ' layouts to one internal form.
            Assert.Equal(strWritten, objLoaded.xmlNode.OuterXml)
        Next

        ' Embedded XML in no namespace, with text outside ASCII, reads back unchanged too.
        Const strPlain As String = "<Record><LastName>Müller Жук</LastName></Record>"
        ' Changing AnyXMLString on the existing object is enough for the next GetXML to write the
        ' new content.
        objResponse.eGetPatients.ePatients.AnyXMLString = strPlain
        For Each enmFormat As xmlOutputFormat In [Enum].GetValues(GetType(xmlOutputFormat))
            Dim objLoaded As New xResponseEMR
            Assert.True(objLoaded.LoadXML(objResponse.GetXML(enmFormat)), enmFormat.ToString())
            Assert.Equal(strPlain, objLoaded.eGetPatients.ePatients.AnyXMLString)
        Next
    End Sub

    <Fact>
    Public Sub LoadXMLReadsHybridAndEmptyEmbeddedElements()
        Dim objHybrid As New XmlDocument
        ' A prefixed root with an unprefixed section in a default namespace, so loading has to
        ' match elements by namespace and local name rather than by prefix.
        objHybrid.LoadXml("<Response:EMR xmlns:Response=""" & ResponseNamespace & """><GetPatients xmlns=""" & EMRNamespace & """><Instance>hybrid</Instance></GetPatients></Response:EMR>")
        Dim objLoaded As New xResponseEMR
        Assert.True(objLoaded.LoadXML(objHybrid))
        Assert.Equal("hybrid", objLoaded.eGetPatients.eInstance.vString)

        ' A get with no result: its embedded-XML element is there and empty.
        Dim objEmpty As New xResponseEMR
        objEmpty.eGetPatients.eInstance.vString = "none"
        ' A fresh section already holds its embedded-XML element without any assignment.
        Assert.NotNull(objEmpty.eGetPatients.ePatients)
        objLoaded = New xResponseEMR
        Assert.True(objLoaded.LoadXML(objEmpty.GetXML()))
        Assert.Equal("none", objLoaded.eGetPatients.eInstance.vString)
        ' Equal outer XML shows that the empty embedded element survives the round trip.
        Assert.Equal(objEmpty.xmlNode.OuterXml, objLoaded.xmlNode.OuterXml)
    End Sub

    <Fact>
    Public Sub ValidateChecksTheResponseAgainstTheSchema()
        Dim objResponse As xResponseEMR = PatientsResponse()
        ' A value that the enumeration setter accepts.
        objResponse.aKeyCase = "Title"
        ' Message is "Success" for a valid document and otherwise carries the validator's text,
        ' which names the offending attribute.
        Assert.Equal("Success", objResponse.Validate(SchemaPath).Message)

        ' Validate checks the live element, so an attribute set straight on xmlNode is what it
        ' rejects.
        objResponse.xmlNode.SetAttribute("Undeclared", "1")
        Assert.Contains("Undeclared", objResponse.Validate(SchemaPath).Message)
    End Sub

    <Fact>
    Public Sub SaveToRepositoryWritesTheDatedFileAndValidateQuickChecksIt()
        Dim strRoot As String = NewFolder()
        Dim objResponse As xResponseEMR = PatientsResponse()

        ' The file goes under root\yyyy\MM\dd and is named
        ' name_yyyy_MM_dd_HH_mm_ss_fff_suffix.xml, to the millisecond.
        Dim strSaved As String = objResponse.SaveToRepository(strRoot, "Note", "Out")
        ' In a .NET date format "\\" is an escaped backslash, so each "\\\\" yields two
        ' backslashes, which the regex reads as one literal backslash between the date folders.
        Assert.Matches("^" & Regex.Escape(strRoot) & "\\" & Now.ToString("yyyy\\\\MM\\\\dd") & "\\Note_" & Now.ToString("yyyy_MM_dd") & "_\d\d_\d\d_\d\d_\d{3}_Out\.xml$", strSaved)
        Assert.True(File.Exists(strSaved))
        ' Both the DOM and SAX paths validate the file on disk and report Success the same way.
        Assert.Equal("Success", objResponse.ValidateQuick(strSaved, SchemaPath, ValidateQuickMethod.DOM).Message)
        Assert.Equal("Success", objResponse.ValidateQuick(strSaved, SchemaPath, ValidateQuickMethod.SAX).Message)

        objResponse.xmlNode.SetAttribute("Undeclared", "1")
        ' Without a suffix the file is still written and its path returned.
        Dim strInvalid As String = objResponse.SaveToRepository(strRoot, "Bad")
        Assert.Contains("Undeclared", objResponse.ValidateQuick(strInvalid, SchemaPath, ValidateQuickMethod.DOM).Message)
        Assert.Contains("Undeclared", objResponse.ValidateQuick(strInvalid, SchemaPath, ValidateQuickMethod.SAX).Message)

        ' A missing root folder is not created; SaveToRepository throws with this message prefix.
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Function() objResponse.SaveToRepository(Path.Combine(strRoot, "missing"), "Note"))
        Assert.StartsWith("Repository does not exist", ex.Message)
    End Sub

    <Fact>
    Public Sub DebugXMLOpensTheWrittenFileInTheViewer()
        Dim strFolder As String = NewFolder()
        Dim strViewer As String = Path.Combine(strFolder, "viewer.sh")
        Dim strSeen As String = Path.Combine(strFolder, "seen.txt")
        ' The script writes its argument to a temporary file and then renames it, so the polling
        ' loop never reads a half-written path.
        File.WriteAllText(strViewer, "#!/bin/sh" & vbLf & "echo ""$1"" > " & strSeen & ".tmp && mv " & strSeen & ".tmp " & strSeen & vbLf)
        ' The script needs the execute bit before it can be started as a program, so the test
        ' assumes a Unix shell.
        Process.Start("chmod", "+x " & strViewer).WaitForExit()

        ' DebugXML writes the XML to a file, starts the viewer with that file's path and returns
        ' without waiting, hence the polling below.
        PatientsResponse().DebugXML(xmlDebugApp.CustomDebugApp, strViewer)

        ' Polls every 100 ms, for at most 20 seconds.
        Dim dtmEnd As Date = Now.AddSeconds(20)
        While Not File.Exists(strSeen) AndAlso Now < dtmEnd
            Threading.Thread.Sleep(100)
        End While
        Dim strOpened As String = File.ReadAllText(strSeen).Trim()
        Assert.EndsWith(".xml", strOpened)
        Dim objOpened As New XmlDocument
        ' Loading the file the viewer was given proves it holds the composed response.
        objOpened.Load(strOpened)
        Assert.Equal("Smith", objOpened.SelectSingleNode("//EMR:LastName", Nsm()).InnerText)

        ' With no DebugAppPath, the custom viewer choice throws this exact message.
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() PatientsResponse().DebugXML(xmlDebugApp.CustomDebugApp))
        Assert.Equal("DebugAppPath property is not set", ex.Message)
    End Sub

End Class
