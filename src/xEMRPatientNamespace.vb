''' <summary>
''' Three classes each wrap one XML element (PatientNamespace, PatientID and Patient) inside a
''' private XmlDocument, so callers read and write its attributes and text through properties
''' instead of DOM calls. Every accessor first calls InitElement, which creates the element on first
''' use and makes it the document root. LoadXMLNode instead replaces that root with an imported copy
''' of a caller's node and points the element field at it. The xmlNode property returns the live
''' element after GenerateXML strips its child elements, so attributes and text survive but nested
''' elements do not. Patient adds two properties that store arbitrary XML as Base64 text inside its
''' element.
''' </summary>
Public Class xEMRPatientNamespace
Private mvarNamespacePrefix as String
Private mvarNamespace as String
Private mvarClsNamespace as String
Private mvarClsSchemaName as String
''' <summary>
''' The element every property reads and writes. While it is Nothing, the next accessor call creates
''' it. After LoadXMLNode it is the imported root.
''' </summary>
Private mvarXMLElement as System.Xml.XmlElement
''' <summary>
''' Private document that owns the element. As an XmlDocument it can hold only one root element,
''' which is why InitElement appends only when the field is Nothing.
''' </summary>
Private mvarXMLDOM as System.Xml.XmlDocument
''' <summary>
''' Set by the vString setter to choose between assigning InnerXml and InnerText.
''' </summary>
Private mvarIsEmpty as Boolean
Private iStatus as Integer
Public ReadOnly Property ClsNamespace as String
Get
ClsNamespace = mvarClsNamespace
End Get
End Property
Public ReadOnly Property NamespacePrefix as String
Get
NamespacePrefix = mvarNamespacePrefix
End Get
End Property
''' <summary>
''' Lazy creation shared by every accessor. With the "EMR" prefix the qualified name becomes
''' "EMR:PatientNamespace" in the class namespace. An empty prefix gives an unprefixed element in
''' the same namespace.
''' </summary>
Private Sub InitElement()
If mvarXMLElement is Nothing Then
If mvarNamespacePrefix = "" Then
mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element,mvarClsSchemaName,mvarClsNamespace)
Else
mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element,mvarNamespacePrefix & ":" & mvarClsSchemaName,mvarClsNamespace)
End If
' Makes the new element the document root. A second call finds the field set and skips this step,
' so a second root is never appended.
mvarXMLDOM.AppendChild(mvarXMLElement)
End If
End Sub
''' <summary>
''' Returns the live element, not a copy. Inserting it into another document needs ImportNode,
''' because its owner stays this class's XmlDocument.
''' </summary>
Public ReadOnly Property xmlNode () as System.Xml.XmlElement
Get
Call GenerateXML()
xmlNode = mvarXMLElement
End Get
End Property
''' <summary>
''' Replaces the whole content with a deep copy of the given node. Returns False if any DOM call
''' throws, for example when the node cannot be imported or appended as a root.
''' </summary>
Public Function LoadXMLNode(ByRef objXMLNode as System.Xml.XmlNode) as Boolean
Try
With mvarXMLDOM
' The old root must go first, because the document refuses a second root element.
If Not (.DocumentElement is Nothing) Then
.RemoveChild(.DocumentElement)
End If
' Passing Nothing leaves the document empty. LoadNodes then sets the element field to Nothing, and
' the next accessor builds a fresh, empty element.
If Not (objXMLNode is Nothing) Then .AppendChild(.ImportNode(objXMLNode,True))
' Rebinds the element field to the imported root so later property calls act on the loaded data.
Call LoadNodes()
End With
LoadXMLNode = True
Catch objException As Exception
LoadXMLNode = False
End Try
End Function
''' <summary>
''' Only fixes names here. The element itself is created lazily by the first accessor or replaced by
''' LoadXMLNode.
''' </summary>
Public Sub New()
call InitDOM()
mvarNamespacePrefix = "EMR"
mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
mvarClsSchemaName = "PatientNamespace"
end sub
Private Sub InitDOM()
mvarXMLDOM = New System.Xml.XmlDocument
End Sub
Private Sub GenerateXML()
Call InitElement()
Dim oChildNodeList as System.Xml.XmlNodeList
Dim oChildNode as System.Xml.XmlNode
Dim oAttribute as System.Xml.XmlAttribute
' SelectNodes returns a snapshot list, so removing nodes while looping over it does not skip
' entries.
oChildNodeList = mvarXMLElement.SelectNodes("./*")
For Each oChildNode in oChildNodeList
mvarXMLElement.RemoveChild(oChildNode)
Next
oChildNodeList = Nothing
oChildNode = Nothing
oAttribute = Nothing
End Sub
Private Sub LoadNodes()
mvarXMLElement = mvarXMLDOM.DocumentElement
End Sub
''' <summary>
''' Each attribute property reads with GetAttribute, which gives an empty string for a missing
''' attribute, and writes with SetAttribute, which adds or overwrites it.
''' </summary>
Public Property aID() As Object
Get
call InitElement()
aID = mvarXMLElement.GetAttribute("ID")
End Get
Set(ByVal value As Object)
Call InitElement()
mvarXMLElement.SetAttribute("ID",value)
End Set
End Property
Public Property aClass() As Object
Get
call InitElement()
aClass = mvarXMLElement.GetAttribute("Class")
End Get
Set(ByVal value As Object)
Call InitElement()
mvarXMLElement.SetAttribute("Class",value)
End Set
End Property
Public Property aAlias() As Object
Get
call InitElement()
aAlias = mvarXMLElement.GetAttribute("Alias")
End Get
Set(ByVal value As Object)
Call InitElement()
mvarXMLElement.SetAttribute("Alias",value)
End Set
End Property
Public Property aKey() As Object
Get
call InitElement()
aKey = mvarXMLElement.GetAttribute("Key")
End Get
Set(ByVal value As Object)
Call InitElement()
mvarXMLElement.SetAttribute("Key",value)
End Set
End Property
Public Property aKeyCase() As Object
Get
call InitElement()
aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
End Get
Set(ByVal value As Object)
Call InitElement()
' The four listed values pass silently. Any other value raises an error only while
' mvarSTValidations is true. Otherwise, for example with "Camel", it is still written to the
' attribute below.
Select Case value
Case "Title","Lower","Upper","Mixed"
Case Else
If mvarSTValidations Then
Err.Raise(vbObjectError + INVALIDENUMVALUE,".xEMRPatientNamespace.aKeyCase","Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
End If
End Select
mvarXMLElement.SetAttribute("KeyCase",value)
End Set
End Property
Public Property aType() As Object
Get
call InitElement()
aType = mvarXMLElement.GetAttribute("Type")
End Get
Set(ByVal value As Object)
Call InitElement()
mvarXMLElement.SetAttribute("Type",value)
End Set
End Property
Public Property aSubtype() As Object
Get
call InitElement()
aSubtype = mvarXMLElement.GetAttribute("Subtype")
End Get
Set(ByVal value As Object)
Call InitElement()
mvarXMLElement.SetAttribute("Subtype",value)
End Set
End Property
Public Property ahref() As Object
Get
call InitElement()
ahref = mvarXMLElement.GetAttribute("href")
End Get
Set(ByVal value As Object)
Call InitElement()
mvarXMLElement.SetAttribute("href",value)
End Set
End Property
''' <summary>
''' Reading returns the concatenated text of the element and all its descendants.
''' </summary>
Public Property vString() As string
Get
call InitElement()
vString = mvarXMLElement.InnerText
End Get
Set(ByVal value As string)
Call InitElement()
' Nothing and "" both clear the element's content. "" goes through InnerXml, which removes all
' children. Nothing goes through InnerText, which replaces the children with no text.
If Not (value Is Nothing) Then
If value.Length = 0 Or value = "" Then
mvarIsEmpty = True
Else
mvarIsEmpty = False
End If
Else
mvarIsEmpty = False
End If
If mvarIsEmpty Then
mvarXMLElement.InnerXml = value
Else
' InnerText escapes markup, so "a<b" is stored as a text node and serializes as "a&lt;b", not as
' an element.
mvarXMLElement.InnerText = value
End If
End Set
End Property
End Class
''' <summary>
''' Same structure as xEMRPatientNamespace, bound to a "PatientID" element. Changes to the shared
''' logic must be repeated in each class.
''' </summary>
Public Class xEMRPatientID
Private mvarNamespacePrefix as String
Private mvarNamespace as String
Private mvarClsNamespace as String
Private mvarClsSchemaName as String
Private mvarXMLElement as System.Xml.XmlElement
Private mvarXMLDOM as System.Xml.XmlDocument
Private mvarIsEmpty as Boolean
Private iStatus as Integer
Public ReadOnly Property ClsNamespace as String
Get
ClsNamespace = mvarClsNamespace
End Get
End Property
Public ReadOnly Property NamespacePrefix as String
Get
NamespacePrefix = mvarNamespacePrefix
End Get
End Property
Private Sub InitElement()
If mvarXMLElement is Nothing Then
If mvarNamespacePrefix = "" Then
mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element,mvarClsSchemaName,mvarClsNamespace)
Else
mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element,mvarNamespacePrefix & ":" & mvarClsSchemaName,mvarClsNamespace)
End If
mvarXMLDOM.AppendChild(mvarXMLElement)
End If
End Sub
Public ReadOnly Property xmlNode () as System.Xml.XmlElement
Get
Call GenerateXML()
xmlNode = mvarXMLElement
End Get
End Property
Public Function LoadXMLNode(ByRef objXMLNode as System.Xml.XmlNode) as Boolean
Try
With mvarXMLDOM
If Not (.DocumentElement is Nothing) Then
.RemoveChild(.DocumentElement)
End If
If Not (objXMLNode is Nothing) Then .AppendChild(.ImportNode(objXMLNode,True))
Call LoadNodes()
End With
LoadXMLNode = True
Catch objException As Exception
LoadXMLNode = False
End Try
End Function
Public Sub New()
call InitDOM()
mvarNamespacePrefix = "EMR"
mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
mvarClsSchemaName = "PatientID"
end sub
Private Sub InitDOM()
mvarXMLDOM = New System.Xml.XmlDocument
End Sub
Private Sub GenerateXML()
Call InitElement()
Dim oChildNodeList as System.Xml.XmlNodeList
Dim oChildNode as System.Xml.XmlNode
Dim oAttribute as System.Xml.XmlAttribute
oChildNodeList = mvarXMLElement.SelectNodes("./*")
For Each oChildNode in oChildNodeList
mvarXMLElement.RemoveChild(oChildNode)
Next
oChildNodeList = Nothing
oChildNode = Nothing
oAttribute = Nothing
End Sub
Private Sub LoadNodes()
mvarXMLElement = mvarXMLDOM.DocumentElement
End Sub
Public Property aID() As Object
Get
call InitElement()
aID = mvarXMLElement.GetAttribute("ID")
End Get
Set(ByVal value As Object)
Call InitElement()
mvarXMLElement.SetAttribute("ID",value)
End Set
End Property
Public Property aClass() As Object
Get
call InitElement()
aClass = mvarXMLElement.GetAttribute("Class")
End Get
Set(ByVal value As Object)
Call InitElement()
mvarXMLElement.SetAttribute("Class",value)
End Set
End Property
Public Property aAlias() As Object
Get
call InitElement()
aAlias = mvarXMLElement.GetAttribute("Alias")
End Get
Set(ByVal value As Object)
Call InitElement()
mvarXMLElement.SetAttribute("Alias",value)
End Set
End Property
Public Property aKey() As Object
Get
call InitElement()
aKey = mvarXMLElement.GetAttribute("Key")
End Get
Set(ByVal value As Object)
Call InitElement()
mvarXMLElement.SetAttribute("Key",value)
End Set
End Property
Public Property aKeyCase() As Object
Get
call InitElement()
aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
End Get
Set(ByVal value As Object)
Call InitElement()
Select Case value
Case "Title","Lower","Upper","Mixed"
Case Else
If mvarSTValidations Then
Err.Raise(vbObjectError + INVALIDENUMVALUE,".xEMRPatientID.aKeyCase","Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
End If
End Select
mvarXMLElement.SetAttribute("KeyCase",value)
End Set
End Property
Public Property aType() As Object
Get
call InitElement()
aType = mvarXMLElement.GetAttribute("Type")
End Get
Set(ByVal value As Object)
Call InitElement()
mvarXMLElement.SetAttribute("Type",value)
End Set
End Property
Public Property aSubtype() As Object
Get
call InitElement()
aSubtype = mvarXMLElement.GetAttribute("Subtype")
End Get
Set(ByVal value As Object)
Call InitElement()
mvarXMLElement.SetAttribute("Subtype",value)
End Set
End Property
Public Property ahref() As Object
Get
call InitElement()
ahref = mvarXMLElement.GetAttribute("href")
End Get
Set(ByVal value As Object)
Call InitElement()
mvarXMLElement.SetAttribute("href",value)
End Set
End Property
Public Property vString() As string
Get
call InitElement()
vString = mvarXMLElement.InnerText
End Get
Set(ByVal value As string)
Call InitElement()
If Not (value Is Nothing) Then
If value.Length = 0 Or value = "" Then
mvarIsEmpty = True
Else
mvarIsEmpty = False
End If
Else
mvarIsEmpty = False
End If
If mvarIsEmpty Then
mvarXMLElement.InnerXml = value
Else
mvarXMLElement.InnerText = value
End If
End Set
End Property
End Class
''' <summary>
''' Same structure again, bound to a "Patient" element, plus AnyXMLNode and AnyXMLString, which
''' embed a whole XML fragment as Base64 text.
''' </summary>
Public Class xEMRPatient
Private mvarNamespacePrefix as String
Private mvarNamespace as String
Private mvarClsNamespace as String
Private mvarClsSchemaName as String
Private mvarXMLElement as System.Xml.XmlElement
Private mvarXMLDOM as System.Xml.XmlDocument
Private mvarIsEmpty as Boolean
Private iStatus as Integer
Public ReadOnly Property ClsNamespace as String
Get
ClsNamespace = mvarClsNamespace
End Get
End Property
Public ReadOnly Property NamespacePrefix as String
Get
NamespacePrefix = mvarNamespacePrefix
End Get
End Property
Private Sub InitElement()
If mvarXMLElement is Nothing Then
If mvarNamespacePrefix = "" Then
mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element,mvarClsSchemaName,mvarClsNamespace)
Else
mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element,mvarNamespacePrefix & ":" & mvarClsSchemaName,mvarClsNamespace)
End If
mvarXMLDOM.AppendChild(mvarXMLElement)
End If
End Sub
Public ReadOnly Property xmlNode () as System.Xml.XmlElement
Get
Call GenerateXML()
xmlNode = mvarXMLElement
End Get
End Property
Public Function LoadXMLNode(ByRef objXMLNode as System.Xml.XmlNode) as Boolean
Try
With mvarXMLDOM
If Not (.DocumentElement is Nothing) Then
.RemoveChild(.DocumentElement)
End If
If Not (objXMLNode is Nothing) Then .AppendChild(.ImportNode(objXMLNode,True))
Call LoadNodes()
End With
LoadXMLNode = True
Catch objException As Exception
LoadXMLNode = False
End Try
End Function
Public Sub New()
call InitDOM()
mvarNamespacePrefix = "EMR"
mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
mvarClsSchemaName = "Patient"
end sub
Private Sub InitDOM()
mvarXMLDOM = New System.Xml.XmlDocument
End Sub
Private Sub GenerateXML()
Call InitElement()
Dim oChildNodeList as System.Xml.XmlNodeList
Dim oChildNode as System.Xml.XmlNode
Dim oAttribute as System.Xml.XmlAttribute
oChildNodeList = mvarXMLElement.SelectNodes("./*")
For Each oChildNode in oChildNodeList
mvarXMLElement.RemoveChild(oChildNode)
Next
oChildNodeList = Nothing
oChildNode = Nothing
oAttribute = Nothing
End Sub
Private Sub LoadNodes()
mvarXMLElement = mvarXMLDOM.DocumentElement
End Sub
Public Property aID() As Object
Get
call InitElement()
aID = mvarXMLElement.GetAttribute("ID")
End Get
Set(ByVal value As Object)
Call InitElement()
mvarXMLElement.SetAttribute("ID",value)
End Set
End Property
Public Property aClass() As Object
Get
call InitElement()
aClass = mvarXMLElement.GetAttribute("Class")
End Get
Set(ByVal value As Object)
Call InitElement()
mvarXMLElement.SetAttribute("Class",value)
End Set
End Property
Public Property aAlias() As Object
Get
call InitElement()
aAlias = mvarXMLElement.GetAttribute("Alias")
End Get
Set(ByVal value As Object)
Call InitElement()
mvarXMLElement.SetAttribute("Alias",value)
End Set
End Property
Public Property aKey() As Object
Get
call InitElement()
aKey = mvarXMLElement.GetAttribute("Key")
End Get
Set(ByVal value As Object)
Call InitElement()
mvarXMLElement.SetAttribute("Key",value)
End Set
End Property
Public Property aKeyCase() As Object
Get
call InitElement()
aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
End Get
Set(ByVal value As Object)
Call InitElement()
Select Case value
Case "Title","Lower","Upper","Mixed"
Case Else
If mvarSTValidations Then
Err.Raise(vbObjectError + INVALIDENUMVALUE,".xEMRPatient.aKeyCase","Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
End If
End Select
mvarXMLElement.SetAttribute("KeyCase",value)
End Set
End Property
Public Property aType() As Object
Get
call InitElement()
aType = mvarXMLElement.GetAttribute("Type")
End Get
Set(ByVal value As Object)
Call InitElement()
mvarXMLElement.SetAttribute("Type",value)
End Set
End Property
Public Property aSubtype() As Object
Get
call InitElement()
aSubtype = mvarXMLElement.GetAttribute("Subtype")
End Get
Set(ByVal value As Object)
Call InitElement()
mvarXMLElement.SetAttribute("Subtype",value)
End Set
End Property
Public Property ahref() As Object
Get
call InitElement()
ahref = mvarXMLElement.GetAttribute("href")
End Get
Set(ByVal value As Object)
Call InitElement()
mvarXMLElement.SetAttribute("href",value)
End Set
End Property
''' <summary>
''' Round trip with the setter: the element's text is decoded from Base64 to UTF-8 and parsed, and
''' the root of the parsed document is returned.
''' </summary>
Public Property AnyXMLNode() As System.Xml.XmlNode
Get
call InitElement()
Dim oAnyDOM as System.Xml.XmlDocument
Dim oImportedNode as System.Xml.XmlNode
oAnyDOM = New System.Xml.XmlDocument
' The text holds Base64 of the XML's UTF-8 bytes, as the setters write it. Empty or non-XML
' content makes LoadXml throw.
oAnyDOM.LoadXml(System.Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(mvarXMLElement.InnerText)))
' The clone still belongs to the temporary oAnyDOM, so callers must import it before inserting it
' into their own document.
oImportedNode = oAnyDOM.DocumentElement.CloneNode(True)
AnyXMLNode = oImportedNode
Exit Property
End Get
Set(ByVal value As System.Xml.XmlNode)
Call InitElement()
' Nothing is rejected with an exception rather than clearing the stored content.
If Not (value Is Nothing) Then
If TypeOf value Is System.Xml.XmlNode Or TypeOf value Is System.Xml.XmlElement Then
' Stores the node's full markup. For example, "<a/>" becomes the UTF-8 bytes 3C 61 2F 3E and is
' stored as "PGEvPg==". Base64 keeps angle brackets and encoding issues out of the element's text.
mvarXMLElement.InnerText = System.Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(value.OuterXml))
Else
Throw New Exception("Object value is not type of either XmlNode or XmlElement")
End If
Else
Throw New Exception("Object value is Nothing")
End If
End Set
End Property
''' <summary>
''' Returns the decoded markup string. Base64 text never contains ':', so content written by these
''' setters never starts with "Mixed:". Text with that prefix yields Nothing instead of a decode
''' attempt.
''' </summary>
Public Property AnyXMLString() As String
Get
call InitElement()
If Not (mvarXMLElement.InnerText.StartsWith("Mixed:")) Then
' Any other non-Base64 text, including the empty text of a new element, makes FromBase64String or
' GetString throw, which this getter does not catch.
AnyXMLString = System.Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(mvarXMLElement.InnerText))
Exit Property
Else
AnyXMLString = Nothing
End If
End Get
Set(ByVal Value As String)
Call InitElement()
Dim oXmlDoc as New System.Xml.XmlDocument
Try
' Nothing, empty or whitespace-only input leaves the stored content as it was.
If Value IsNot Nothing AndAlso Value.Trim.Length > 0 Then
' Parsing here only validates the input. The original string, not the parsed document, is what
' gets stored.
oXmlDoc.LoadXml(Value)
If Not (oXmlDoc.InnerXml = "") Then
' The input is stored byte for byte as given, so formatting and the XML declaration are kept.
mvarXMLElement.InnerText = System.Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Value))
Else
Throw New Exception("XmlString is not WelFormed")
End If
End If
Catch oExc as System.Xml.XmlException
' Parse errors are rethrown as a plain Exception with this message, so callers cannot catch
' XmlException or see its position details.
Throw New Exception("XmlString is not WelFormed")
End Try
End Set
End Property
End Class
