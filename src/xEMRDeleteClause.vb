Imports System.Xml

''' <summary>
''' Wraps one DeleteClause element that sits as the root of its own private XmlDocument. Child parts
''' are held as objects and only become XML when xmlNode is read.
''' </summary>
Public Class xEMRDeleteClause

    Private mvarNamespacePrefix As String ' Assigned by Parent Class
    Private mvarNamespace As String ' Local
    Private mvarClsNamespace As String ' Assigned by Parent Class
    Private mvarClsSchemaName As String ' Assigned by Parent Class
    Private mvarXMLElement As System.Xml.XmlElement
    Private mvarXMLDOM As XmlDocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer
    '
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
    ''' Creates the root only once. An XmlDocument accepts a single document element, so this must
    ''' not run again while a root exists. With the prefix set in New, the element name becomes
    ''' "EMR:DeleteClause".
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub
    ''' <summary>
    ''' Every read rebuilds the child elements from the current child objects. Element children
    ''' added straight to the returned node are lost on the next read.
    ''' </summary>
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            'Update the XML node before returning root element
            GenerateXML()
            'Return the root element and its descendents to the caller
            xmlNode = mvarXMLElement
        End Get
    End Property
    '
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Try
            '
            With mvarXMLDOM
                ' Drops the current root first, because the document cannot hold a second document
                ' element.
                If Not .DocumentElement Is Nothing Then
                    .RemoveChild(.DocumentElement)
                End If
                ' A node owned by another XmlDocument cannot be appended here directly. It is
                ' deep-imported as a copy, so later changes to the caller's node do not reach this
                ' object.
                If (Not objXMLNode Is Nothing) Then
                    ' Import the root node from the XmlDocument that contains it
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If 'if last child in the xml element
                '
                ' Load nodes
                LoadNodes()
            End With
            ' Any exception during import or loading is swallowed and reported only as False.
            LoadXMLNode = True
        Catch ex As Exception
            LoadXMLNode = False
        End Try
    End Function
    '
    Public Sub New()
        ' Intialize DOM
        InitDOM()

        '27.10.2011 +++
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        '27.10.2011 ---
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "DeleteClause"
        ' Initialize elements (one only - no array references)

    End Sub
    ' Initialize DOM
    Private Sub InitDOM()
        ' Set DOM
        mvarXMLDOM = New XmlDocument

        '27.10.2011 +++
        ' Set NS Manager if not already defined
        ' No ns manager here
        '27.10.2011 ---
    End Sub
    '
    'Generate XML: Dom Tree
    Private Sub GenerateXML()

        Dim mvarXMLNodeChild As XmlNode
        Dim mvarXMLNodeItem As XmlNode
        Dim mvarXMLAttrib As XmlAttribute
        ' Initialize mvarXMLElement
        InitElement()
        ' Clean up the DOM node
        Dim objChildNodes As XmlNodeList = mvarXMLElement.SelectNodes("./*")
        For Each mvarXMLNodeItem In objChildNodes
            mvarXMLElement.RemoveChild(mvarXMLNodeItem)
        Next
        objChildNodes = Nothing
        '
        ' Instance
        If Not mvareInstance Is Nothing Then
            ' The child names always use the "EMR" prefix, whatever the prefix of this element.
            ' Each child's namespace comes from that child's own ClsNamespace. The output order is
            ' always Instance, RunMode, ErrorStatus, ErrorMessage, whatever order they were loaded
            ' in.
            mvarXMLNodeItem = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
            ' Copy attributes from original node
            For Each mvarXMLAttrib In mvareInstance.xmlNode.Attributes
                ' Reading the child's xmlNode regenerates the child's own tree first, so nested
                ' parts are current before they are copied.
                mvarXMLNodeItem.Attributes.SetNamedItem(mvarXMLAttrib.Clone)
            Next
            ' Copy original child elements to original node
            For Each mvarXMLNodeChild In mvareInstance.xmlNode.ChildNodes
                ' The child's nodes belong to the child's document, so they are imported into this
                ' document before they are appended.
                mvarXMLNodeItem.AppendChild(mvarXMLDOM.ImportNode(mvarXMLNodeChild.CloneNode(True), True))
            Next
            mvarXMLNodeItem = Nothing
        End If 'not mvareInstance is nothing
        ' RunMode
        If Not mvareRunMode Is Nothing Then
            mvarXMLNodeItem = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
            ' Copy attributes from original node
            For Each mvarXMLAttrib In mvareRunMode.xmlNode.Attributes
                mvarXMLNodeItem.Attributes.SetNamedItem(mvarXMLAttrib.Clone)
            Next
            ' Copy original child elements to original node
            For Each mvarXMLNodeChild In mvareRunMode.xmlNode.ChildNodes
                mvarXMLNodeItem.AppendChild(mvarXMLDOM.ImportNode(mvarXMLNodeChild.CloneNode(True), True))
            Next
            mvarXMLNodeItem = Nothing
        End If 'not mvareRunMode is nothing
        ' ErrorStatus
        If Not mvareErrorStatus Is Nothing Then
            mvarXMLNodeItem = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
            ' Copy attributes from original node
            For Each mvarXMLAttrib In mvareErrorStatus.xmlNode.Attributes
                mvarXMLNodeItem.Attributes.SetNamedItem(mvarXMLAttrib.Clone)
            Next
            ' Copy original child elements to original node
            For Each mvarXMLNodeChild In mvareErrorStatus.xmlNode.ChildNodes
                mvarXMLNodeItem.AppendChild(mvarXMLDOM.ImportNode(mvarXMLNodeChild.CloneNode(True), True))
            Next
            mvarXMLNodeItem = Nothing
        End If 'not mvareErrorStatus is nothing
        ' ErrorMessage
        If Not mvareErrorMessage Is Nothing Then
            mvarXMLNodeItem = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
            ' Copy attributes from original node
            For Each mvarXMLAttrib In mvareErrorMessage.xmlNode.Attributes
                mvarXMLNodeItem.Attributes.SetNamedItem(mvarXMLAttrib.Clone)
            Next
            ' Copy original child elements to original node
            For Each mvarXMLNodeChild In mvareErrorMessage.xmlNode.ChildNodes
                mvarXMLNodeItem.AppendChild(mvarXMLDOM.ImportNode(mvarXMLNodeChild.CloneNode(True), True))
            Next
            mvarXMLNodeItem = Nothing
        End If 'not mvareErrorMessage is nothing
        mvarXMLNodeChild = Nothing
        mvarXMLAttrib = Nothing

    End Sub
    '
    ' Load DOM Tree
    Private Sub LoadNodes()

        ' From here on the loaded root is the element that all properties read and write.
        mvarXMLElement = mvarXMLDOM.DocumentElement
        '
        Dim objNode As XmlNode
        Dim xmlNodes As XmlNodeList
        ' Extract element references from root: Attributes extracted by elements' Get procedures
        With mvarXMLElement
            ' Links
            ' Instance
            objNode = .SelectSingleNode("EMR:Instance", NSManager)
            ' The "EMR" prefix is resolved through NSManager. A child in a different namespace is
            ' not found, and it is treated as absent.
            If Not objNode Is Nothing Then
                ' An existing child object is reused and reloaded, not replaced. A child that is
                ' absent from the new XML drops its old object, so a later xmlNode read does not
                ' write it out.
                If mvareInstance Is Nothing Then
                    'Create the new object
                    mvareInstance = New xEMRInstance
                End If ' if mvareinstance is nothing
                ' Load the root node
                mvareInstance.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareInstance = Nothing
            End If ' if not objnode is nothing
            ' RunMode
            objNode = .SelectSingleNode("EMR:RunMode", NSManager)
            If Not objNode Is Nothing Then
                If mvareRunMode Is Nothing Then
                    'Create the new object
                    mvareRunMode = New xEMRRunMode
                End If ' if mvarerunmode is nothing
                ' Load the root node
                mvareRunMode.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareRunMode = Nothing
            End If ' if not objnode is nothing
            ' ErrorStatus
            objNode = .SelectSingleNode("EMR:ErrorStatus", NSManager)
            If Not objNode Is Nothing Then
                If mvareErrorStatus Is Nothing Then
                    'Create the new object
                    mvareErrorStatus = New xEMRErrorStatus
                End If ' if mvareerrorstatus is nothing
                ' Load the root node
                mvareErrorStatus.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareErrorStatus = Nothing
            End If ' if not objnode is nothing
            ' ErrorMessage
            objNode = .SelectSingleNode("EMR:ErrorMessage", NSManager)
            If Not objNode Is Nothing Then
                If mvareErrorMessage Is Nothing Then
                    'Create the new object
                    mvareErrorMessage = New xEMRErrorMessage
                End If ' if mvareerrormessage is nothing
                ' Load the root node
                mvareErrorMessage.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareErrorMessage = Nothing
            End If ' if not objnode is nothing
        End With ' mvarxmlelement
        xmlNodes = Nothing
        objNode = Nothing
    End Sub
    ''
    '
    'Properties
    Public Property aID() As Object
        Get
            InitElement()
            ' Reading an attribute also creates the root element if none exists yet. A missing
            ' attribute reads as an empty string.
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("ID", Value)
        End Set
    End Property
    Public Property aClass() As Object
        Get
            InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Class", Value)
        End Set
    End Property
    Public Property aAlias() As Object
        Get
            InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Alias", Value)
        End Set
    End Property
    Public Property aKey() As Object
        Get
            InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Key", Value)
        End Set
    End Property
    Public Property aKeyCase() As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            ' Only Title, Lower, Upper and Mixed pass the check. The comparison is exact, so
            ' "upper" counts as invalid.
            Select Case Value
                Case "Title", "Lower", "Upper", "Mixed"

                Case Else
                    ' When mvarSTValidations is not True, an invalid value raises nothing and is
                    ' still stored below.
                    If (mvarSTValidations = True) Then
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRDeleteClause.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
                    '
            End Select
            ' This line is reached only for accepted values, or for any value when validation is
            ' off.
            mvarXMLElement.SetAttribute("KeyCase", Value)
        End Set
    End Property
    Public Property aType() As Object
        Get
            InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Type", Value)
        End Set
    End Property
    Public Property aSubtype() As Object
        Get
            InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", Value)
        End Set
    End Property
    Public Property ahref() As Object
        Get
            InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("href", Value)
        End Set
    End Property
    '
    Private mvareInstance As xEMRInstance
    ''' <summary>
    ''' The getter creates an empty child on first access. Just reading this property is enough to
    ''' make an empty Instance element appear in the generated XML.
    ''' </summary>
    Public Property eInstance() As xEMRInstance
        Get
            'Initialize collection if not already set
            InitElement()
            If mvareInstance Is Nothing Then
                mvareInstance = New xEMRInstance
            End If
            eInstance = mvareInstance
        End Get
        Set(ByVal Value As xEMRInstance)
            'Set instance
            InitElement()
            ' Assigning Nothing removes the Instance element from the next generated XML. The
            ' object is stored by reference, so later changes made through the caller's object
            ' show up here.
            mvareInstance = Value
        End Set
    End Property
    Private mvareRunMode As xEMRRunMode
    Public Property eRunMode() As xEMRRunMode
        Get
            'Initialize collection if not already set
            InitElement()
            If mvareRunMode Is Nothing Then
                mvareRunMode = New xEMRRunMode
            End If
            eRunMode = mvareRunMode
        End Get
        Set(ByVal Value As xEMRRunMode)
            'Set instance
            InitElement()
            mvareRunMode = Value
        End Set
    End Property
    Private mvareErrorStatus As xEMRErrorStatus
    Public Property eErrorStatus() As xEMRErrorStatus
        Get
            'Initialize collection if not already set
            InitElement()
            If mvareErrorStatus Is Nothing Then
                mvareErrorStatus = New xEMRErrorStatus
            End If
            eErrorStatus = mvareErrorStatus
        End Get
        Set(ByVal Value As xEMRErrorStatus)
            'Set instance
            InitElement()
            mvareErrorStatus = Value
        End Set
    End Property
    Private mvareErrorMessage As xEMRErrorMessage
    Public Property eErrorMessage() As xEMRErrorMessage
        Get
            'Initialize collection if not already set
            InitElement()
            If mvareErrorMessage Is Nothing Then
                mvareErrorMessage = New xEMRErrorMessage
            End If
            eErrorMessage = mvareErrorMessage
        End Get
        Set(ByVal Value As xEMRErrorMessage)
            'Set instance
            InitElement()
            mvareErrorMessage = Value
        End Set
    End Property


End Class
