' Builds and parses the EMR-prefixed GetTemplates XML element, keeping it in a private XmlDocument
' together with seven optional typed child part objects. The attribute properties read and write
' the root element directly. Child parts live only as objects until the xmlNode getter calls
' GenerateXML, which discards the root's element children and rebuilds them from whichever parts
' are set. LoadXMLNode goes the other way: it swaps in an imported copy of a given node as the
' document root, and LoadNodes rebinds each part to its matching child. The attribute and part
' properties call InitElement first, so a root exists before they touch it.
Option Explicit On

Imports System.Xml

Public Class xEMRGetTemplates
''' <summary>
''' Prefix for the root element's qualified name; New sets it to EMR, and an empty value makes
''' InitElement create an unprefixed element instead.
''' </summary>
Private mvarNamespacePrefix As String
Private mvarNamespace As String
Private mvarClsNamespace As String
Private mvarClsSchemaName As String
''' <summary>
''' Root element of mvarXMLDOM. InitElement creates it when it is Nothing, and LoadNodes replaces it
''' with the loaded document element.
''' </summary>
Private mvarXMLElement As XmlElement
''' <summary>
''' Owning document for the root and for every node that GenerateXML creates or imports; InitDOM
''' creates it once, from New.
''' </summary>
Private mvarXMLDOM As XmlDocument
Private mvarIsEmpty As Boolean
    Private iStatus As Integer

    ''' <summary>
    ''' One field per optional child element. A field that is Nothing means the element is absent:
    ''' GenerateXML skips it, and LoadNodes sets it to Nothing when the loaded XML lacks that child.
    ''' </summary>
    Private mvareTemplates As xEMRTemplates
    Private mvareTemplatesNamespace As xEMRTemplatesNamespace
    Private mvareInstance As xEMRInstance
    Private mvareRunMode As xEMRRunMode
    Private mvareErrorStatus As xEMRErrorStatus
    Private mvareErrorMessage As xEMRErrorMessage
    Private mvareQuery As xEMRQuery

Public ReadOnly Property ClsNamespace() As String
    Get
        ClsNamespace = mvarClsNamespace
    End Get
End Property
Public ReadOnly Property NamespacePrefix() As String
    Get
        NamespacePrefix = mvarNamespacePrefix
    End Get
End Property

Private Sub InitElement()
' The root is created only once; after LoadNodes has bound a loaded element, this does nothing.
' With prefix EMR and schema name GetTemplates, the qualified name is EMR:GetTemplates in the
' class namespace.
If mvarXMLElement Is Nothing Then
If mvarNamespacePrefix = "" Then
mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
Else
mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
End If
' Appending makes the element the document element, which LoadXMLNode removes before importing a
' replacement.
mvarXMLDOM.AppendChild(mvarXMLElement)
End If
End Sub
Public ReadOnly Property xmlNode() As XmlElement
    Get
' Every read regenerates the child elements from the current part objects, so later changes to a
' part show up only after another read.
GenerateXML()
xmlNode = mvarXMLElement
End Get
End Property

''' <summary>
''' Returns True when the import and part loading finish, and False on any exception. Passing
''' Nothing leaves the document without a root, so LoadNodes fails on the missing element and the
''' result is False; the old root is already gone by then.
''' </summary>
Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
Try
With mvarXMLDOM
If Not (.DocumentElement Is Nothing) Then
' The old root must be removed first because an XmlDocument allows only one document element.
.RemoveChild(.DocumentElement)
End If
If Not (objXMLNode Is Nothing) Then
' ImportNode with deep set to True copies the node and its subtree into this document, so the
' caller's node is neither moved nor changed.
.AppendChild(.ImportNode(objXMLNode, True))
End If
LoadNodes()
End With
LoadXMLNode = True
Catch ex As Exception
LoadXMLNode = False
End Try
End Function
Public Sub New()
    MyBase.New()
    ' The document must exist before any property runs InitElement.
    InitDOM()
    mvarNamespacePrefix = "EMR"
    mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
    mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
    mvarClsSchemaName = "GetTemplates"
End Sub
Private Sub InitDOM()
    mvarXMLDOM = New XmlDocument
End Sub
Private Sub GenerateXML()
    Dim xNodes As XmlNodeList
    Dim xNode As XmlNode
    Dim xNewNode As XmlNode
    Dim xAttribute As XmlAttribute
    Dim xChildNode As XmlNode

    ' Ensures a root exists even when no attribute or part was ever set, so an empty GetTemplates
    ' element is still returned.
    InitElement()
'Delete any nodes under GetTemplates element
xNodes = mvarXMLElement.SelectNodes("./*")
For Each xNode In xNodes
    mvarXMLElement.RemoveChild(xNode)
Next
xNodes = Nothing

If Not (mvareTemplates Is Nothing) Then
' Each part is written as a new EMR-prefixed element in the part's own ClsNamespace. The part's
' attributes and deep-copied children are then copied under that element; the part's own element
' is never inserted. Parts always appear in this fixed order: Templates, TemplatesNamespace,
' Instance, RunMode, ErrorStatus, ErrorMessage, Query.
xNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR" & ":" & "Templates", mvareTemplates.ClsNamespace))
For Each xAttribute In mvareTemplates.xmlNode.Attributes
xNewNode.Attributes.SetNamedItem(xAttribute.Clone())
Next
For Each xChildNode In mvareTemplates.xmlNode.ChildNodes
' ImportNode brings the child into this document so it can be appended here.
xNewNode.AppendChild(mvarXMLDOM.ImportNode(xChildNode.CloneNode(True), True))
Next
xNewNode = Nothing
End If

If Not (mvareTemplatesNamespace Is Nothing) Then
xNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR" & ":" & "TemplatesNamespace", mvareTemplatesNamespace.ClsNamespace))
For Each xAttribute In mvareTemplatesNamespace.xmlNode.Attributes
xNewNode.Attributes.SetNamedItem(xAttribute.Clone())
Next
For Each xChildNode In mvareTemplatesNamespace.xmlNode.ChildNodes
xNewNode.AppendChild(mvarXMLDOM.ImportNode(xChildNode.CloneNode(True), True))
Next
xNewNode = Nothing
End If

If Not (mvareInstance Is Nothing) Then
xNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR" & ":" & "Instance", mvareInstance.ClsNamespace))
For Each xAttribute In mvareInstance.xmlNode.Attributes
xNewNode.Attributes.SetNamedItem(xAttribute.Clone())
Next
For Each xChildNode In mvareInstance.xmlNode.ChildNodes
xNewNode.AppendChild(mvarXMLDOM.ImportNode(xChildNode.CloneNode(True), True))
Next
xNewNode = Nothing
End If

If Not (mvareRunMode Is Nothing) Then
xNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR" & ":" & "RunMode", mvareRunMode.ClsNamespace))
For Each xAttribute In mvareRunMode.xmlNode.Attributes
xNewNode.Attributes.SetNamedItem(xAttribute.Clone())
Next
For Each xChildNode In mvareRunMode.xmlNode.ChildNodes
xNewNode.AppendChild(mvarXMLDOM.ImportNode(xChildNode.CloneNode(True), True))
Next
xNewNode = Nothing
End If

If Not (mvareErrorStatus Is Nothing) Then
xNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR" & ":" & "ErrorStatus", mvareErrorStatus.ClsNamespace))
For Each xAttribute In mvareErrorStatus.xmlNode.Attributes
xNewNode.Attributes.SetNamedItem(xAttribute.Clone())
Next
For Each xChildNode In mvareErrorStatus.xmlNode.ChildNodes
xNewNode.AppendChild(mvarXMLDOM.ImportNode(xChildNode.CloneNode(True), True))
Next
xNewNode = Nothing
End If

If Not (mvareErrorMessage Is Nothing) Then
xNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR" & ":" & "ErrorMessage", mvareErrorMessage.ClsNamespace))
For Each xAttribute In mvareErrorMessage.xmlNode.Attributes
xNewNode.Attributes.SetNamedItem(xAttribute.Clone())
Next
For Each xChildNode In mvareErrorMessage.xmlNode.ChildNodes
xNewNode.AppendChild(mvarXMLDOM.ImportNode(xChildNode.CloneNode(True), True))
Next
xNewNode = Nothing
End If

If Not (mvareQuery Is Nothing) Then
xNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR" & ":" & "Query", mvareQuery.ClsNamespace))
For Each xAttribute In mvareQuery.xmlNode.Attributes
xNewNode.Attributes.SetNamedItem(xAttribute.Clone())
Next
For Each xChildNode In mvareQuery.xmlNode.ChildNodes
xNewNode.AppendChild(mvarXMLDOM.ImportNode(xChildNode.CloneNode(True), True))
Next
xNewNode = Nothing
End If

xChildNode = Nothing
xAttribute = Nothing
End Sub
Private Sub LoadNodes()
Dim oNode As XmlNode
Dim oNodeList As XmlNodeList
' Rebinds the root to the imported element, so later attribute reads and GenerateXML work on the
' loaded XML.
mvarXMLElement = mvarXMLDOM.DocumentElement
With mvarXMLElement
' The EMR prefix is resolved through NSManager. SelectSingleNode returns only the first matching
' child, so any further children with the same name are not loaded.
oNode = .SelectSingleNode("EMR:Templates", NSManager)
If Not (oNode Is Nothing) Then
' An existing part object is reused, not replaced. A part missing from the loaded XML drops its
' earlier object, so GenerateXML does not write it.
If mvareTemplates Is Nothing Then mvareTemplates = New xEMRTemplates
mvareTemplates.LoadXMLNode(oNode)
oNode = Nothing
Else
mvareTemplates = Nothing
End If
oNode = .SelectSingleNode("EMR:TemplatesNamespace", NSManager)
If Not (oNode Is Nothing) Then
If mvareTemplatesNamespace Is Nothing Then mvareTemplatesNamespace = New xEMRTemplatesNamespace
mvareTemplatesNamespace.LoadXMLNode(oNode)
oNode = Nothing
Else
mvareTemplatesNamespace = Nothing
End If
oNode = .SelectSingleNode("EMR:Instance", NSManager)
If Not (oNode Is Nothing) Then
If mvareInstance Is Nothing Then mvareInstance = New xEMRInstance
mvareInstance.LoadXMLNode(oNode)
oNode = Nothing
Else
mvareInstance = Nothing
End If
oNode = .SelectSingleNode("EMR:RunMode", NSManager)
If Not (oNode Is Nothing) Then
If mvareRunMode Is Nothing Then mvareRunMode = New xEMRRunMode
mvareRunMode.LoadXMLNode(oNode)
oNode = Nothing
Else
mvareRunMode = Nothing
End If
oNode = .SelectSingleNode("EMR:ErrorStatus", NSManager)
If Not (oNode Is Nothing) Then
If mvareErrorStatus Is Nothing Then mvareErrorStatus = New xEMRErrorStatus
mvareErrorStatus.LoadXMLNode(oNode)
oNode = Nothing
Else
mvareErrorStatus = Nothing
End If
oNode = .SelectSingleNode("EMR:ErrorMessage", NSManager)
If Not (oNode Is Nothing) Then
If mvareErrorMessage Is Nothing Then mvareErrorMessage = New xEMRErrorMessage
mvareErrorMessage.LoadXMLNode(oNode)
oNode = Nothing
Else
mvareErrorMessage = Nothing
End If
oNode = .SelectSingleNode("EMR:Query", NSManager)
If Not (oNode Is Nothing) Then
If mvareQuery Is Nothing Then mvareQuery = New xEMRQuery
mvareQuery.LoadXMLNode(oNode)
oNode = Nothing
Else
mvareQuery = Nothing
End If
End With
    oNodeList = Nothing
    oNode = Nothing
End Sub
Public Property aID() As Object
    Get
    InitElement()
' GetAttribute returns an empty string when ID is absent, so callers can't tell an absent
' attribute from an empty one.
aID = mvarXMLElement.GetAttribute("ID")
    End Get
    Set(ByVal Value As Object)
    InitElement()
' The value goes through CStr before it is written; for example, the number 42 is stored as "42".
mvarXMLElement.SetAttribute("ID", CStr(Value))
    End Set
End Property
Public Property aClass() As Object
    Get
    InitElement()
aClass = mvarXMLElement.GetAttribute("Class")
    End Get
    Set(ByVal Value As Object)
    InitElement()
mvarXMLElement.SetAttribute("Class", CStr(Value))
    End Set
End Property
Public Property aAlias() As Object
    Get
    InitElement()
aAlias = mvarXMLElement.GetAttribute("Alias")
    End Get
    Set(ByVal Value As Object)
    InitElement()
mvarXMLElement.SetAttribute("Alias", CStr(Value))
    End Set
End Property
Public Property aKey() As Object
    Get
    InitElement()
aKey = mvarXMLElement.GetAttribute("Key")
    End Get
    Set(ByVal Value As Object)
    InitElement()
mvarXMLElement.SetAttribute("Key", CStr(Value))
    End Set
End Property
Public Property aKeyCase() As Object
    Get
    InitElement()
aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
    End Get
    Set(ByVal Value As Object)
    'Supported values:
    '  Title
    '  Lower
    '  Upper
    '  Mixed
    InitElement()
' Only Title, Lower, Upper and Mixed pass. Any other value raises an error only when
' mvarSTValidations is set; otherwise it is still written below.
Select Case Value
Case "Title"
Case "Lower"
Case "Upper"
Case "Mixed"
Case Else
If mvarSTValidations Then
    Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGetTemplates.aKeyCase", "Invalid enumeration value '" + Value + "'" _
        + " for element " + mvarXMLElement.LocalName)
End If
End Select
mvarXMLElement.SetAttribute("KeyCase", CStr(Value))
    End Set
End Property
Public Property aType() As Object
    Get
    InitElement()
aType = mvarXMLElement.GetAttribute("Type")
    End Get
    Set(ByVal Value As Object)
    InitElement()
mvarXMLElement.SetAttribute("Type", CStr(Value))
    End Set
End Property
Public Property aSubtype() As Object
    Get
    InitElement()
aSubtype = mvarXMLElement.GetAttribute("Subtype")
    End Get
    Set(ByVal Value As Object)
    InitElement()
mvarXMLElement.SetAttribute("Subtype", CStr(Value))
    End Set
End Property
Public Property ahref() As Object
    Get
    InitElement()
ahref = mvarXMLElement.GetAttribute("href")
    End Get
    Set(ByVal Value As Object)
    InitElement()
mvarXMLElement.SetAttribute("href", CStr(Value))
    End Set
End Property

    ''' <summary>
    ''' Reading a part creates an empty one when none is set, which makes GenerateXML emit that
    ''' element from then on. Assigning Nothing removes the part from the output.
    ''' </summary>
    Public Property eTemplates() As xEMRTemplates
        Get
        InitElement()
        If mvareTemplates Is Nothing Then mvareTemplates = New xEMRTemplates
        eTemplates = mvareTemplates
        End Get
        Set(ByVal objNewValue As xEMRTemplates)
        InitElement()
        mvareTemplates = objNewValue
        End Set
    End Property
    Public Property eTemplatesNamespace() As xEMRTemplatesNamespace
        Get
        InitElement()
        If mvareTemplatesNamespace Is Nothing Then mvareTemplatesNamespace = New xEMRTemplatesNamespace
        eTemplatesNamespace = mvareTemplatesNamespace
        End Get
        Set(ByVal objNewValue As xEMRTemplatesNamespace)
        InitElement()
        mvareTemplatesNamespace = objNewValue
        End Set
    End Property
    Public Property eInstance() As xEMRInstance
        Get
        InitElement()
        If mvareInstance Is Nothing Then mvareInstance = New xEMRInstance
        eInstance = mvareInstance
        End Get
        Set(ByVal objNewValue As xEMRInstance)
        InitElement()
        mvareInstance = objNewValue
        End Set
    End Property
    Public Property eRunMode() As xEMRRunMode
        Get
        InitElement()
        If mvareRunMode Is Nothing Then mvareRunMode = New xEMRRunMode
        eRunMode = mvareRunMode
        End Get
        Set(ByVal objNewValue As xEMRRunMode)
        InitElement()
        mvareRunMode = objNewValue
        End Set
    End Property
    Public Property eErrorStatus() As xEMRErrorStatus
        Get
        InitElement()
        If mvareErrorStatus Is Nothing Then mvareErrorStatus = New xEMRErrorStatus
        eErrorStatus = mvareErrorStatus
        End Get
        Set(ByVal objNewValue As xEMRErrorStatus)
        InitElement()
        mvareErrorStatus = objNewValue
        End Set
    End Property
    Public Property eErrorMessage() As xEMRErrorMessage
        Get
        InitElement()
        If mvareErrorMessage Is Nothing Then mvareErrorMessage = New xEMRErrorMessage
        eErrorMessage = mvareErrorMessage
        End Get
        Set(ByVal objNewValue As xEMRErrorMessage)
        InitElement()
        mvareErrorMessage = objNewValue
        End Set
    End Property
    Public Property eQuery() As xEMRQuery
        Get
        InitElement()
        If mvareQuery Is Nothing Then mvareQuery = New xEMRQuery
        eQuery = mvareQuery
        End Get
        Set(ByVal objNewValue As xEMRQuery)
        InitElement()
        mvareQuery = objNewValue
        End Set
    End Property

End Class
