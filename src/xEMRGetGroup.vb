' Wraps one GetGroup XML element and its eleven optional child parts, each kept as a separate
' object, so a caller can read or build the element through typed properties. Loading goes from
' LoadXMLNode to LoadNodes: the given node is imported into a private XmlDocument, and each child
' element found is handed to the matching child object. Output goes the other way: the xmlNode
' getter calls GenerateXML, which rebuilds the child elements from whichever child objects are
' set. Attributes are read and written directly on the root element. Child parts live only in the
' fields until GenerateXML copies them in.
Imports System.Xml
Public Class xEMRGetGroup
  Private mvarNamespacePrefix As String
  Private mvarNamespace As String
  Private mvarClsNamespace As String
  Private mvarClsSchemaName As String
  ''' <summary>
  ''' The root element. It is Nothing until InitElement creates it or LoadNodes points it at a
  ''' loaded document element, and in both cases it belongs to mvarXMLDOM.
  ''' </summary>
  Private mvarXMLElement As XmlElement
  Private mvarXMLDOM As XmlDocument
  Private mvarIsEmpty As Boolean
  Private iStatus As Integer
  
  'local variable(s) to hold property value(s)
  Private mvareGroup As xEMRGroup 'local copy
  Private mvareInstance As xEMRInstance 'local copy
  Private mvareRole As xEMRRole 'local copy
  Private mvareGroupUsers As xEMRGroupUsers 'local copy
  Private mvareCreatedDateTime As xEMRCreatedDateTime 'local copy
  Private mvareCreatedBy As xEMRCreatedBy 'local copy
  Private mvareUpdatedDateTime As xEMRUpdatedDateTime 'local copy
  Private mvareUpdatedBy As xEMRUpdatedBy 'local copy
  Private mvareRunMode As xEMRRunMode 'local copy
  Private mvareErrorStatus As xEMRErrorStatus 'local copy
  Private mvareErrorMessage As xEMRErrorMessage 'local copy
  ''' <summary>
  ''' Exposed so a containing object can place this element in the right namespace, the same way
  ''' GenerateXML below reads ClsNamespace from each child object.
  ''' </summary>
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
    ' Builds the root only once. After the first call, or after LoadNodes has set the field, later
    ' calls do nothing, so every property can call this first without harm.
    If mvarXMLElement Is Nothing Then
      ' With an empty prefix the element name is unqualified but still in the class namespace.
      ' With the prefix set in the constructor, the qualified name becomes EMR:GetGroup.
      If mvarNamespacePrefix = "" Then
          mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
      Else
          mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
      End If
      ' The new element becomes the document element. An XmlDocument accepts only one, which is
      ' why this step runs only while the field is Nothing.
      mvarXMLDOM.AppendChild(mvarXMLElement)
    End If
  End Sub
  
  ''' <summary>
  ''' Every read rebuilds the child elements from the fields. Changes made directly to the children
  ''' of the returned element are therefore lost on the next read, while its attributes survive
  ''' because GenerateXML removes only element children.
  ''' </summary>
  ReadOnly Property xmlNode() As XmlElement
    Get
        GenerateXML()
        xmlNode = mvarXMLElement
    End Get
  End Property
   ''' <summary>
   ''' Replaces the whole content with a copy of the given node and refreshes every child object
   ''' from it. It returns False instead of throwing when any step fails.
   ''' </summary>
   Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
    Try
        With mvarXMLDOM
            ' The old root is removed first because the document can hold only one document
            ' element, and the append below would otherwise be refused.
            If .DocumentElement IsNot Nothing Then
                .RemoveChild(.DocumentElement)
            End If
            ' When Nothing is passed, the document is left without a root. LoadNodes then has no
            ' element to query, the exception is caught, and the function returns False with the
            ' child fields unchanged.
            If Not (objXMLNode Is Nothing) Then
                ' ImportNode with deep set to True copies the node and all its descendants into
                ' this document. The caller's node is not attached here, so later edits to it do
                ' not reach this object.
                .AppendChild(.ImportNode(objXMLNode, True))
            End If
            ' Child objects whose elements are absent from the new node are cleared.
            LoadNodes()
        End With
        LoadXMLNode = True
    Catch ex As Exception
        LoadXMLNode = False
    End Try
  End Function

 ''' <summary>
 ''' Only sets names. The root element is not built until a property or xmlNode first calls
 ''' InitElement, so the prefix and schema name are already fixed by then.
 ''' </summary>
 Public Sub New()
   
     InitDOM()
     mvarNamespacePrefix = "EMR"
     mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
     mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
     mvarClsSchemaName = "GetGroup"
  End Sub
  
  Private Sub InitDOM()
    mvarXMLDOM = New XmlDocument
  End Sub
  Private Sub GenerateXML()
    Dim oNode As XmlNode
    Dim oChildNode As XmlNode
    Dim oChildAttrib As XmlAttribute
    'Force add of node
    InitElement()
    Dim oNodeList As XmlNodeList
    'clear out existing elements
    oNodeList = mvarXMLElement.SelectNodes("./*")
    For Each oNode In oNodeList
      mvarXMLElement.RemoveChild(oNode)
    Next
    oNodeList = Nothing
    ' Each block follows the same pattern. It creates an element named with the EMR prefix in the
    ' child's own namespace, copies the attributes of the element the child object returns from
    ' xmlNode, then imports deep copies of that element's child nodes. The block order fixes the
    ' output order, whatever order the loaded source had.
    If Not (mvareGroup Is Nothing) Then
      oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Group", mvareGroup.ClsNamespace))
      For Each oChildAttrib In mvareGroup.xmlNode.Attributes
        ' Attributes are cloned rather than moved, so the child object's own element keeps its
        ' attributes.
        oNode.Attributes.SetNamedItem(oChildAttrib.Clone)
      Next
      For Each oChildNode In mvareGroup.xmlNode.ChildNodes
        ' Child nodes are cloned and imported into this document because nodes owned by another
        ' document cannot be appended here directly.
        oNode.AppendChild(mvarXMLDOM.ImportNode(oChildNode.CloneNode(True), True))
      Next
      oNode = Nothing
    End If
    If Not (mvareInstance Is Nothing) Then
      oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
      For Each oChildAttrib In mvareInstance.xmlNode.Attributes
        oNode.Attributes.SetNamedItem(oChildAttrib.Clone)
      Next
      For Each oChildNode In mvareInstance.xmlNode.ChildNodes
        oNode.AppendChild(mvarXMLDOM.ImportNode(oChildNode.CloneNode(True), True))
      Next
      oNode = Nothing
    End If
    If Not (mvareRole Is Nothing) Then
      oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Role", mvareRole.ClsNamespace))
      For Each oChildAttrib In mvareRole.xmlNode.Attributes
        oNode.Attributes.SetNamedItem(oChildAttrib.Clone)
      Next
      For Each oChildNode In mvareRole.xmlNode.ChildNodes
        oNode.AppendChild(mvarXMLDOM.ImportNode(oChildNode.CloneNode(True), True))
      Next
      oNode = Nothing
    End If
    ' Same copy as for Group, applied to the group users part.
    If Not (mvareGroupUsers Is Nothing) Then
      oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:GroupUsers", mvareGroupUsers.ClsNamespace))
      For Each oChildAttrib In mvareGroupUsers.xmlNode.Attributes
        oNode.Attributes.SetNamedItem(oChildAttrib.Clone)
      Next
      For Each oChildNode In mvareGroupUsers.xmlNode.ChildNodes
        oNode.AppendChild(mvarXMLDOM.ImportNode(oChildNode.CloneNode(True), True))
      Next
      oNode = Nothing
    End If
    If Not (mvareCreatedDateTime Is Nothing) Then
      oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:CreatedDateTime", mvareCreatedDateTime.ClsNamespace))
      For Each oChildAttrib In mvareCreatedDateTime.xmlNode.Attributes
        oNode.Attributes.SetNamedItem(oChildAttrib.Clone)
      Next
      For Each oChildNode In mvareCreatedDateTime.xmlNode.ChildNodes
        oNode.AppendChild(mvarXMLDOM.ImportNode(oChildNode.CloneNode(True), True))
      Next
      oNode = Nothing
    End If
    If Not (mvareCreatedBy Is Nothing) Then
      oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:CreatedBy", mvareCreatedBy.ClsNamespace))
      For Each oChildAttrib In mvareCreatedBy.xmlNode.Attributes
        oNode.Attributes.SetNamedItem(oChildAttrib.Clone)
      Next
      For Each oChildNode In mvareCreatedBy.xmlNode.ChildNodes
        oNode.AppendChild(mvarXMLDOM.ImportNode(oChildNode.CloneNode(True), True))
      Next
      oNode = Nothing
    End If
    If Not (mvareUpdatedDateTime Is Nothing) Then
      oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:UpdatedDateTime", mvareUpdatedDateTime.ClsNamespace))
      For Each oChildAttrib In mvareUpdatedDateTime.xmlNode.Attributes
        oNode.Attributes.SetNamedItem(oChildAttrib.Clone)
      Next
      For Each oChildNode In mvareUpdatedDateTime.xmlNode.ChildNodes
        oNode.AppendChild(mvarXMLDOM.ImportNode(oChildNode.CloneNode(True), True))
      Next
      oNode = Nothing
    End If
    If Not (mvareUpdatedBy Is Nothing) Then
      oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:UpdatedBy", mvareUpdatedBy.ClsNamespace))
      For Each oChildAttrib In mvareUpdatedBy.xmlNode.Attributes
        oNode.Attributes.SetNamedItem(oChildAttrib.Clone)
      Next
      For Each oChildNode In mvareUpdatedBy.xmlNode.ChildNodes
        oNode.AppendChild(mvarXMLDOM.ImportNode(oChildNode.CloneNode(True), True))
      Next
      oNode = Nothing
    End If
    ' RunMode, then the two error parts, are written last, following the block order.
    If Not (mvareRunMode Is Nothing) Then
      oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
      For Each oChildAttrib In mvareRunMode.xmlNode.Attributes
        oNode.Attributes.SetNamedItem(oChildAttrib.Clone)
      Next
      For Each oChildNode In mvareRunMode.xmlNode.ChildNodes
        oNode.AppendChild(mvarXMLDOM.ImportNode(oChildNode.CloneNode(True), True))
      Next
      oNode = Nothing
    End If
    If Not (mvareErrorStatus Is Nothing) Then
      oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
      For Each oChildAttrib In mvareErrorStatus.xmlNode.Attributes
        oNode.Attributes.SetNamedItem(oChildAttrib.Clone)
      Next
      For Each oChildNode In mvareErrorStatus.xmlNode.ChildNodes
        oNode.AppendChild(mvarXMLDOM.ImportNode(oChildNode.CloneNode(True), True))
      Next
      oNode = Nothing
    End If
    If Not (mvareErrorMessage Is Nothing) Then
      oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
      For Each oChildAttrib In mvareErrorMessage.xmlNode.Attributes
        oNode.Attributes.SetNamedItem(oChildAttrib.Clone)
      Next
      For Each oChildNode In mvareErrorMessage.xmlNode.ChildNodes
        oNode.AppendChild(mvarXMLDOM.ImportNode(oChildNode.CloneNode(True), True))
      Next
      oNode = Nothing
    End If
    oChildNode = Nothing
    oChildAttrib = Nothing
  End Sub
  ''' <summary>
  ''' Points the root at the loaded document element. Then, for each of the eleven child names, it
  ''' either loads the first matching element into a child object or clears that field.
  ''' </summary>
  Private Sub LoadNodes()
    Dim oNode As XmlNode
    Dim oNodeList As XmlNodeList
    Dim oElement As XmlElement
    mvarXMLElement = mvarXMLDOM.DocumentElement
    oElement = mvarXMLElement
    ' The EMR prefix in the query resolves through the namespace manager in
    ' modxResponseEMR0011VBn40. Only the first matching direct child is taken, so a second
    ' EMR:Group element would be ignored.
    oNode = oElement.SelectSingleNode("EMR:Group", modxResponseEMR0011VBn40.NSManager)
    If Not (oNode Is Nothing) Then
      ' An existing object is reused rather than replaced. A reference a caller got earlier from
      ' eGroup stays linked to this parent and sees the newly loaded data.
      If mvareGroup Is Nothing Then
        mvareGroup = New xEMRGroup
      End If
      mvareGroup.LoadXMLNode(oNode)
      oNode = Nothing
    Else
      ' Clearing the field means GenerateXML will no longer write a Group element, and the next
      ' read of eGroup creates a fresh empty one.
      mvareGroup = Nothing
    End If
    oNode = oElement.SelectSingleNode("EMR:Instance", modxResponseEMR0011VBn40.NSManager)
    If Not (oNode Is Nothing) Then
      If mvareInstance Is Nothing Then
        mvareInstance = New xEMRInstance
      End If
      mvareInstance.LoadXMLNode(oNode)
      oNode = Nothing
    Else
      mvareInstance = Nothing
    End If
    oNode = oElement.SelectSingleNode("EMR:Role", modxResponseEMR0011VBn40.NSManager)
    If Not (oNode Is Nothing) Then
      If mvareRole Is Nothing Then
        mvareRole = New xEMRRole
      End If
      mvareRole.LoadXMLNode(oNode)
      oNode = Nothing
    Else
      mvareRole = Nothing
    End If
    ' Same load-or-clear step for the group users part; an existing object is reloaded in place.
    oNode = oElement.SelectSingleNode("EMR:GroupUsers", modxResponseEMR0011VBn40.NSManager)
    If Not (oNode Is Nothing) Then
      If mvareGroupUsers Is Nothing Then
        mvareGroupUsers = New xEMRGroupUsers
      End If
      mvareGroupUsers.LoadXMLNode(oNode)
      oNode = Nothing
    Else
      mvareGroupUsers = Nothing
    End If
    oNode = oElement.SelectSingleNode("EMR:CreatedDateTime", modxResponseEMR0011VBn40.NSManager)
    If Not (oNode Is Nothing) Then
      If mvareCreatedDateTime Is Nothing Then
        mvareCreatedDateTime = New xEMRCreatedDateTime
      End If
      mvareCreatedDateTime.LoadXMLNode(oNode)
      oNode = Nothing
    Else
      mvareCreatedDateTime = Nothing
    End If
    oNode = oElement.SelectSingleNode("EMR:CreatedBy", modxResponseEMR0011VBn40.NSManager)
    If Not (oNode Is Nothing) Then
      If mvareCreatedBy Is Nothing Then
        mvareCreatedBy = New xEMRCreatedBy
      End If
      mvareCreatedBy.LoadXMLNode(oNode)
      oNode = Nothing
    Else
      mvareCreatedBy = Nothing
    End If
    oNode = oElement.SelectSingleNode("EMR:UpdatedDateTime", modxResponseEMR0011VBn40.NSManager)
    If Not (oNode Is Nothing) Then
      If mvareUpdatedDateTime Is Nothing Then
        mvareUpdatedDateTime = New xEMRUpdatedDateTime
      End If
      mvareUpdatedDateTime.LoadXMLNode(oNode)
      oNode = Nothing
    Else
      mvareUpdatedDateTime = Nothing
    End If
    oNode = oElement.SelectSingleNode("EMR:UpdatedBy", modxResponseEMR0011VBn40.NSManager)
    If Not (oNode Is Nothing) Then
      If mvareUpdatedBy Is Nothing Then
        mvareUpdatedBy = New xEMRUpdatedBy
      End If
      mvareUpdatedBy.LoadXMLNode(oNode)
      oNode = Nothing
    Else
      mvareUpdatedBy = Nothing
    End If
    oNode = oElement.SelectSingleNode("EMR:RunMode", modxResponseEMR0011VBn40.NSManager)
    If Not (oNode Is Nothing) Then
      If mvareRunMode Is Nothing Then
        mvareRunMode = New xEMRRunMode
      End If
      mvareRunMode.LoadXMLNode(oNode)
      oNode = Nothing
    Else
      mvareRunMode = Nothing
    End If
    ' The error status part follows the same rule, so a response without it leaves the field
    ' Nothing after loading.
    oNode = oElement.SelectSingleNode("EMR:ErrorStatus", modxResponseEMR0011VBn40.NSManager)
    If Not (oNode Is Nothing) Then
      If mvareErrorStatus Is Nothing Then
        mvareErrorStatus = New xEMRErrorStatus
      End If
      mvareErrorStatus.LoadXMLNode(oNode)
      oNode = Nothing
    Else
      mvareErrorStatus = Nothing
    End If
    oNode = oElement.SelectSingleNode("EMR:ErrorMessage", modxResponseEMR0011VBn40.NSManager)
    If Not (oNode Is Nothing) Then
      If mvareErrorMessage Is Nothing Then
        mvareErrorMessage = New xEMRErrorMessage
      End If
      mvareErrorMessage.LoadXMLNode(oNode)
      oNode = Nothing
    Else
      mvareErrorMessage = Nothing
    End If
    oElement = Nothing
    oNodeList = Nothing
    oNode = Nothing
  End Sub
  ''' <summary>
  ''' As with the other attribute properties, reading returns an empty string when the attribute is
  ''' absent, because XmlElement.GetAttribute does so. Writing creates the root first, so it works
  ''' on a new object.
  ''' </summary>
  Public Property aID() As Object
    Get
        InitElement()
        aID = mvarXMLElement.GetAttribute("ID")
    End Get
    Set(objValue As Object)
        InitElement()
        ' The value passes through as Object and is converted to a string for SetAttribute, so a
        ' number such as 42 is stored as the text 42.
        mvarXMLElement.SetAttribute("ID", objValue)
    End Set
  End Property
  Public Property aClass() As Object
    Get
        InitElement()
        aClass = mvarXMLElement.GetAttribute("Class")
    End Get
    Set(objValue As Object)
        InitElement()
        mvarXMLElement.SetAttribute("Class", objValue)
    End Set
  End Property
  Public Property aAlias() As Object
    Get
        InitElement()
        aAlias = mvarXMLElement.GetAttribute("Alias")
    End Get
    Set(objValue As Object)
        InitElement()
        mvarXMLElement.SetAttribute("Alias", objValue)
    End Set
  End Property
  Public Property aKey() As Object
    Get
        InitElement()
        aKey = mvarXMLElement.GetAttribute("Key")
    End Get
    Set(objValue As Object)
        InitElement()
        mvarXMLElement.SetAttribute("Key", objValue)
    End Set
  End Property
  ''' <summary>
  ''' Writes are checked against four allowed words: Title, Lower, Upper and Mixed. The check
  ''' applies only when the mvarSTValidations flag in modxResponseEMR0011VBn40 is on; with it off,
  ''' any value is stored.
  ''' </summary>
  Public Property aKeyCase() As Object
    Get
        InitElement()
        aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
    End Get
    Set(objValue As Object)
        InitElement()
        Select Case objValue
            Case "Title", "Lower", "Upper", "Mixed" 'OK
            Case Else
                ' Err.Raise leaves the setter before SetAttribute runs. A rejected value such as
                ' Proper therefore leaves the previous KeyCase attribute in place, and the error
                ' names this element's local name.
                If modxResponseEMR0011VBn40.mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGetGroup.aKeyCase", "Invalid enumeration value '" + objValue + "'" + " for element " + mvarXMLElement.LocalName)
        End Select
        mvarXMLElement.SetAttribute("KeyCase", objValue)
    End Set
  End Property
  Public Property aType() As Object
    Get
        InitElement()
        aType = mvarXMLElement.GetAttribute("Type")
    End Get
    Set(objValue As Object)
        InitElement()
        mvarXMLElement.SetAttribute("Type", objValue)
    End Set
  End Property
  Public Property aSubtype() As Object
    Get
        InitElement()
        aSubtype = mvarXMLElement.GetAttribute("Subtype")
    End Get
    Set(objValue As Object)
        InitElement()
        mvarXMLElement.SetAttribute("Subtype", objValue)
    End Set
  End Property
  ''' <summary>
  ''' Stored under the plain attribute name href with no namespace, like the other attributes here.
  ''' </summary>
  Public Property ahref() As Object
    Get
        InitElement()
        ahref = mvarXMLElement.GetAttribute("href")
    End Get
    Set(objValue As Object)
        InitElement()
        mvarXMLElement.SetAttribute("href", objValue)
    End Set
  End Property
  ''' <summary>
  ''' The getter creates an empty child on first read. Merely reading eGroup therefore makes
  ''' GenerateXML write an EMR:Group element from then on; assigning Nothing through the setter
  ''' drops it again.
  ''' </summary>
  Public Property eGroup() As xEMRGroup
    Get
        InitElement()
        If mvareGroup Is Nothing Then
            mvareGroup = New xEMRGroup
        End If
        eGroup = mvareGroup
    End Get
    Set(value As xEMRGroup)
        InitElement()
        ' Stores the reference itself, not a copy. Later changes to the passed object show up at
        ' the next GenerateXML, and passing Nothing removes the element from the output.
        mvareGroup = value
    End Set
  End Property

  ''' <summary>
  ''' Same lazy creation and reference storage as eGroup, for the instance part.
  ''' </summary>
  Public Property eInstance() As xEMRInstance
    Get
        InitElement()
        If mvareInstance Is Nothing Then
            mvareInstance = New xEMRInstance
        End If
        eInstance = mvareInstance
    End Get
    Set(value As xEMRInstance)
        InitElement()
        mvareInstance = value
    End Set
  End Property

  Public Property eRole() As xEMRRole
    Get
        InitElement()
        If mvareRole Is Nothing Then
            mvareRole = New xEMRRole
        End If
        eRole = mvareRole
    End Get
    Set(value As xEMRRole)
        InitElement()
        mvareRole = value
    End Set
  End Property

  ''' <summary>
  ''' Reading this property, even just to check it, adds an EMR:GroupUsers element to the next
  ''' output.
  ''' </summary>
  Public Property eGroupUsers() As xEMRGroupUsers
    Get
        InitElement()
        If mvareGroupUsers Is Nothing Then
            mvareGroupUsers = New xEMRGroupUsers
        End If
        eGroupUsers = mvareGroupUsers
    End Get
    Set(value As xEMRGroupUsers)
        InitElement()
        mvareGroupUsers = value
    End Set
  End Property

  ''' <summary>
  ''' Behaves like eGroup. Setting a created timestamp object here is all that is needed for it to
  ''' appear in xmlNode.
  ''' </summary>
  Public Property eCreatedDateTime() As xEMRCreatedDateTime
    Get
        InitElement()
        If mvareCreatedDateTime Is Nothing Then
            mvareCreatedDateTime = New xEMRCreatedDateTime
        End If
        eCreatedDateTime = mvareCreatedDateTime
    End Get
    Set(value As xEMRCreatedDateTime)
        InitElement()
        mvareCreatedDateTime = value
    End Set
  End Property

  Public Property eCreatedBy() As xEMRCreatedBy
    Get
        InitElement()
        If mvareCreatedBy Is Nothing Then
            mvareCreatedBy = New xEMRCreatedBy
        End If
        eCreatedBy = mvareCreatedBy
    End Get
    Set(value As xEMRCreatedBy)
        InitElement()
        mvareCreatedBy = value
    End Set
  End Property

  Public Property eUpdatedDateTime() As xEMRUpdatedDateTime
    Get
        InitElement()
        If mvareUpdatedDateTime Is Nothing Then
            mvareUpdatedDateTime = New xEMRUpdatedDateTime
        End If
        eUpdatedDateTime = mvareUpdatedDateTime
    End Get
    Set(value As xEMRUpdatedDateTime)
        InitElement()
        mvareUpdatedDateTime = value
    End Set
  End Property

  ''' <summary>
  ''' Same pattern for the updated-by part: a read creates it, and Nothing removes it.
  ''' </summary>
  Public Property eUpdatedBy() As xEMRUpdatedBy
    Get
        InitElement()
        If mvareUpdatedBy Is Nothing Then
            mvareUpdatedBy = New xEMRUpdatedBy
        End If
        eUpdatedBy = mvareUpdatedBy
    End Get
    Set(value As xEMRUpdatedBy)
        InitElement()
        mvareUpdatedBy = value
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
    Set(value As xEMRRunMode)
        InitElement()
        mvareRunMode = value
    End Set
  End Property

  ''' <summary>
  ''' Reading eErrorStatus on a freshly loaded response that had no error status creates an empty
  ''' one, which then appears in any XML produced afterwards.
  ''' </summary>
  Public Property eErrorStatus() As xEMRErrorStatus
    Get
        InitElement()
        If mvareErrorStatus Is Nothing Then
            mvareErrorStatus = New xEMRErrorStatus
        End If
        eErrorStatus = mvareErrorStatus
    End Get
    Set(value As xEMRErrorStatus)
        InitElement()
        mvareErrorStatus = value
    End Set
  End Property

  ''' <summary>
  ''' Last of the eleven child properties. Like the others, it calls InitElement first so the root
  ''' exists before any child is attached.
  ''' </summary>
  Public Property eErrorMessage() As xEMRErrorMessage
    Get
        InitElement()
        If mvareErrorMessage Is Nothing Then
            mvareErrorMessage = New xEMRErrorMessage
        End If
        eErrorMessage = mvareErrorMessage
    End Get
    Set(value As xEMRErrorMessage)
        InitElement()
        mvareErrorMessage = value
    End Set
  End Property

End Class
