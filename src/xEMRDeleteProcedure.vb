' Wraps one XML element, held as the root of its own private XmlDocument, and exposes its
' attributes as properties and four optional child elements as separate wrapper objects. Loading
' runs LoadXMLNode, then LoadNodes, which replaces the root with an imported copy and rebuilds
' each child wrapper from its matching element. Reading xmlNode runs GenerateXML, which strips the
' root's child elements and rebuilds them from the current wrappers, so edits made through the
' wrappers reach the XML only when xmlNode is read. Attribute properties read and write the root
' directly, after InitElement has created it if needed.
Imports System.Xml

Public Class xEMRDeleteProcedure
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    Private mvarXMLElement As XmlElement
    Private mvarXMLDOM As XmlDocument  'provides access to the underlying XML for reading entire nodes via .xml 
    Private mvarIsEmpty As Boolean  'provides a way to know if the underlying data has been set in an empty class
    '+++VBP comment: Local variable collection for non-repeating complexType children of meta:DeleteProcedure
    Private iStatus As Integer
    ''' <summary>
    ''' Each child wrapper is optional: Nothing means the child element is absent, and GenerateXML
    ''' then emits nothing for it.
    ''' </summary>
    Private mvareInstance As xEMRInstance
    Private mvareRunMode As xEMRRunMode
    Private mvareErrorStatus As xEMRErrorStatus
    Private mvareErrorMessage As xEMRErrorMessage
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
    ''' <summary>
    ''' Creates the root lazily and makes it the document element, so every property can call this
    ''' first. With the prefix set in New, the qualified name becomes EMR:DeleteProcedure. It relies
    ''' on mvarXMLDOM already existing, which New guarantees by calling InitDOM.
    ''' </summary>
    Private Sub InitElement()
        'returns DOM reference; creates if it doesn't exist; handles Nothing
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub
    Public ReadOnly Property xmlNode() As XmlElement
        Get
            ' Child elements are rebuilt before returning, and the returned element is the live
            ' root, not a copy, so changes made to it also change this object.
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property
    ''' <summary>
    ''' Returns False instead of letting any exception escape, so callers must check the result to
    ''' know whether the load worked.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As System.Boolean
        Try
            ' The old root is removed first because an XmlDocument accepts only one document
            ' element, and appending a second one would throw.
            With mvarXMLDOM
                If .DocumentElement IsNot Nothing Then
                    .RemoveChild(.DocumentElement)
                End If
                ' ImportNode with deep set to True copies the caller's node and all its
                ' descendants into this document, leaving the caller's tree unattached and
                ' unchanged.
                If objXMLNode IsNot Nothing Then .AppendChild(.ImportNode(objXMLNode, True))
                ' LoadNodes must follow the import because it rebinds mvarXMLElement to the new
                ' root; otherwise the field would still point at the removed element.
                LoadNodes()
            End With
            LoadXMLNode = True
        Catch ex As System.Exception
            LoadXMLNode = False
        End Try
    End Function
    ''' <summary>
    ''' The namespace and schema name set here are what InitElement uses to build the root, so they
    ''' must be set before any property is used.
    ''' </summary>
    Public Sub New()
        InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "DeleteProcedure"
    End Sub
    Private Sub InitDOM()
        'creates DOM if it doesn't exist
        mvarXMLDOM = New XmlDocument
    End Sub
    ''' <summary>
    ''' Only element children are removed, so attributes on the root survive. For example, if only
    ''' mvareRunMode is set, the root ends with exactly one child, EMR:RunMode, whatever children it
    ''' had before.
    ''' </summary>
    Private Sub GenerateXML()
        InitElement()
        'local declarations
        Dim oNode As XmlNode
        Dim oChildNode As XmlNode
        Dim oAttribute As XmlAttribute
        'remove all existing nodes
        Dim nlSelf As XmlNodeList = mvarXMLElement.SelectNodes("./*")
        For Each oNode In nlSelf
            mvarXMLElement.RemoveChild(oNode)
        Next
        nlSelf = Nothing
        'create element on every call to avoid issues with short-circuiting of collection load routine
        Dim oCNode As XmlNode
        If mvareInstance IsNot Nothing Then
            ' The child element name is fixed with the EMR prefix, while its namespace comes from
            ' the wrapper. Attributes are cloned and child nodes deep-copied from the wrapper's
            ' own xmlNode, with ImportNode bringing those nodes into this document.
            oCNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
            For Each oAttribute In mvareInstance.xmlNode.Attributes
                oCNode.Attributes.SetNamedItem(oAttribute.Clone)
            Next
            For Each oChildNode In mvareInstance.xmlNode.ChildNodes
                oCNode.AppendChild(mvarXMLDOM.ImportNode(oChildNode.CloneNode(True), True))
            Next
            oCNode = Nothing
        End If
        If mvareRunMode IsNot Nothing Then
            oCNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
            For Each oAttribute In mvareRunMode.xmlNode.Attributes
                oCNode.Attributes.SetNamedItem(oAttribute.Clone)
            Next
            For Each oChildNode In mvareRunMode.xmlNode.ChildNodes
                oCNode.AppendChild(mvarXMLDOM.ImportNode(oChildNode.CloneNode(True), True))
            Next
            oCNode = Nothing
        End If
        If mvareErrorStatus IsNot Nothing Then
            oCNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
            For Each oAttribute In mvareErrorStatus.xmlNode.Attributes
                oCNode.Attributes.SetNamedItem(oAttribute.Clone)
            Next
            For Each oChildNode In mvareErrorStatus.xmlNode.ChildNodes
                oCNode.AppendChild(mvarXMLDOM.ImportNode(oChildNode.CloneNode(True), True))
            Next
            oCNode = Nothing
        End If
        If mvareErrorMessage IsNot Nothing Then
            oCNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
            For Each oAttribute In mvareErrorMessage.xmlNode.Attributes
                oCNode.Attributes.SetNamedItem(oAttribute.Clone)
            Next
            For Each oChildNode In mvareErrorMessage.xmlNode.ChildNodes
                oCNode.AppendChild(mvarXMLDOM.ImportNode(oChildNode.CloneNode(True), True))
            Next
            oCNode = Nothing
        End If
        oChildNode = Nothing
        oAttribute = Nothing
    End Sub
    ''' <summary>
    ''' For each of the four children, a matching element either refreshes the existing wrapper or
    ''' creates a new one. A missing element sets the field to Nothing, so GenerateXML will not
    ''' re-emit stale data. The EMR prefix in each query is resolved through NSManager.
    ''' </summary>
    Private Sub LoadNodes()
        mvarXMLElement = mvarXMLDOM.DocumentElement
        Dim oParent As XmlNode
        Dim nlParent As XmlNodeList
        With mvarXMLElement
            'collection class
            'non-repeating complextype/element/collection
            oParent = .SelectSingleNode("EMR:Instance", NSManager)
            If oParent IsNot Nothing Then
                If mvareInstance Is Nothing Then mvareInstance = New xEMRInstance
                mvareInstance.LoadXMLNode(oParent)
                oParent = Nothing
            Else
                mvareInstance = Nothing
            End If
            'non-repeating complextype/element/collection
            oParent = .SelectSingleNode("EMR:RunMode", NSManager)
            If oParent IsNot Nothing Then
                If mvareRunMode Is Nothing Then mvareRunMode = New xEMRRunMode
                mvareRunMode.LoadXMLNode(oParent)
                oParent = Nothing
            Else
                mvareRunMode = Nothing
            End If
            'non-repeating complextype/element/collection
            oParent = .SelectSingleNode("EMR:ErrorStatus", NSManager)
            If oParent IsNot Nothing Then
                If mvareErrorStatus Is Nothing Then mvareErrorStatus = New xEMRErrorStatus
                mvareErrorStatus.LoadXMLNode(oParent)
                oParent = Nothing
            Else
                mvareErrorStatus = Nothing
            End If
            'non-repeating complextype/element/collection
            oParent = .SelectSingleNode("EMR:ErrorMessage", NSManager)
            If oParent IsNot Nothing Then
                If mvareErrorMessage Is Nothing Then mvareErrorMessage = New xEMRErrorMessage
                mvareErrorMessage.LoadXMLNode(oParent)
                oParent = Nothing
            Else
                mvareErrorMessage = Nothing
            End If
        End With
        nlParent = Nothing
        oParent = Nothing
    End Sub
    ''' <summary>
    ''' Untyped attribute property: the getter returns an empty string when the attribute is absent,
    ''' because GetAttribute does so. The setter converts the value with CStr and writes it to the
    ''' root at once, with no need to call GenerateXML.
    ''' </summary>
    Public Property aID()
        Get
            'returns attribute value of mvarXMLElement
            InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(value)
            'sets attribute value of mvarXMLElement
            InitElement()
            mvarXMLElement.SetAttribute("ID", CStr(value))
        End Set
    End Property
    Public Property aClass()
        Get
            'returns attribute value of mvarXMLElement
            InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(value)
            'sets attribute value of mvarXMLElement
            InitElement()
            mvarXMLElement.SetAttribute("Class", CStr(value))
        End Set
    End Property
    Public Property aAlias()
        Get
            'returns attribute value of mvarXMLElement
            InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(value)
            'sets attribute value of mvarXMLElement
            InitElement()
            mvarXMLElement.SetAttribute("Alias", CStr(value))
        End Set
    End Property
    Public Property aKey()
        Get
            'returns attribute value of mvarXMLElement
            InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(value)
            'sets attribute value of mvarXMLElement
            InitElement()
            mvarXMLElement.SetAttribute("Key", CStr(value))
        End Set
    End Property
    Public Property aKeyCase()
        Get
            'returns attribute value of mvarXMLElement
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(value)
            'sets attribute value of mvarXMLElement
            InitElement()
            ' Only Title, Lower, Upper and Mixed pass without error. Any other value raises only
            ' when mvarSTValidations is on; otherwise it is still stored. For example, Camel with
            ' validations off ends up as KeyCase="Camel".
            Select Case value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    'invalid value specified
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, _
                        ".xEMRDeleteProcedure.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            ' This line is reached for every value that does not raise, whether it is valid or
            ' not.
            mvarXMLElement.SetAttribute("KeyCase", CStr(value))
        End Set
    End Property
    Public Property aType()
        Get
            'returns attribute value of mvarXMLElement
            InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(value)
            'sets attribute value of mvarXMLElement
            InitElement()
            mvarXMLElement.SetAttribute("Type", CStr(value))
        End Set
    End Property
    Public Property aSubtype()
        Get
            'returns attribute value of mvarXMLElement
            InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(value)
            'sets attribute value of mvarXMLElement
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", CStr(value))
        End Set
    End Property
    Public Property ahref()
        Get
            'returns attribute value of mvarXMLElement
            InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(value)
            'sets attribute value of mvarXMLElement
            InitElement()
            mvarXMLElement.SetAttribute("href", CStr(value))
        End Set
    End Property
    ''' <summary>
    ''' The getter creates an empty wrapper when none exists, so just reading eInstance makes an
    ''' EMR:Instance element appear the next time xmlNode is read.
    ''' </summary>
    Public Property eInstance() As xEMRInstance
        Get
            InitElement()
            If mvareInstance Is Nothing Then mvareInstance = New xEMRInstance
            eInstance = mvareInstance
        End Get
        Set(ByVal value As xEMRInstance)
            InitElement()
            mvareInstance = value
        End Set
    End Property
    ''' <summary>
    ''' Same lazy-create and store-by-reference pattern as eInstance, for the EMR:RunMode child.
    ''' </summary>
    Public Property eRunMode() As xEMRRunMode
        Get
            InitElement()
            If mvareRunMode Is Nothing Then mvareRunMode = New xEMRRunMode
            eRunMode = mvareRunMode
        End Get
        Set(ByVal value As xEMRRunMode)
            InitElement()
            mvareRunMode = value
        End Set
    End Property
    ''' <summary>
    ''' Same pattern for the EMR:ErrorStatus child; a read alone is enough to make it appear in
    ''' output.
    ''' </summary>
    Public Property eErrorStatus() As xEMRErrorStatus
        Get
            InitElement()
            If mvareErrorStatus Is Nothing Then mvareErrorStatus = New xEMRErrorStatus
            eErrorStatus = mvareErrorStatus
        End Get
        Set(ByVal value As xEMRErrorStatus)
            InitElement()
            mvareErrorStatus = value
        End Set
    End Property
    ''' <summary>
    ''' Same pattern for the EMR:ErrorMessage child, which GenerateXML always emits last, after the
    ''' other three children.
    ''' </summary>
    Public Property eErrorMessage() As xEMRErrorMessage
        Get
            InitElement()
            If mvareErrorMessage Is Nothing Then mvareErrorMessage = New xEMRErrorMessage
            eErrorMessage = mvareErrorMessage
        End Get
        Set(ByVal value As xEMRErrorMessage)
            InitElement()
            mvareErrorMessage = value
        End Set
    End Property

End Class
