' Two XML wrapper classes, the same except for the root element name (AddDocument or
' UpdateDocument), each keep one root element in a private XmlDocument. They expose that root's
' attributes and up to four child parts as properties. Attribute properties read and write the
' root element directly. The child parts live as separate objects and only become XML when xmlNode
' calls GenerateXML, which discards the root's element children and rebuilds them from those
' objects. LoadXMLNode goes the other way: it imports a node as the new root, and LoadNodes
' refills the part objects from it.
#Region " xEMRAddDocument Class "

Public Class xEMRAddDocument
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    ''' <summary>
    ''' The root element and the document that owns it. The root is the document's only top-level
    ''' element, so a replacement can be appended only after the old one is removed, as LoadXMLNode
    ''' does.
    ''' </summary>
    Private mvarXMLElement As System.Xml.XmlElement
    Private mvarXMLDOM As System.Xml.XmlDocument

    Private mvarIsEmpty As Boolean
    Private iStatus As Integer
    ''' <summary>
    ''' Child part objects. Nothing means the part is left out of generated XML; the e* getters
    ''' create an empty one on first read.
    ''' </summary>
    Private mvareInstance As xEMRInstance
    Private mvareRunMode As xEMRRunMode
    Private mvareErrorStatus As xEMRErrorStatus
    Private mvareErrorMessage As xEMRErrorMessage

    Public ReadOnly Property ClsNamespace As String
        Get
            ClsNamespace = mvarClsNamespace
        End Get
    End Property

    Public ReadOnly Property NamespacePrefix As String
        Get
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property

    ''' <summary>
    ''' Builds the root only once. After LoadXMLNode the root is the imported element and this does
    ''' nothing. With prefix EMR and schema name AddDocument the qualified name is EMR:AddDocument
    ''' in the class namespace; an empty prefix would give an unprefixed name in the same namespace.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            ' Appending makes it the document element, which LoadXMLNode later finds and removes
            ' before importing a replacement.
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    ''' <summary>
    ''' Every read rebuilds the children, so the returned element reflects the part objects as they
    ''' are now. It belongs to this object's document, so another document has to import it, as
    ''' GenerateXML does with part elements.
    ''' </summary>
    Public ReadOnly Property xmlNode As System.Xml.XmlElement
        Get
            Call GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Replaces the root with a deep import of the given node, then refills the parts. Any
    ''' exception returns False instead of propagating, and by then the old root may already be
    ''' gone. A Nothing node leaves the document empty, so LoadNodes has no root to search and the
    ''' call returns False.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
        Try
            With mvarXMLDOM
                If Not (.DocumentElement Is Nothing) Then
                    ' Removal must come first because an XmlDocument accepts only one document
                    ' element; appending a second would throw.
                    .RemoveChild(.DocumentElement)
                End If
                ' ImportNode copies the node into this document, so the caller's node is neither
                ' moved nor affected by later edits here.
                If Not (objXMLNode Is Nothing) Then .AppendChild(.ImportNode(objXMLNode, True))
                Call LoadNodes()
            End With
            LoadXMLNode = True
        Catch objException As System.Exception
            LoadXMLNode = False
        End Try
    End Function

    ''' <summary>
    ''' Sets the prefix, namespace and schema name that InitElement reads. The root itself is not
    ''' built here; it is built on first access.
    ''' </summary>
    Public Sub New()
        Call InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "AddDocument"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New System.Xml.XmlDocument
    End Sub

    ''' <summary>
    ''' Parts are written in a fixed order: Instance, RunMode, ErrorStatus, ErrorMessage, whatever
    ''' order they were set in. Only parts that are not Nothing produce an element.
    ''' </summary>
    Private Sub GenerateXML()
        Call InitElement()

        Dim objNodes As System.Xml.XmlNodeList
        Dim objNode As System.Xml.XmlNode
        Dim objChild As System.Xml.XmlNode
        Dim objAttribute As System.Xml.XmlAttribute

        objNodes = mvarXMLElement.SelectNodes("./*")
        For Each objNode In objNodes
            mvarXMLElement.RemoveChild(objNode)
        Next
        objNodes = Nothing

        If Not (mvareInstance Is Nothing) Then
            ' The child name uses the fixed EMR prefix rather than mvarNamespacePrefix, and takes
            ' its namespace from the part itself. The part's own element is never attached; its
            ' attributes and children are copied onto this new element instead.
            objNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
            For Each objAttribute In mvareInstance.xmlNode.Attributes
                objNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            For Each objChild In mvareInstance.xmlNode.ChildNodes
                ' Children are deep-cloned and imported because they belong to the part's own
                ' document, not this one.
                objNode.AppendChild(mvarXMLDOM.ImportNode(objChild.CloneNode(True), True))
            Next
            objNode = Nothing
        End If

        If Not (mvareRunMode Is Nothing) Then
            ' RunMode, ErrorStatus and ErrorMessage repeat the Instance copy unchanged. A new part
            ' type needs its own block here at its place in the output order, and a matching block
            ' in LoadNodes.
            objNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
            For Each objAttribute In mvareRunMode.xmlNode.Attributes
                objNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            For Each objChild In mvareRunMode.xmlNode.ChildNodes
                objNode.AppendChild(mvarXMLDOM.ImportNode(objChild.CloneNode(True), True))
            Next
            objNode = Nothing
        End If

        If Not (mvareErrorStatus Is Nothing) Then
            objNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
            For Each objAttribute In mvareErrorStatus.xmlNode.Attributes
                objNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            For Each objChild In mvareErrorStatus.xmlNode.ChildNodes
                objNode.AppendChild(mvarXMLDOM.ImportNode(objChild.CloneNode(True), True))
            Next
            objNode = Nothing
        End If

        If Not (mvareErrorMessage Is Nothing) Then
            objNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
            For Each objAttribute In mvareErrorMessage.xmlNode.Attributes
                objNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            For Each objChild In mvareErrorMessage.xmlNode.ChildNodes
                objNode.AppendChild(mvarXMLDOM.ImportNode(objChild.CloneNode(True), True))
            Next
            objNode = Nothing
        End If

        objChild = Nothing
        objAttribute = Nothing
    End Sub

    ''' <summary>
    ''' Only parts found in the loaded element are filled. Parts missing from it are
    ''' cleared, so a reused instance keeps no parts from an earlier load or assignment.
    ''' </summary>
    Private Sub LoadNodes()

        ' The imported node is now the document element and becomes the root, so attribute
        ' properties read the loaded values from here on.
        mvarXMLElement = mvarXMLDOM.DocumentElement

        Dim objMyNode As System.Xml.XmlNode
        Dim objMyNodes As System.Xml.XmlNodeList

        With mvarXMLElement

            ' The EMR prefix in this query must be bound by the namespace manager to the namespace
            ' the child elements carry; otherwise no part is found and all four are cleared. Only
            ' the first match of each name is loaded, and repeats are ignored.
            objMyNode = .SelectSingleNode("EMR:Instance", modxResponseEMR0011VBn40.NSManager)
            If Not (objMyNode Is Nothing) Then
                If mvareInstance Is Nothing Then mvareInstance = New xEMRInstance
                ' The Boolean returned by the part's LoadXMLNode is discarded, so a part's own
                ' load failure does not reach this class's LoadXMLNode result.
                Call mvareInstance.LoadXMLNode(objMyNode)
                objMyNode = Nothing
            Else
                mvareInstance = Nothing
            End If
            objMyNode = .SelectSingleNode("EMR:RunMode", modxResponseEMR0011VBn40.NSManager)
            If Not (objMyNode Is Nothing) Then
                If mvareRunMode Is Nothing Then mvareRunMode = New xEMRRunMode
                Call mvareRunMode.LoadXMLNode(objMyNode)
                objMyNode = Nothing
            Else
                mvareRunMode = Nothing
            End If
            objMyNode = .SelectSingleNode("EMR:ErrorStatus", modxResponseEMR0011VBn40.NSManager)
            If Not (objMyNode Is Nothing) Then
                If mvareErrorStatus Is Nothing Then mvareErrorStatus = New xEMRErrorStatus
                Call mvareErrorStatus.LoadXMLNode(objMyNode)
                objMyNode = Nothing
            Else
                mvareErrorStatus = Nothing
            End If
            objMyNode = .SelectSingleNode("EMR:ErrorMessage", modxResponseEMR0011VBn40.NSManager)
            If Not (objMyNode Is Nothing) Then
                If mvareErrorMessage Is Nothing Then mvareErrorMessage = New xEMRErrorMessage
                Call mvareErrorMessage.LoadXMLNode(objMyNode)
                objMyNode = Nothing
            Else
                mvareErrorMessage = Nothing
            End If
        End With

        objMyNodes = Nothing
        objMyNode = Nothing
    End Sub

    ''' <summary>
    ''' Reads and writes the root attribute directly. GetAttribute returns an empty string when the
    ''' attribute is absent, so a missing ID reads as empty rather than Nothing.
    ''' </summary>
    Public Property aID As Object
        Get
            InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("ID", value)
        End Set
    End Property

    ''' <summary>
    ''' Class, Alias, Key, Type, Subtype and href follow the same pattern as ID and accept any value
    ''' unchecked.
    ''' </summary>
    Public Property aClass As Object
        Get
            InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Class", value)
        End Set
    End Property

    Public Property aAlias As Object
        Get
            InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Alias", value)
        End Set
    End Property

    Public Property aKey As Object
        Get
            InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Key", value)
        End Set
    End Property

    Public Property aKeyCase As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(value As Object)
            Call InitElement()
            ' Title, Lower, Upper and Mixed pass with no action. Any other value raises only when
            ' mvarSTValidations is set, and the raise skips SetAttribute, so the old value stays.
            ' When it is not set, a value such as Sentence is stored unchanged.
            Select Case value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If mvarSTValidations Then Call Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRAddDocument.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            mvarXMLElement.SetAttribute("KeyCase", value)
        End Set
    End Property

    Public Property aType As Object
        Get
            InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Type", value)
        End Set
    End Property

    Public Property aSubtype As Object
        Get
            InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", value)
        End Set
    End Property

    Public Property ahref As Object
        Get
            InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("href", value)
        End Set
    End Property

    ''' <summary>
    ''' Reading creates and keeps an empty part when none exists, so merely reading it makes an
    ''' EMR:Instance element appear in the next xmlNode output. The setter keeps the object
    ''' reference, so later changes to that object show at the next generation; assigning Nothing
    ''' drops the element.
    ''' </summary>
    Public Property eInstance As xEMRInstance
        Get
            Call InitElement()
            If mvareInstance Is Nothing Then mvareInstance = New xEMRInstance
            Return mvareInstance
        End Get
        Set(value As xEMRInstance)
            Call InitElement()
            mvareInstance = value
        End Set
    End Property

    ''' <summary>
    ''' Same lazy creation as eInstance. Reading it just to test for a value adds an empty
    ''' EMR:RunMode element to the output.
    ''' </summary>
    Public Property eRunMode As xEMRRunMode
        Get
            Call InitElement()
            If mvareRunMode Is Nothing Then mvareRunMode = New xEMRRunMode
            Return mvareRunMode
        End Get
        Set(value As xEMRRunMode)
            Call InitElement()
            mvareRunMode = value
        End Set
    End Property

    ''' <summary>
    ''' Reading this to check for an error status creates one, so the generated XML then carries an
    ''' empty EMR:ErrorStatus even when no error was set.
    ''' </summary>
    Public Property eErrorStatus As xEMRErrorStatus
        Get
            Call InitElement()
            If mvareErrorStatus Is Nothing Then mvareErrorStatus = New xEMRErrorStatus
            Return mvareErrorStatus
        End Get
        Set(value As xEMRErrorStatus)
            Call InitElement()
            mvareErrorStatus = value
        End Set
    End Property

    ''' <summary>
    ''' Like eErrorStatus, a read adds an empty EMR:ErrorMessage. Set it to Nothing to keep the
    ''' element out of the output.
    ''' </summary>
    Public Property eErrorMessage As xEMRErrorMessage
        Get
            Call InitElement()
            If mvareErrorMessage Is Nothing Then mvareErrorMessage = New xEMRErrorMessage
            Return mvareErrorMessage
        End Get
        Set(value As xEMRErrorMessage)
            Call InitElement()
            mvareErrorMessage = value
        End Set
    End Property
End Class

#End Region

#Region " xEMRUpdateDocument Class "

''' <summary>
''' Member for member the same as xEMRAddDocument except for the schema name set in New, so a change
''' to shared behaviour has to be made in each class separately.
''' </summary>
Public Class xEMRUpdateDocument
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    Private mvarXMLElement As System.Xml.XmlElement
    Private mvarXMLDOM As System.Xml.XmlDocument

    Private mvarIsEmpty As Boolean
    Private iStatus As Integer
    Private mvareInstance As xEMRInstance
    Private mvareRunMode As xEMRRunMode
    Private mvareErrorStatus As xEMRErrorStatus
    Private mvareErrorMessage As xEMRErrorMessage

    Public ReadOnly Property ClsNamespace As String
        Get
            ClsNamespace = mvarClsNamespace
        End Get
    End Property

    Public ReadOnly Property NamespacePrefix As String
        Get
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property

    ''' <summary>
    ''' Lazily builds EMR:UpdateDocument in the class namespace; it does nothing once a root exists,
    ''' whether built here or loaded.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    ''' <summary>
    ''' Regenerates the part elements before returning the live root, so consecutive reads with
    ''' unchanged parts give equal output.
    ''' </summary>
    Public ReadOnly Property xmlNode As System.Xml.XmlElement
        Get
            Call GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' On any exception it returns False, possibly after the previous root was already removed. A
    ''' Nothing node ends in False because LoadNodes finds no root.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
        Try
            With mvarXMLDOM
                If Not (.DocumentElement Is Nothing) Then
                    .RemoveChild(.DocumentElement)
                End If
                ' Deep import copies the node, so this object and the caller's document stay
                ' independent.
                If Not (objXMLNode Is Nothing) Then .AppendChild(.ImportNode(objXMLNode, True))
                Call LoadNodes()
            End With
            LoadXMLNode = True
        Catch objException As System.Exception
            LoadXMLNode = False
        End Try
    End Function

    Public Sub New()
        Call InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        ' The only difference from xEMRAddDocument: the root is named EMR:UpdateDocument.
        mvarClsSchemaName = "UpdateDocument"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New System.Xml.XmlDocument
    End Sub

    Private Sub GenerateXML()
        Call InitElement()

        Dim objNodes As System.Xml.XmlNodeList
        Dim objNode As System.Xml.XmlNode
        Dim objChild As System.Xml.XmlNode
        Dim objAttribute As System.Xml.XmlAttribute

        ' Clears only element children before rebuilding; root attributes such as ID and KeyCase
        ' are kept across every xmlNode read.
        objNodes = mvarXMLElement.SelectNodes("./*")
        For Each objNode In objNodes
            mvarXMLElement.RemoveChild(objNode)
        Next
        objNodes = Nothing

        If Not (mvareInstance Is Nothing) Then
            ' Creates the EMR:Instance wrapper in the part's namespace, then copies the part's
            ' attributes and imported deep clones of its children onto it.
            objNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
            For Each objAttribute In mvareInstance.xmlNode.Attributes
                objNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            For Each objChild In mvareInstance.xmlNode.ChildNodes
                objNode.AppendChild(mvarXMLDOM.ImportNode(objChild.CloneNode(True), True))
            Next
            objNode = Nothing
        End If

        If Not (mvareRunMode Is Nothing) Then
            ' The remaining three parts are copied the same way, in the order shown, which fixes
            ' their order in the output.
            objNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
            For Each objAttribute In mvareRunMode.xmlNode.Attributes
                objNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            For Each objChild In mvareRunMode.xmlNode.ChildNodes
                objNode.AppendChild(mvarXMLDOM.ImportNode(objChild.CloneNode(True), True))
            Next
            objNode = Nothing
        End If

        If Not (mvareErrorStatus Is Nothing) Then
            objNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
            For Each objAttribute In mvareErrorStatus.xmlNode.Attributes
                objNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            For Each objChild In mvareErrorStatus.xmlNode.ChildNodes
                objNode.AppendChild(mvarXMLDOM.ImportNode(objChild.CloneNode(True), True))
            Next
            objNode = Nothing
        End If

        If Not (mvareErrorMessage Is Nothing) Then
            objNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
            For Each objAttribute In mvareErrorMessage.xmlNode.Attributes
                objNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            For Each objChild In mvareErrorMessage.xmlNode.ChildNodes
                objNode.AppendChild(mvarXMLDOM.ImportNode(objChild.CloneNode(True), True))
            Next
            objNode = Nothing
        End If

        objChild = Nothing
        objAttribute = Nothing
    End Sub

    ''' <summary>
    ''' Only parts present in the element are refilled. Absent parts drop their earlier objects,
    ''' and existing objects are reused.
    ''' </summary>
    Private Sub LoadNodes()

        ' The imported element becomes the root that attribute properties and GenerateXML use.
        mvarXMLElement = mvarXMLDOM.DocumentElement

        Dim objMyNode As System.Xml.XmlNode
        Dim objMyNodes As System.Xml.XmlNodeList

        With mvarXMLElement

            ' The namespace manager has to resolve the EMR prefix; only the first matching child
            ' of each name is read.
            objMyNode = .SelectSingleNode("EMR:Instance", modxResponseEMR0011VBn40.NSManager)
            If Not (objMyNode Is Nothing) Then
                If mvareInstance Is Nothing Then mvareInstance = New xEMRInstance
                ' Existing part objects are refilled in place, so references obtained earlier
                ' through the e* getters see the loaded values.
                Call mvareInstance.LoadXMLNode(objMyNode)
                objMyNode = Nothing
            Else
                mvareInstance = Nothing
            End If
            objMyNode = .SelectSingleNode("EMR:RunMode", modxResponseEMR0011VBn40.NSManager)
            If Not (objMyNode Is Nothing) Then
                If mvareRunMode Is Nothing Then mvareRunMode = New xEMRRunMode
                Call mvareRunMode.LoadXMLNode(objMyNode)
                objMyNode = Nothing
            Else
                mvareRunMode = Nothing
            End If
            objMyNode = .SelectSingleNode("EMR:ErrorStatus", modxResponseEMR0011VBn40.NSManager)
            If Not (objMyNode Is Nothing) Then
                If mvareErrorStatus Is Nothing Then mvareErrorStatus = New xEMRErrorStatus
                Call mvareErrorStatus.LoadXMLNode(objMyNode)
                objMyNode = Nothing
            Else
                mvareErrorStatus = Nothing
            End If
            objMyNode = .SelectSingleNode("EMR:ErrorMessage", modxResponseEMR0011VBn40.NSManager)
            If Not (objMyNode Is Nothing) Then
                If mvareErrorMessage Is Nothing Then mvareErrorMessage = New xEMRErrorMessage
                Call mvareErrorMessage.LoadXMLNode(objMyNode)
                objMyNode = Nothing
            Else
                mvareErrorMessage = Nothing
            End If
        End With

        objMyNodes = Nothing
        objMyNode = Nothing
    End Sub

    ''' <summary>
    ''' An absent attribute reads as an empty string; setting writes straight onto the root,
    ''' creating it first if needed.
    ''' </summary>
    Public Property aID As Object
        Get
            InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("ID", value)
        End Set
    End Property

    Public Property aClass As Object
        Get
            InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Class", value)
        End Set
    End Property

    Public Property aAlias As Object
        Get
            InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Alias", value)
        End Set
    End Property

    Public Property aKey As Object
        Get
            InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Key", value)
        End Set
    End Property

    Public Property aKeyCase As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(value As Object)
            Call InitElement()
            ' The four listed values fall through; any other value raises only when
            ' mvarSTValidations is set, and a raise leaves the attribute unchanged.
            Select Case value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If mvarSTValidations Then Call Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRUpdateDocument.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            mvarXMLElement.SetAttribute("KeyCase", value)
        End Set
    End Property

    Public Property aType As Object
        Get
            InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Type", value)
        End Set
    End Property

    Public Property aSubtype As Object
        Get
            InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", value)
        End Set
    End Property

    Public Property ahref As Object
        Get
            InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("href", value)
        End Set
    End Property

    ''' <summary>
    ''' The getter creates an empty part on first read, which then appears in generated XML. The
    ''' setter stores the reference, and Nothing removes the part.
    ''' </summary>
    Public Property eInstance As xEMRInstance
        Get
            Call InitElement()
            If mvareInstance Is Nothing Then mvareInstance = New xEMRInstance
            Return mvareInstance
        End Get
        Set(value As xEMRInstance)
            Call InitElement()
            mvareInstance = value
        End Set
    End Property

    Public Property eRunMode As xEMRRunMode
        Get
            Call InitElement()
            If mvareRunMode Is Nothing Then mvareRunMode = New xEMRRunMode
            Return mvareRunMode
        End Get
        Set(value As xEMRRunMode)
            Call InitElement()
            mvareRunMode = value
        End Set
    End Property

    Public Property eErrorStatus As xEMRErrorStatus
        Get
            Call InitElement()
            If mvareErrorStatus Is Nothing Then mvareErrorStatus = New xEMRErrorStatus
            Return mvareErrorStatus
        End Get
        Set(value As xEMRErrorStatus)
            Call InitElement()
            mvareErrorStatus = value
        End Set
    End Property

    ''' <summary>
    ''' The same lazy creation as the other part getters, ending the four-part set that GenerateXML
    ''' and LoadNodes both walk in this order.
    ''' </summary>
    Public Property eErrorMessage As xEMRErrorMessage
        Get
            Call InitElement()
            If mvareErrorMessage Is Nothing Then mvareErrorMessage = New xEMRErrorMessage
            Return mvareErrorMessage
        End Get
        Set(value As xEMRErrorMessage)
            Call InitElement()
            mvareErrorMessage = value
        End Set
    End Property
End Class

#End Region
