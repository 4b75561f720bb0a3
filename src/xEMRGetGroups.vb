' Wraps one GetGroups XML element held in a private XmlDocument. Attribute properties read and
' write the root element directly. Child elements are kept as separate typed member objects and
' are written into the root only when xmlNode is read, which calls GenerateXML to rebuild the
' children from the members that are set. LoadXMLNode works the other way: it replaces the root
' with a copy of a supplied node, and LoadNodes then refills or clears each member from its
' matching EMR-prefixed child. InitElement runs before most root access, so the root element is
' created lazily on first need.
Option Strict Off
Option Explicit On

Imports System.Xml

Public Class xEMRGetGroups
    ''' <summary>
    ''' Prefix for the root element's qualified name. The constructor sets it to EMR; when it is
    ''' empty, InitElement creates the root without a prefix.
    ''' </summary>
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    ''' <summary>
    ''' Namespace URI given to the root element when InitElement creates it. The constructor sets it
    ''' to the same value as mvarNamespace.
    ''' </summary>
    Private mvarClsNamespace As String
    ''' <summary>
    ''' Local name of the root element, GetGroups by default, so the default qualified name is
    ''' EMR:GetGroups.
    ''' </summary>
    Private mvarClsSchemaName As String
    ''' <summary>
    ''' Root element of mvarXMLDOM. It stays Nothing until InitElement creates it or LoadNodes takes
    ''' the loaded document element.
    ''' </summary>
    Private mvarXMLElement As System.Xml.XmlElement
    Private mvarXMLDOM As System.Xml.XmlDocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer
    ''' <summary>
    ''' Child member objects, each Nothing when absent. GenerateXML emits an element only for
    ''' members that are set, and LoadNodes resets a member to Nothing when its element is missing
    ''' from loaded XML.
    ''' </summary>
    Private mvareGroups As xEMRGroups
    Private mvareGroupsNamespace As xEMRGroupsNamespace
    Private mvareInstance As xEMRInstance
    Private mvareRunMode As xEMRRunMode
    Private mvareErrorStatus As xEMRErrorStatus
    Private mvareErrorMessage As xEMRErrorMessage
    Private mvareQuery As xEMRQuery

    Public ReadOnly Property ClsNamespace As String
        Get
            ClsNamespace = mvarClsNamespace
        End Get
    End Property

    Public ReadOnly Property NamespacePrefix As String
        ' Get the namespace prefix currently in use.
        Get
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property

    ''' <summary>
    ''' Creates and attaches the root only when none is held, so later calls leave an existing
    ''' element alone, including one taken from loaded XML by LoadNodes.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            ' Set the namespace.
            If mvarNamespacePrefix = "" Then
                ' With an empty prefix the element is created under the bare schema name, still in
                ' mvarClsNamespace.
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            ' Add the root element to the document.
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            ' Each read rebuilds the child elements from the current member objects first, so
            ' changes made through the e-properties show up. The caller receives the live root
            ' element, not a copy, so edits to it change this object's document.
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Returns True when the node loaded and False when any step threw. If objXMLNode is Nothing,
    ''' the document is left with no root, LoadNodes throws when it reads through the empty element,
    ''' and the result is False.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
        Try
            With mvarXMLDOM
                ' The old root is removed first because an XmlDocument holds only one document
                ' element, and appending a second would throw.
                If Not .DocumentElement Is Nothing Then .RemoveChild(.DocumentElement)
                ' ImportNode with deep True copies the node and its whole subtree into this
                ' document, so later edits here do not reach the caller's node.
                If Not objXMLNode Is Nothing Then .AppendChild(.ImportNode(objXMLNode, True))
                ' LoadNodes must run after the import, because it takes the new document element
                ' as mvarXMLElement and reads members from it.
                LoadNodes()
            End With
            LoadXMLNode = True
        Catch e As System.Exception
            LoadXMLNode = False
        End Try
    End Function

    Public Sub New()
        ' The document is created before anything else, so InitElement and the attribute
        ' properties always have a DOM to build on.
        InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "GetGroups"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New System.Xml.XmlDocument()
    End Sub

    Private Sub GenerateXML()
        Dim objNodeList As System.Xml.XmlNodeList
        Dim objNode As System.Xml.XmlNode
        Dim objChildNode As System.Xml.XmlNode
        Dim objAttribute As System.Xml.XmlAttribute
        InitElement()
        ' Remove all child nodes (except property) before regenerating.
        objNodeList = mvarXMLElement.SelectNodes("./*")
        For Each objNode In objNodeList
            mvarXMLElement.RemoveChild(objNode)
        Next
        objNodeList = Nothing
        ' Generate XML for all members, passing the member's
        ' XML node or DOM depending on what it expects.

        If Not mvareGroups Is Nothing Then
            ' Children are appended in a fixed order, Groups through Query. Each uses the literal
            ' EMR prefix whatever mvarNamespacePrefix holds, with the member's own ClsNamespace as
            ' its URI.
            objNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Groups", mvareGroups.ClsNamespace))
            ' Copy attributes.
            For Each objAttribute In mvareGroups.xmlNode.Attributes
                ' Attributes of the member's node are cloned one at a time onto the new element.
                ' SetNamedItem replaces any attribute already there with the same name.
                objNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            For Each objChildNode In mvareGroups.xmlNode.ChildNodes
                ' Each child is deep-cloned and imported into this document, so the member's own
                ' tree is neither moved nor altered.
                objNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode.CloneNode(True), True))
            Next
            objNode = Nothing
        End If
        ' GroupsNamespace, and each member after it, repeats the same create, copy-attributes and
        ' import-children steps as Groups.
        If Not mvareGroupsNamespace Is Nothing Then
            objNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:GroupsNamespace", mvareGroupsNamespace.ClsNamespace))
            ' Copy attributes.
            For Each objAttribute In mvareGroupsNamespace.xmlNode.Attributes
                objNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            For Each objChildNode In mvareGroupsNamespace.xmlNode.ChildNodes
                objNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode.CloneNode(True), True))
            Next
            objNode = Nothing
        End If
        If Not mvareInstance Is Nothing Then
            objNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
            ' Copy attributes.
            For Each objAttribute In mvareInstance.xmlNode.Attributes
                objNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            For Each objChildNode In mvareInstance.xmlNode.ChildNodes
                objNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode.CloneNode(True), True))
            Next
            objNode = Nothing
        End If
        If Not mvareRunMode Is Nothing Then
            objNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
            ' Copy attributes.
            For Each objAttribute In mvareRunMode.xmlNode.Attributes
                objNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            For Each objChildNode In mvareRunMode.xmlNode.ChildNodes
                objNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode.CloneNode(True), True))
            Next
            objNode = Nothing
        End If
        If Not mvareErrorStatus Is Nothing Then
            objNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
            ' Copy attributes.
            For Each objAttribute In mvareErrorStatus.xmlNode.Attributes
                objNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            For Each objChildNode In mvareErrorStatus.xmlNode.ChildNodes
                objNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode.CloneNode(True), True))
            Next
            objNode = Nothing
        End If
        If Not mvareErrorMessage Is Nothing Then
            objNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
            ' Copy attributes.
            For Each objAttribute In mvareErrorMessage.xmlNode.Attributes
                objNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            For Each objChildNode In mvareErrorMessage.xmlNode.ChildNodes
                objNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode.CloneNode(True), True))
            Next
            objNode = Nothing
        End If
        ' Query is written last, so it always follows every other generated child.
        If Not mvareQuery Is Nothing Then
            objNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Query", mvareQuery.ClsNamespace))
            ' Copy attributes.
            For Each objAttribute In mvareQuery.xmlNode.Attributes
                objNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            For Each objChildNode In mvareQuery.xmlNode.ChildNodes
                objNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode.CloneNode(True), True))
            Next
            objNode = Nothing
        End If
        objChildNode = Nothing
        objAttribute = Nothing
    End Sub

    Private Sub LoadNodes()
        Dim objNode As System.Xml.XmlNode
        Dim objNodeList As System.Xml.XmlNodeList
        Dim objRootNode As System.Xml.XmlElement
        ' Members found in the XML are loaded into the existing instance, so references handed
        ' out earlier stay valid. Members absent from the XML are dropped and not emitted by
        ' GenerateXML.
        mvarXMLElement = mvarXMLDOM.DocumentElement
        ' mvarXMLElement now points at the loaded root and replaces any element InitElement made
        ' earlier, so attribute getters return the loaded values.
        With mvarXMLElement
            ' Look for each child node and instantiate.
            objNode = .SelectSingleNode("EMR:Groups", NSManager)
            ' SelectSingleNode resolves the EMR prefix through NSManager and looks only at direct
            ' children, returning the first match. If the root holds two EMR:Groups children, only
            ' the first is loaded.
            If Not objNode Is Nothing Then
                ' An existing member is reused rather than replaced, so a caller still holding the
                ' object from eGroups sees the reloaded content.
                If mvareGroups Is Nothing Then
                    mvareGroups = New xEMRGroups
                End If
                ' Pass the node reference.
                mvareGroups.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                ' Dropping the member makes the next GenerateXML omit Groups, though a later read
                ' of eGroups would create an empty one again.
                mvareGroups = Nothing
            End If
            ' The remaining members follow the same reuse-or-drop rule, in the same order that
            ' GenerateXML writes them.
            objNode = .SelectSingleNode("EMR:GroupsNamespace", NSManager)
            If Not objNode Is Nothing Then
                If mvareGroupsNamespace Is Nothing Then
                    mvareGroupsNamespace = New xEMRGroupsNamespace
                End If
                ' Pass the node reference.
                mvareGroupsNamespace.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareGroupsNamespace = Nothing
            End If
            objNode = .SelectSingleNode("EMR:Instance", NSManager)
            If Not objNode Is Nothing Then
                If mvareInstance Is Nothing Then
                    mvareInstance = New xEMRInstance
                End If
                ' Pass the node reference.
                mvareInstance.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareInstance = Nothing
            End If
            objNode = .SelectSingleNode("EMR:RunMode", NSManager)
            If Not objNode Is Nothing Then
                If mvareRunMode Is Nothing Then
                    mvareRunMode = New xEMRRunMode
                End If
                ' Pass the node reference.
                mvareRunMode.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareRunMode = Nothing
            End If
            objNode = .SelectSingleNode("EMR:ErrorStatus", NSManager)
            If Not objNode Is Nothing Then
                If mvareErrorStatus Is Nothing Then
                    mvareErrorStatus = New xEMRErrorStatus
                End If
                ' Pass the node reference.
                mvareErrorStatus.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareErrorStatus = Nothing
            End If
            objNode = .SelectSingleNode("EMR:ErrorMessage", NSManager)
            If Not objNode Is Nothing Then
                If mvareErrorMessage Is Nothing Then
                    mvareErrorMessage = New xEMRErrorMessage
                End If
                ' Pass the node reference.
                mvareErrorMessage.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareErrorMessage = Nothing
            End If
            objNode = .SelectSingleNode("EMR:Query", NSManager)
            If Not objNode Is Nothing Then
                If mvareQuery Is Nothing Then
                    mvareQuery = New xEMRQuery
                End If
                ' Pass the node reference.
                mvareQuery.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareQuery = Nothing
            End If
        End With
        objRootNode = Nothing
        objNodeList = Nothing
        objNode = Nothing
    End Sub

    ''' <summary>
    ''' Each attribute property calls InitElement first so the root exists. GetAttribute returns an
    ''' empty string when the attribute is absent, so an unset ID reads as "" rather than Nothing.
    ''' </summary>
    Public Property aID() As Object
        Get
            InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            ' With Option Strict Off, the Object value is converted to a string at run time when
            ' it is passed to SetAttribute.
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
            ' A value matching one of the four listed names hits an empty Case and goes straight
            ' on to the write.
            Select Case Value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    ' The error is raised only when mvarSTValidations is true. Otherwise an
                    ' unlisted value, such as Camel, is still written by the next line.
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGetGroups.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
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

    ''' <summary>
    ''' The getter creates an empty member when none exists, so just reading eGroups makes an
    ''' EMR:Groups element appear on the next xmlNode read.
    ''' </summary>
    Public Property eGroups() As xEMRGroups
        Get
            InitElement()
            If mvareGroups Is Nothing Then
                mvareGroups = New xEMRGroups
            End If
            eGroups = mvareGroups
        End Get
        Set(ByVal Value As xEMRGroups)
            ' Assigning Nothing removes Groups from generated output. An assigned object is held
            ' by reference, so later changes to it show up the next time xmlNode is read.
            InitElement()
            mvareGroups = Value
        End Set
    End Property

    Public Property eGroupsNamespace() As xEMRGroupsNamespace
        Get
            InitElement()
            If mvareGroupsNamespace Is Nothing Then
                mvareGroupsNamespace = New xEMRGroupsNamespace
            End If
            eGroupsNamespace = mvareGroupsNamespace
        End Get
        Set(ByVal Value As xEMRGroupsNamespace)
            InitElement()
            mvareGroupsNamespace = Value
        End Set
    End Property

    ''' <summary>
    ''' Same lazy creation as eGroups: reading eInstance guarantees a non-Nothing member and
    ''' therefore an EMR:Instance element in the next generated XML.
    ''' </summary>
    Public Property eInstance() As xEMRInstance
        Get
            InitElement()
            If mvareInstance Is Nothing Then
                mvareInstance = New xEMRInstance
            End If
            eInstance = mvareInstance
        End Get
        Set(ByVal Value As xEMRInstance)
            InitElement()
            mvareInstance = Value
        End Set
    End Property

    Public Property eRunMode() As xEMRRunMode
        Get
            InitElement()
            If mvareRunMode Is Nothing Then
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
    ''' Reading eErrorStatus likewise creates the member on demand, so an ErrorStatus element is
    ''' emitted even if nothing is set on it.
    ''' </summary>
    Public Property eErrorStatus() As xEMRErrorStatus
        Get
            InitElement()
            If mvareErrorStatus Is Nothing Then
                mvareErrorStatus = New xEMRErrorStatus
            End If
            eErrorStatus = mvareErrorStatus
        End Get
        Set(ByVal Value As xEMRErrorStatus)
            InitElement()
            mvareErrorStatus = Value
        End Set
    End Property

    Public Property eErrorMessage() As xEMRErrorMessage
        Get
            InitElement()
            If mvareErrorMessage Is Nothing Then
                mvareErrorMessage = New xEMRErrorMessage
            End If
            eErrorMessage = mvareErrorMessage
        End Get
        Set(ByVal Value As xEMRErrorMessage)
            InitElement()
            mvareErrorMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' The eQuery getter and setter follow the same rules: reading creates an empty member, and
    ''' setting Nothing removes EMR:Query from output.
    ''' </summary>
    Public Property eQuery() As xEMRQuery
        Get
            InitElement()
            If mvareQuery Is Nothing Then
                mvareQuery = New xEMRQuery
            End If
            eQuery = mvareQuery
        End Get
        Set(ByVal Value As xEMRQuery)
            InitElement()
            mvareQuery = Value
        End Set
    End Property
End Class
