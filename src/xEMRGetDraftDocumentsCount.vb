' Two classes wrap one XML element each, named by an "EMR" prefix plus a schema name in a fixed
' class namespace, and each root owns a private XmlDocument. Attributes are read and written
' straight on the root element. Child elements are held as wrapper objects and serialized only
' when xmlNode is read: GenerateXML deletes the root's element children and rebuilds them from
' whichever wrappers are set. LoadXMLNode runs the other way, importing a node as the new root and
' letting LoadNodes create, reuse or drop each child wrapper to match it.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Xml

''' <summary>
''' Keeps the root element for a draft-documents-count response together with up to five child
''' wrappers: DocumentsCount, Instance, RunMode, ErrorStatus and ErrorMessage.
''' </summary>
Public Class xEMRGetDraftDocumentsCount
    ''' <summary>
    ''' Prefix for the root's qualified name; the constructor sets it to "EMR", and InitElement
    ''' leaves the prefix off when it is an empty string.
    ''' </summary>
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String

    ''' <summary>
    ''' Namespace used for the root element and handed to containing objects through ClsNamespace.
    ''' </summary>
    Private mvarClsNamespace As String
    ''' <summary>
    ''' Local name of the root element; with the "EMR" prefix the root becomes
    ''' "EMR:GetDraftDocumentsCount".
    ''' </summary>
    Private mvarClsSchemaName As String
    ''' <summary>
    ''' Root element, created lazily by InitElement or taken from the document element by LoadNodes;
    ''' all attribute properties read and write this node.
    ''' </summary>
    Private mvarXMLElement As System.Xml.XmlElement
    ''' <summary>
    ''' Private document that owns the root and every node GenerateXML builds, so nodes coming from
    ''' other documents must be imported into it.
    ''' </summary>
    Private mvarXMLDOM As System.Xml.XmlDocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer
    ''' <summary>
    ''' Child wrappers; Nothing means GenerateXML writes no element for that child.
    ''' </summary>
    Private mvareDocumentsCount As xEMRDocumentsCount
    Private mvareInstance As xEMRInstance
    Private mvareRunMode As xEMRRunMode
    Private mvareErrorStatus As xEMRErrorStatus
    Private mvareErrorMessage As xEMRErrorMessage

    ''' <summary>
    ''' Lets a containing object create this element in the matching namespace, as GenerateXML here
    ''' does with each child wrapper's ClsNamespace.
    ''' </summary>
    ReadOnly Property ClsNamespace() As String
        Get
            ClsNamespace = mvarClsNamespace
        End Get
    End Property

    ReadOnly Property NamespacePrefix() As String
        Get
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property

    ''' <summary>
    ''' Creates the root the first time it is needed; every property accessor calls this first, so
    ''' the object works whether or not anything has been loaded.
    ''' </summary>
    Private Sub InitElement()
        If (mvarXMLElement Is Nothing) Then
            ' An empty prefix gives an unprefixed name such as "GetDraftDocumentsCount" in the
            ' class namespace; otherwise the name is "EMR:GetDraftDocumentsCount".
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            ' The element becomes the document element. The guard above keeps this from running
            ' when a root already exists, because an XmlDocument accepts only one document
            ' element.
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub
    ''' <summary>
    ''' Serializes on every read, so the returned element always reflects the current wrappers; it
    ''' is the live root of this object's document, not a copy.
    ''' </summary>
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            Call GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Replaces this object's content with a deep import of the given node and returns True, or
    ''' returns False when any error is raised here or in LoadNodes.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
        On Error GoTo ProcError

        With mvarXMLDOM
            ' The old root must go first, because appending a second document element would fail.
            If (.DocumentElement Is Nothing) = False Then .RemoveChild(.DocumentElement)
            ' When Nothing is passed the document is left empty, so LoadNodes gets a null root,
            ' its first lookup raises, and the handler returns False with mvarXMLElement left as
            ' Nothing.
            If (objXMLNode Is Nothing) = False Then
                ' ImportNode with deep=True copies the node into this document, so the caller's
                ' node is neither moved nor changed.
                .AppendChild(.ImportNode(objXMLNode, True))
            End If
            ' Rebinds mvarXMLElement to the imported root and syncs the child wrappers with it.
            Call LoadNodes()
        End With
        LoadXMLNode = True
        Exit Function
ProcError:
        LoadXMLNode = False
    End Function

    ''' <summary>
    ''' The document has to exist before anything else; the root element itself is not built until
    ''' an accessor calls InitElement.
    ''' </summary>
    Public Sub New()
        InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "GetDraftDocumentsCount"
    End Sub

    ''' <summary>
    ''' Gives each instance its own document, so two instances never share nodes.
    ''' </summary>
    Private Sub InitDOM()
        mvarXMLDOM = New System.Xml.XmlDocument
    End Sub
    '    ******************************************************
    '    Relations
    '    ******************************************************
    Private Sub GenerateXML()
        ' Makes sure a root exists before its children are replaced.
        InitElement()
        Dim ChildNodes As System.Xml.XmlNodeList
        Dim objChildNode As System.Xml.XmlNode
        Dim objChildNode2 As System.Xml.XmlNode
        Dim objAttribute As System.Xml.XmlAttribute

        ChildNodes = mvarXMLElement.SelectNodes("./*")

        For Each objChildNode In ChildNodes
            mvarXMLElement.RemoveChild(objChildNode)
        Next objChildNode

        ChildNodes = Nothing

        ' Children are written in a fixed order, DocumentsCount, Instance, RunMode, ErrorStatus,
        ' ErrorMessage, whatever order they were set in. For example, with only Instance and
        ' ErrorStatus set the root gets those two elements, Instance first.
        If (mvareDocumentsCount Is Nothing) = False Then

            ' The element name always uses the literal "EMR:" prefix, whatever mvarNamespacePrefix
            ' holds, and takes its namespace from the child wrapper.
            objChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:DocumentsCount", mvareDocumentsCount.ClsNamespace))

            ' The wrapper's xmlNode is read here and again in the next loop, so its serialization
            ' runs twice for each child written.
            For Each objAttribute In mvareDocumentsCount.xmlNode.Attributes
                objChildNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next objAttribute

            ' Children of the wrapper's element belong to the wrapper's document, so each one is
            ' deep-cloned and then imported before it can be appended here.
            For Each objChildNode2 In mvareDocumentsCount.xmlNode.ChildNodes
                objChildNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode2.CloneNode(True), True))
            Next objChildNode2

            objChildNode = Nothing
        End If

        ' The Instance element is built the same way: a new element in the wrapper's namespace,
        ' copied attributes, then imported child nodes.
        If (mvareInstance Is Nothing) = False Then

            objChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))

            For Each objAttribute In mvareInstance.xmlNode.Attributes
                objChildNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next objAttribute

            For Each objChildNode2 In mvareInstance.xmlNode.ChildNodes
                objChildNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode2.CloneNode(True), True))
            Next objChildNode2

            objChildNode = Nothing
        End If

        ' RunMode follows the same pattern, placed after Instance.
        If (mvareRunMode Is Nothing) = False Then

            objChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))

            For Each objAttribute In mvareRunMode.xmlNode.Attributes
                objChildNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next objAttribute

            For Each objChildNode2 In mvareRunMode.xmlNode.ChildNodes
                objChildNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode2.CloneNode(True), True))
            Next objChildNode2

            objChildNode = Nothing
        End If

        ' ErrorStatus follows the same pattern.
        If (mvareErrorStatus Is Nothing) = False Then

            objChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))

            For Each objAttribute In mvareErrorStatus.xmlNode.Attributes
                objChildNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next objAttribute

            For Each objChildNode2 In mvareErrorStatus.xmlNode.ChildNodes
                objChildNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode2.CloneNode(True), True))
            Next objChildNode2

            objChildNode = Nothing
        End If

        ' ErrorMessage is written last.
        If (mvareErrorMessage Is Nothing) = False Then

            objChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))

            For Each objAttribute In mvareErrorMessage.xmlNode.Attributes
                objChildNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next objAttribute

            For Each objChildNode2 In mvareErrorMessage.xmlNode.ChildNodes
                objChildNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode2.CloneNode(True), True))
            Next objChildNode2

            objChildNode = Nothing
        End If


        objChildNode2 = Nothing
        objAttribute = Nothing
    End Sub

    ''' <summary>
    ''' Brings the child wrappers in line with the current document element; LoadXMLNode calls it
    ''' after importing, and it needs that import to have left a root.
    ''' </summary>
    Private Sub LoadNodes()
        Dim objParentNode As System.Xml.XmlElement
        Dim objChildNode As System.Xml.XmlNode
        Dim ChildNodes As System.Xml.XmlNodeList

        ' From here on, attribute properties and GenerateXML work on the loaded root instead of
        ' any element InitElement made earlier.
        mvarXMLElement = mvarXMLDOM.DocumentElement

        objParentNode = mvarXMLElement

        ' Qualified names are resolved through NSManager; SelectSingleNode returns only the first
        ' match, so any repeated DocumentsCount elements are ignored.
        objChildNode = objParentNode.SelectSingleNode("EMR:DocumentsCount", NSManager)
        If (objChildNode Is Nothing) = False Then
            ' An existing wrapper is reused rather than replaced. A child missing from the
            ' loaded XML drops any wrapper already held, so GenerateXML will not write that
            ' child.
            If (mvareDocumentsCount Is Nothing) = True Then
                mvareDocumentsCount = New xEMRDocumentsCount
            End If
            ' The child wrapper loads its own deep copy; its Boolean result is not checked here,
            ' so this method's outcome does not depend on it.
            Call mvareDocumentsCount.LoadXMLNode(objChildNode)
            objChildNode = Nothing
        Else
            mvareDocumentsCount = Nothing
        End If
        ' Instance is found, loaded and kept or dropped in the same way as DocumentsCount.
        objChildNode = objParentNode.SelectSingleNode("EMR:Instance", NSManager)
        If (objChildNode Is Nothing) = False Then
            If (mvareInstance Is Nothing) = True Then
                mvareInstance = New xEMRInstance
            End If
            Call mvareInstance.LoadXMLNode(objChildNode)
            objChildNode = Nothing
        Else
            mvareInstance = Nothing
        End If
        ' RunMode follows the same rule.
        objChildNode = objParentNode.SelectSingleNode("EMR:RunMode", NSManager)
        If (objChildNode Is Nothing) = False Then
            If (mvareRunMode Is Nothing) = True Then
                mvareRunMode = New xEMRRunMode
            End If
            Call mvareRunMode.LoadXMLNode(objChildNode)
            objChildNode = Nothing
        Else
            mvareRunMode = Nothing
        End If
        ' ErrorStatus follows the same rule.
        objChildNode = objParentNode.SelectSingleNode("EMR:ErrorStatus", NSManager)
        If (objChildNode Is Nothing) = False Then
            If (mvareErrorStatus Is Nothing) = True Then
                mvareErrorStatus = New xEMRErrorStatus
            End If
            Call mvareErrorStatus.LoadXMLNode(objChildNode)
            objChildNode = Nothing
        Else
            mvareErrorStatus = Nothing
        End If
        ' ErrorMessage follows the same rule.
        objChildNode = objParentNode.SelectSingleNode("EMR:ErrorMessage", NSManager)
        If (objChildNode Is Nothing) = False Then
            If (mvareErrorMessage Is Nothing) = True Then
                mvareErrorMessage = New xEMRErrorMessage
            End If
            Call mvareErrorMessage.LoadXMLNode(objChildNode)
            objChildNode = Nothing
        Else
            mvareErrorMessage = Nothing
        End If

        objParentNode = Nothing

        ChildNodes = Nothing
        objChildNode = Nothing
    End Sub
    ''' <summary>
    ''' Attribute properties go straight to the root element; GetAttribute returns an empty string
    ''' when the attribute is absent, so a never-set ID reads as "".
    ''' </summary>
    Property aID() As Object
        Get
            InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            ' Under Option Strict Off the Object value is converted to a string for SetAttribute.
            mvarXMLElement.SetAttribute("ID", Value)
        End Set
    End Property

    Property aClass() As Object
        Get
            InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Class", Value)
        End Set
    End Property

    Property aAlias() As Object
        Get
            InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Alias", Value)
        End Set
    End Property

    Property aKey() As Object
        Get
            InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Key", Value)
        End Set
    End Property

    ''' <summary>
    ''' The getter returns whatever text is stored, even a value the setter would reject under
    ''' validation.
    ''' </summary>
    Property aKeyCase() As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            ' Only "Title", "Lower", "Upper" and "Mixed" are accepted as they stand; under the
            ' default binary text comparison a value such as "upper" falls to Case Else.
            Select Case Value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    ' Rejection depends on mvarSTValidations; when it is False, or when the raise
                    ' does not stop the setter, the value is still written below.
                    If (mvarSTValidations = True) Then
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGetDraftDocumentsCount.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select
            ' Every value that gets past the check is stored, including ones outside the four
            ' listed.
            mvarXMLElement.SetAttribute("KeyCase", Value)
        End Set
    End Property

    Property aType() As Object
        Get
            InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Type", Value)
        End Set
    End Property

    Property aSubtype() As Object
        Get
            InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", Value)
        End Set
    End Property

    Property ahref() As Object
        Get
            InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("href", Value)
        End Set
    End Property

    ''' <summary>
    ''' Reading this property creates an empty wrapper when none is held, so a plain read is enough
    ''' to make GenerateXML write a DocumentsCount element next time.
    ''' </summary>
    Property eDocumentsCount() As xEMRDocumentsCount
        Get
            InitElement()
            If (mvareDocumentsCount Is Nothing) = True Then
                mvareDocumentsCount = New xEMRDocumentsCount
            End If
            eDocumentsCount = mvareDocumentsCount
        End Get
        Set(ByVal Value As xEMRDocumentsCount)
            InitElement()
            ' Assigning Nothing removes the child from the next serialization; any other value is
            ' held by reference and serialized when xmlNode is read.
            mvareDocumentsCount = Value
        End Set
    End Property

    ''' <summary>
    ''' Same lazy creation as eDocumentsCount: reading it adds an Instance element to later output.
    ''' </summary>
    Property eInstance() As xEMRInstance
        Get
            InitElement()
            If (mvareInstance Is Nothing) = True Then
                mvareInstance = New xEMRInstance
            End If
            eInstance = mvareInstance
        End Get
        Set(ByVal Value As xEMRInstance)
            InitElement()
            mvareInstance = Value
        End Set
    End Property

    ''' <summary>
    ''' Reading creates a RunMode wrapper if needed, and assigning Nothing drops it.
    ''' </summary>
    Property eRunMode() As xEMRRunMode
        Get
            InitElement()
            If (mvareRunMode Is Nothing) = True Then
                mvareRunMode = New xEMRRunMode
            End If
            eRunMode = mvareRunMode
        End Get
        Set(ByVal Value As xEMRRunMode)
            InitElement()
            mvareRunMode = Value
        End Set
    End Property

    ''' <summary>
    ''' Reading creates an ErrorStatus wrapper if needed, and assigning Nothing drops it.
    ''' </summary>
    Property eErrorStatus() As xEMRErrorStatus
        Get
            InitElement()
            If (mvareErrorStatus Is Nothing) = True Then
                mvareErrorStatus = New xEMRErrorStatus
            End If
            eErrorStatus = mvareErrorStatus
        End Get
        Set(ByVal Value As xEMRErrorStatus)
            InitElement()
            mvareErrorStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' Reading creates an ErrorMessage wrapper if needed, and assigning Nothing drops it.
    ''' </summary>
    Property eErrorMessage() As xEMRErrorMessage
        Get
            InitElement()
            If (mvareErrorMessage Is Nothing) = True Then
                mvareErrorMessage = New xEMRErrorMessage
            End If
            eErrorMessage = mvareErrorMessage
        End Get
        Set(ByVal Value As xEMRErrorMessage)
            InitElement()
            mvareErrorMessage = Value
        End Set
    End Property
End Class
''' <summary>
''' Keeps the same fields, child set and serialization rules as the draft class; only the schema
''' name ("GetTranscribedDocumentsCount") and the source name in the KeyCase error differ, so any
''' change to one class usually has to be made in both.
''' </summary>
Public Class xEMRGetTranscribedDocumentsCount
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String

    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    Private mvarXMLElement As System.Xml.XmlElement
    Private mvarXMLDOM As System.Xml.XmlDocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer
    Private mvareDocumentsCount As xEMRDocumentsCount
    Private mvareInstance As xEMRInstance
    Private mvareRunMode As xEMRRunMode
    Private mvareErrorStatus As xEMRErrorStatus
    Private mvareErrorMessage As xEMRErrorMessage

    ReadOnly Property ClsNamespace() As String
        Get
            ClsNamespace = mvarClsNamespace
        End Get
    End Property

    ReadOnly Property NamespacePrefix() As String
        Get
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property

    ''' <summary>
    ''' Builds the root on first use, for example "EMR:GetTranscribedDocumentsCount", and makes it
    ''' the document element.
    ''' </summary>
    Private Sub InitElement()
        If (mvarXMLElement Is Nothing) Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub
    ''' <summary>
    ''' Each read rebuilds the child elements from the current wrappers before the root is returned.
    ''' </summary>
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            Call GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Deep-imports the node as the new root and reports failure as False rather than raising.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
        On Error GoTo ProcError

        With mvarXMLDOM
            ' Removing the old root first keeps the document to a single document element.
            If (.DocumentElement Is Nothing) = False Then .RemoveChild(.DocumentElement)
            If (objXMLNode Is Nothing) = False Then
                .AppendChild(.ImportNode(objXMLNode, True))
            End If
            Call LoadNodes()
        End With
        LoadXMLNode = True
        Exit Function
ProcError:
        LoadXMLNode = False
    End Function

    ''' <summary>
    ''' Only the schema name separates this constructor from the draft class.
    ''' </summary>
    Public Sub New()
        InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "GetTranscribedDocumentsCount"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New System.Xml.XmlDocument
    End Sub
    '    ******************************************************
    '    Relations
    '    ******************************************************
    Private Sub GenerateXML()
        ' InitElement runs first so there is a root to rebuild.
        InitElement()
        Dim ChildNodes As System.Xml.XmlNodeList
        Dim objChildNode As System.Xml.XmlNode
        Dim objChildNode2 As System.Xml.XmlNode
        Dim objAttribute As System.Xml.XmlAttribute

        ' Element children alone are removed, so root attributes survive each serialization.
        ChildNodes = mvarXMLElement.SelectNodes("./*")

        For Each objChildNode In ChildNodes
            mvarXMLElement.RemoveChild(objChildNode)
        Next objChildNode

        ChildNodes = Nothing

        ' Output order is fixed: DocumentsCount, Instance, RunMode, ErrorStatus, ErrorMessage; a
        ' wrapper that is Nothing is skipped.
        If (mvareDocumentsCount Is Nothing) = False Then

            objChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:DocumentsCount", mvareDocumentsCount.ClsNamespace))

            For Each objAttribute In mvareDocumentsCount.xmlNode.Attributes
                objChildNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next objAttribute

            For Each objChildNode2 In mvareDocumentsCount.xmlNode.ChildNodes
                ' Cloned nodes come from the child's document and must be imported into this one
                ' before they can be appended.
                objChildNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode2.CloneNode(True), True))
            Next objChildNode2

            objChildNode = Nothing
        End If

        If (mvareInstance Is Nothing) = False Then

            objChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))

            For Each objAttribute In mvareInstance.xmlNode.Attributes
                objChildNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next objAttribute

            For Each objChildNode2 In mvareInstance.xmlNode.ChildNodes
                objChildNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode2.CloneNode(True), True))
            Next objChildNode2

            objChildNode = Nothing
        End If

        If (mvareRunMode Is Nothing) = False Then

            objChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))

            For Each objAttribute In mvareRunMode.xmlNode.Attributes
                objChildNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next objAttribute

            For Each objChildNode2 In mvareRunMode.xmlNode.ChildNodes
                objChildNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode2.CloneNode(True), True))
            Next objChildNode2

            objChildNode = Nothing
        End If

        If (mvareErrorStatus Is Nothing) = False Then

            objChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))

            For Each objAttribute In mvareErrorStatus.xmlNode.Attributes
                objChildNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next objAttribute

            For Each objChildNode2 In mvareErrorStatus.xmlNode.ChildNodes
                objChildNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode2.CloneNode(True), True))
            Next objChildNode2

            objChildNode = Nothing
        End If

        If (mvareErrorMessage Is Nothing) = False Then

            objChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))

            For Each objAttribute In mvareErrorMessage.xmlNode.Attributes
                objChildNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next objAttribute

            For Each objChildNode2 In mvareErrorMessage.xmlNode.ChildNodes
                objChildNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode2.CloneNode(True), True))
            Next objChildNode2

            objChildNode = Nothing
        End If


        objChildNode2 = Nothing
        objAttribute = Nothing
    End Sub

    ''' <summary>
    ''' Takes the loaded document element as the root and, for each of the five children, loads an
    ''' existing or new wrapper when the element is present and clears it when absent.
    ''' </summary>
    Private Sub LoadNodes()
        Dim objParentNode As System.Xml.XmlElement
        Dim objChildNode As System.Xml.XmlNode
        Dim ChildNodes As System.Xml.XmlNodeList

        ' Attribute properties then act on the loaded root.
        mvarXMLElement = mvarXMLDOM.DocumentElement

        objParentNode = mvarXMLElement

        objChildNode = objParentNode.SelectSingleNode("EMR:DocumentsCount", NSManager)
        If (objChildNode Is Nothing) = False Then
            ' An existing wrapper is reused. A child absent from the loaded XML drops its
            ' wrapper, and GenerateXML does not write it.
            If (mvareDocumentsCount Is Nothing) = True Then
                mvareDocumentsCount = New xEMRDocumentsCount
            End If
            ' The first matching element is handed to the wrapper, which imports its own copy.
            Call mvareDocumentsCount.LoadXMLNode(objChildNode)
            objChildNode = Nothing
        Else
            mvareDocumentsCount = Nothing
        End If
        objChildNode = objParentNode.SelectSingleNode("EMR:Instance", NSManager)
        If (objChildNode Is Nothing) = False Then
            If (mvareInstance Is Nothing) = True Then
                mvareInstance = New xEMRInstance
            End If
            Call mvareInstance.LoadXMLNode(objChildNode)
            objChildNode = Nothing
        Else
            mvareInstance = Nothing
        End If
        objChildNode = objParentNode.SelectSingleNode("EMR:RunMode", NSManager)
        If (objChildNode Is Nothing) = False Then
            If (mvareRunMode Is Nothing) = True Then
                mvareRunMode = New xEMRRunMode
            End If
            Call mvareRunMode.LoadXMLNode(objChildNode)
            objChildNode = Nothing
        Else
            mvareRunMode = Nothing
        End If
        objChildNode = objParentNode.SelectSingleNode("EMR:ErrorStatus", NSManager)
        If (objChildNode Is Nothing) = False Then
            If (mvareErrorStatus Is Nothing) = True Then
                mvareErrorStatus = New xEMRErrorStatus
            End If
            Call mvareErrorStatus.LoadXMLNode(objChildNode)
            objChildNode = Nothing
        Else
            mvareErrorStatus = Nothing
        End If
        objChildNode = objParentNode.SelectSingleNode("EMR:ErrorMessage", NSManager)
        If (objChildNode Is Nothing) = False Then
            If (mvareErrorMessage Is Nothing) = True Then
                mvareErrorMessage = New xEMRErrorMessage
            End If
            Call mvareErrorMessage.LoadXMLNode(objChildNode)
            objChildNode = Nothing
        Else
            mvareErrorMessage = Nothing
        End If

        objParentNode = Nothing

        ChildNodes = Nothing
        objChildNode = Nothing
    End Sub
    Property aID() As Object
        Get
            InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("ID", Value)
        End Set
    End Property

    Property aClass() As Object
        Get
            InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Class", Value)
        End Set
    End Property

    Property aAlias() As Object
        Get
            InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Alias", Value)
        End Set
    End Property

    Property aKey() As Object
        Get
            InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Key", Value)
        End Set
    End Property

    ''' <summary>
    ''' Accepts the same four KeyCase values as the draft class; its error source names this class.
    ''' </summary>
    Property aKeyCase() As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            Select Case Value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    ' Whether an invalid value raises depends on mvarSTValidations.
                    If (mvarSTValidations = True) Then
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGetTranscribedDocumentsCount.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select
            ' A value that gets past the check is stored as given.
            mvarXMLElement.SetAttribute("KeyCase", Value)
        End Set
    End Property

    Property aType() As Object
        Get
            InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Type", Value)
        End Set
    End Property

    Property aSubtype() As Object
        Get
            InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", Value)
        End Set
    End Property

    Property ahref() As Object
        Get
            InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("href", Value)
        End Set
    End Property

    ''' <summary>
    ''' Reading this property puts a DocumentsCount child into later output, even when nothing is
    ''' assigned to the wrapper.
    ''' </summary>
    Property eDocumentsCount() As xEMRDocumentsCount
        Get
            InitElement()
            If (mvareDocumentsCount Is Nothing) = True Then
                mvareDocumentsCount = New xEMRDocumentsCount
            End If
            eDocumentsCount = mvareDocumentsCount
        End Get
        Set(ByVal Value As xEMRDocumentsCount)
            ' Passing Nothing to this setter removes the element from the next xmlNode result.
            InitElement()
            mvareDocumentsCount = Value
        End Set
    End Property

    Property eInstance() As xEMRInstance
        Get
            InitElement()
            If (mvareInstance Is Nothing) = True Then
                mvareInstance = New xEMRInstance
            End If
            eInstance = mvareInstance
        End Get
        Set(ByVal Value As xEMRInstance)
            InitElement()
            mvareInstance = Value
        End Set
    End Property

    Property eRunMode() As xEMRRunMode
        Get
            InitElement()
            If (mvareRunMode Is Nothing) = True Then
                mvareRunMode = New xEMRRunMode
            End If
            eRunMode = mvareRunMode
        End Get
        Set(ByVal Value As xEMRRunMode)
            InitElement()
            mvareRunMode = Value
        End Set
    End Property

    Property eErrorStatus() As xEMRErrorStatus
        Get
            InitElement()
            If (mvareErrorStatus Is Nothing) = True Then
                mvareErrorStatus = New xEMRErrorStatus
            End If
            eErrorStatus = mvareErrorStatus
        End Get
        Set(ByVal Value As xEMRErrorStatus)
            InitElement()
            mvareErrorStatus = Value
        End Set
    End Property

    Property eErrorMessage() As xEMRErrorMessage
        Get
            InitElement()
            If (mvareErrorMessage Is Nothing) = True Then
                mvareErrorMessage = New xEMRErrorMessage
            End If
            eErrorMessage = mvareErrorMessage
        End Get
        Set(ByVal Value As xEMRErrorMessage)
            InitElement()
            mvareErrorMessage = Value
        End Set
    End Property
End Class
