''' <summary>
''' Wraps one XML element, named from a namespace prefix and a schema name, together with up to
''' seven child elements that are each held as a separate wrapper object. Reading xmlNode rebuilds
''' the children from those objects. LoadXMLNode goes the other way: it copies a node into a private
''' document and hands each recognised child node to a matching object. Attribute properties read
''' and write the root element directly, so they stay in the document between rebuilds. Child
''' objects appear lazily through their getters, and any left as Nothing produce no element.
''' </summary>
Public Class xEMRGetClauses
  ''' <summary>
  ''' Prefix, namespace and schema name are set in the constructor and combined by InitElement into
  ''' the root's qualified name.
  ''' </summary>
  Private mvarNamespacePrefix As String
  Private mvarNamespace As String
  Private mvarClsNamespace As String
  Private mvarClsSchemaName As String
  ''' <summary>
  ''' Root element of mvarXMLDOM; it is created on first use by InitElement or replaced by the
  ''' loaded document element in LoadNodes.
  ''' </summary>
  Private mvarXMLElement As System.Xml.XmlElement
  Private mvarXMLDOM As System.Xml.XmlDocument
  Private mvarIsEmpty As Boolean

  Private iStatus As Integer

  ''' <summary>
  ''' Each child wrapper below maps to one child element; Nothing means GenerateXML omits that
  ''' element.
  ''' </summary>
  Private mvareClauses As xEMRClauses

  Private mvareClausesNamespace As xEMRClausesNamespace

  Private mvareInstance As xEMRInstance

  Private mvareRunMode As xEMRRunMode

  Private mvareErrorStatus As xEMRErrorStatus

  Private mvareErrorMessage As xEMRErrorMessage

  Private mvareQuery As xEMRQuery



Public ReadOnly Property ClsNamespace() As String
  Get
    ClsNamespace = Me.mvarClsNamespace
  End Get
End Property
Public ReadOnly Property NamespacePrefix() As String
  Get
    NamespacePrefix = Me.mvarNamespacePrefix
  End Get
End Property
''' <summary>
''' Creates the root only once, so attributes already set on it are not lost by later calls. With
''' the prefix "EMR" and the schema name "GetClauses" the qualified name is "EMR:GetClauses"; an
''' empty prefix gives the bare name. The root is appended to the document, which is why LoadXMLNode
''' removes the old document element before importing another.
''' </summary>
Private Sub InitElement()
  If Me.mvarXMLElement Is Nothing Then
    If Me.mvarNamespacePrefix = "" Then
      Me.mvarXMLElement = CType(Me.mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, Me.mvarClsSchemaName, Me.mvarClsNamespace), System.Xml.XmlElement)
    Else
      Me.mvarXMLElement = CType(Me.mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, Me.mvarNamespacePrefix + ":" + Me.mvarClsSchemaName, Me.mvarClsNamespace), System.Xml.XmlElement)
    End If
    Me.mvarXMLDOM.AppendChild(Me.mvarXMLElement)
  End If
End Sub

''' <summary>
''' Every read rebuilds the child elements from the current wrapper objects, so the element returned
''' reflects changes made through the e-properties since the last read.
''' </summary>
Public ReadOnly Property xmlNode() As System.Xml.XmlElement
  Get
    Call Me.GenerateXML
    xmlNode = Me.mvarXMLElement
  End Get
End Property
''' <summary>
''' A deep copy of the given node is imported, so later changes to the caller's node do not affect
''' this object. Any exception in the removal, import or LoadNodes step is caught and reported only
''' as False. With Nothing, the old root is removed and no new one is imported; LoadNodes then has
''' no element to search, which throws and makes the result False.
''' </summary>
Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
  Try
    With Me.mvarXMLDOM
      If Not (CType(.DocumentElement, System.Object) Is Nothing) Then
        Call .RemoveChild(.DocumentElement)
      End If

      If Not (objXMLNode Is Nothing) Then
        Call .AppendChild(.ImportNode(objXMLNode, True))
      End If
      Call Me.LoadNodes
    End With

    LoadXMLNode = True
  Catch ex As System.Exception
    LoadXMLNode = False
  End Try
End Function
''' <summary>
''' InitDOM runs first because InitElement and LoadXMLNode both need the document to exist.
''' </summary>
Public Sub New()
  MyBase.New
  Call Me.InitDOM
  Me.mvarNamespacePrefix = "EMR"
  Me.mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
  Me.mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
  Me.mvarClsSchemaName = "GetClauses"
End Sub

Private Sub InitDOM()
  Me.mvarXMLDOM = New System.Xml.XmlDocument
End Sub
''' <summary>
''' Each child is built as a new "EMR:"-prefixed element in the wrapper's ClsNamespace. Only the
''' wrapper's attributes and child nodes are copied into it, not its own root element. Deep clones
''' are imported so that nodes owned by another document are never attached directly here. The
''' children are always written in a fixed order: Clauses, ClausesNamespace, Instance, RunMode,
''' ErrorStatus, ErrorMessage, Query.
''' </summary>
Private Sub GenerateXML()
  Dim mvarcNode As System.Xml.XmlNode
  Dim mvarnNode As System.Xml.XmlNode
  Dim mvarAttr As System.Xml.XmlAttribute

  ' Initialize root element
  Call Me.InitElement

  ' Remove all child nodes before adding them again
  Dim mvarNodeList As System.Xml.XmlNodeList
  Dim mvarNode As System.Xml.XmlNode

  mvarNodeList = Me.mvarXMLElement.SelectNodes("./*")

  ' The node list is evaluated before the loop starts, so removing children while iterating does
  ' not skip any of them.
  For Each mvarNode In mvarNodeList
    Call Me.mvarXMLElement.RemoveChild(mvarNode)
  Next
mvarNodeList = Nothing

 If Not Me.mvareClauses Is Nothing Then
   mvarcNode = Me.mvarXMLElement.AppendChild(Me.mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Clauses", Me.mvareClauses.ClsNamespace))
   ' Reading the wrapper's xmlNode makes that wrapper rebuild its own subtree first, so nested
   ' changes are carried up.
   For Each mvarAttr In Me.mvareClauses.xmlNode.Attributes
     Call mvarcNode.Attributes.SetNamedItem(mvarAttr.Clone)
   Next
   For Each mvarnNode In Me.mvareClauses.xmlNode.ChildNodes
      Call mvarcNode.AppendChild(Me.mvarXMLDOM.ImportNode(mvarnNode.CloneNode(True), True))
   Next
   mvarcNode = Nothing
 End If

 If Not Me.mvareClausesNamespace Is Nothing Then
   mvarcNode = Me.mvarXMLElement.AppendChild(Me.mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ClausesNamespace", Me.mvareClausesNamespace.ClsNamespace))
   For Each mvarAttr In Me.mvareClausesNamespace.xmlNode.Attributes
     Call mvarcNode.Attributes.SetNamedItem(mvarAttr.Clone)
   Next
   For Each mvarnNode In Me.mvareClausesNamespace.xmlNode.ChildNodes
      Call mvarcNode.AppendChild(Me.mvarXMLDOM.ImportNode(mvarnNode.CloneNode(True), True))
   Next
   mvarcNode = Nothing
 End If

 If Not Me.mvareInstance Is Nothing Then
   mvarcNode = Me.mvarXMLElement.AppendChild(Me.mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Instance", Me.mvareInstance.ClsNamespace))
   For Each mvarAttr In Me.mvareInstance.xmlNode.Attributes
     Call mvarcNode.Attributes.SetNamedItem(mvarAttr.Clone)
   Next
   For Each mvarnNode In Me.mvareInstance.xmlNode.ChildNodes
      Call mvarcNode.AppendChild(Me.mvarXMLDOM.ImportNode(mvarnNode.CloneNode(True), True))
   Next
   mvarcNode = Nothing
 End If

 If Not Me.mvareRunMode Is Nothing Then
   mvarcNode = Me.mvarXMLElement.AppendChild(Me.mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:RunMode", Me.mvareRunMode.ClsNamespace))
   For Each mvarAttr In Me.mvareRunMode.xmlNode.Attributes
     Call mvarcNode.Attributes.SetNamedItem(mvarAttr.Clone)
   Next
   For Each mvarnNode In Me.mvareRunMode.xmlNode.ChildNodes
      Call mvarcNode.AppendChild(Me.mvarXMLDOM.ImportNode(mvarnNode.CloneNode(True), True))
   Next
   mvarcNode = Nothing
 End If

 If Not Me.mvareErrorStatus Is Nothing Then
   mvarcNode = Me.mvarXMLElement.AppendChild(Me.mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorStatus", Me.mvareErrorStatus.ClsNamespace))
   For Each mvarAttr In Me.mvareErrorStatus.xmlNode.Attributes
     Call mvarcNode.Attributes.SetNamedItem(mvarAttr.Clone)
   Next
   For Each mvarnNode In Me.mvareErrorStatus.xmlNode.ChildNodes
      Call mvarcNode.AppendChild(Me.mvarXMLDOM.ImportNode(mvarnNode.CloneNode(True), True))
   Next
   mvarcNode = Nothing
 End If

 If Not Me.mvareErrorMessage Is Nothing Then
   mvarcNode = Me.mvarXMLElement.AppendChild(Me.mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorMessage", Me.mvareErrorMessage.ClsNamespace))
   For Each mvarAttr In Me.mvareErrorMessage.xmlNode.Attributes
     Call mvarcNode.Attributes.SetNamedItem(mvarAttr.Clone)
   Next
   For Each mvarnNode In Me.mvareErrorMessage.xmlNode.ChildNodes
      Call mvarcNode.AppendChild(Me.mvarXMLDOM.ImportNode(mvarnNode.CloneNode(True), True))
   Next
   mvarcNode = Nothing
 End If

 If Not Me.mvareQuery Is Nothing Then
   mvarcNode = Me.mvarXMLElement.AppendChild(Me.mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Query", Me.mvareQuery.ClsNamespace))
   For Each mvarAttr In Me.mvareQuery.xmlNode.Attributes
     Call mvarcNode.Attributes.SetNamedItem(mvarAttr.Clone)
   Next
   For Each mvarnNode In Me.mvareQuery.xmlNode.ChildNodes
      Call mvarcNode.AppendChild(Me.mvarXMLDOM.ImportNode(mvarnNode.CloneNode(True), True))
   Next
   mvarcNode = Nothing
 End If


mvarnNode = Nothing
mvarAttr = Nothing

End Sub
''' <summary>
''' The lookups resolve the "EMR" prefix through the shared namespace manager in
''' modxResponseEMR0011VBn40; only the first match of each name is loaded. An existing wrapper is
''' reused and reloaded rather than replaced. A child missing from the loaded XML clears its
''' wrapper, so the next GenerateXML will not write a stale element. The Boolean returned by each
''' child's LoadXMLNode is not checked.
''' </summary>
Private Sub LoadNodes()
  Me.mvarXMLElement = Me.mvarXMLDOM.DocumentElement

  Dim mvarcNode As System.Xml.XmlNode
  Dim mvarnNodeList As System.Xml.XmlNodeList

  With Me.mvarXMLElement
    ' Clauses node
    mvarcNode = .SelectSingleNode("EMR:Clauses", modxResponseEMR0011VBn40.NSManager)
    If (Not mvarcNode Is Nothing) Then
      If Me.mvareClauses Is Nothing Then
        Me.mvareClauses = New xEMRClauses
      End If
      Call Me.mvareClauses.LoadXMLNode(mvarcNode)
      mvarcNode = Nothing
    Else
      Me.mvareClauses = Nothing
    End If

    ' ClausesNamespace node
    mvarcNode = .SelectSingleNode("EMR:ClausesNamespace", modxResponseEMR0011VBn40.NSManager)
    If (Not mvarcNode Is Nothing) Then
      If Me.mvareClausesNamespace Is Nothing Then
        Me.mvareClausesNamespace = New xEMRClausesNamespace
      End If
      Call Me.mvareClausesNamespace.LoadXMLNode(mvarcNode)
      mvarcNode = Nothing
    Else
      Me.mvareClausesNamespace = Nothing
    End If

    ' Instance node
    mvarcNode = .SelectSingleNode("EMR:Instance", modxResponseEMR0011VBn40.NSManager)
    If (Not mvarcNode Is Nothing) Then
      If Me.mvareInstance Is Nothing Then
        Me.mvareInstance = New xEMRInstance
      End If
      Call Me.mvareInstance.LoadXMLNode(mvarcNode)
      mvarcNode = Nothing
    Else
      Me.mvareInstance = Nothing
    End If

    ' RunMode node
    mvarcNode = .SelectSingleNode("EMR:RunMode", modxResponseEMR0011VBn40.NSManager)
    If (Not mvarcNode Is Nothing) Then
      If Me.mvareRunMode Is Nothing Then
        Me.mvareRunMode = New xEMRRunMode
      End If
      Call Me.mvareRunMode.LoadXMLNode(mvarcNode)
      mvarcNode = Nothing
    Else
      Me.mvareRunMode = Nothing
    End If

    ' ErrorStatus node
    mvarcNode = .SelectSingleNode("EMR:ErrorStatus", modxResponseEMR0011VBn40.NSManager)
    If (Not mvarcNode Is Nothing) Then
      If Me.mvareErrorStatus Is Nothing Then
        Me.mvareErrorStatus = New xEMRErrorStatus
      End If
      Call Me.mvareErrorStatus.LoadXMLNode(mvarcNode)
      mvarcNode = Nothing
    Else
      Me.mvareErrorStatus = Nothing
    End If

    ' ErrorMessage node
    mvarcNode = .SelectSingleNode("EMR:ErrorMessage", modxResponseEMR0011VBn40.NSManager)
    If (Not mvarcNode Is Nothing) Then
      If Me.mvareErrorMessage Is Nothing Then
        Me.mvareErrorMessage = New xEMRErrorMessage
      End If
      Call Me.mvareErrorMessage.LoadXMLNode(mvarcNode)
      mvarcNode = Nothing
    Else
      Me.mvareErrorMessage = Nothing
    End If

    ' Query node
    mvarcNode = .SelectSingleNode("EMR:Query", modxResponseEMR0011VBn40.NSManager)
    If (Not mvarcNode Is Nothing) Then
      If Me.mvareQuery Is Nothing Then
        Me.mvareQuery = New xEMRQuery
      End If
      Call Me.mvareQuery.LoadXMLNode(mvarcNode)
      mvarcNode = Nothing
    Else
      Me.mvareQuery = Nothing
    End If
  End With

  mvarnNodeList = Nothing
  mvarcNode = Nothing

End Sub

''' <summary>
''' Each attribute getter returns an empty string when the attribute is absent, because that is what
''' GetAttribute yields. Each setter stores the value after CStr conversion.
''' </summary>
Public Property aID() As Object
  Get
    Call Me.InitElement
    aID = Me.mvarXMLElement.GetAttribute("ID")
  End Get
  Set(ByVal Value As Object)
    Call Me.InitElement
    Call Me.mvarXMLElement.SetAttribute("ID", CStr(Value))
  End Set
End Property
Public Property aClass() As Object
  Get
    Call Me.InitElement
    aClass = Me.mvarXMLElement.GetAttribute("Class")
  End Get
  Set(ByVal Value As Object)
    Call Me.InitElement
    Call Me.mvarXMLElement.SetAttribute("Class", CStr(Value))
  End Set
End Property
Public Property aAlias() As Object
  Get
    Call Me.InitElement
    aAlias = Me.mvarXMLElement.GetAttribute("Alias")
  End Get
  Set(ByVal Value As Object)
    Call Me.InitElement
    Call Me.mvarXMLElement.SetAttribute("Alias", CStr(Value))
  End Set
End Property
Public Property aKey() As Object
  Get
    Call Me.InitElement
    aKey = Me.mvarXMLElement.GetAttribute("Key")
  End Get
  Set(ByVal Value As Object)
    Call Me.InitElement
    Call Me.mvarXMLElement.SetAttribute("Key", CStr(Value))
  End Set
End Property
''' <summary>
''' Accepts the values Title, Lower, Upper and Mixed; any other value raises only when the
''' module-level mvarSTValidations flag is True. Otherwise the value is written unchanged.
''' </summary>
Public Property aKeyCase() As Object
  Get
    Call Me.InitElement
    aKeyCase = Me.mvarXMLElement.GetAttribute("KeyCase")
  End Get
  Set(ByVal Value As Object)
    Call Me.InitElement
    Select Case Value
      Case "Title"
      Case "Lower"
      Case "Upper"
      Case "Mixed"
      Case Else
        If (modxResponseEMR0011VBn40.mvarSTValidations = True) Then
          ' The error text names the element by LocalName, which is "GetClauses" without the
          ' prefix.
          Call Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGetClauses.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + Me.mvarXMLElement.LocalName)
        End If
    End Select

    Call Me.mvarXMLElement.SetAttribute("KeyCase", CStr(Value))
  End Set
End Property
Public Property aType() As Object
  Get
    Call Me.InitElement
    aType = Me.mvarXMLElement.GetAttribute("Type")
  End Get
  Set(ByVal Value As Object)
    Call Me.InitElement
    Call Me.mvarXMLElement.SetAttribute("Type", CStr(Value))
  End Set
End Property
Public Property aSubtype() As Object
  Get
    Call Me.InitElement
    aSubtype = Me.mvarXMLElement.GetAttribute("Subtype")
  End Get
  Set(ByVal Value As Object)
    Call Me.InitElement
    Call Me.mvarXMLElement.SetAttribute("Subtype", CStr(Value))
  End Set
End Property
Public Property ahref() As Object
  Get
    Call Me.InitElement
    ahref = Me.mvarXMLElement.GetAttribute("href")
  End Get
  Set(ByVal Value As Object)
    Call Me.InitElement
    Call Me.mvarXMLElement.SetAttribute("href", CStr(Value))
  End Set
End Property
''' <summary>
''' The getter creates an empty wrapper when none exists, so just reading it is enough for an
''' element to appear in the next xmlNode output. Assigning Nothing through the setter removes the
''' element on the next rebuild.
''' </summary>
Public Property eClauses() As xEMRClauses
  Get
    Call Me.InitElement
    If Me.mvareClauses Is Nothing Then
      Me.mvareClauses = New xEMRClauses
    End If
    eClauses = Me.mvareClauses
  End Get
  Set(ByVal Value As xEMRClauses)
    Call Me.InitElement
    Me.mvareClauses = Value
  End Set
End Property
''' <summary>
''' Same lazy creation as eClauses; the ClausesNamespace element is written second, after Clauses.
''' </summary>
Public Property eClausesNamespace() As xEMRClausesNamespace
  Get
    Call Me.InitElement
    If Me.mvareClausesNamespace Is Nothing Then
      Me.mvareClausesNamespace = New xEMRClausesNamespace
    End If
    eClausesNamespace = Me.mvareClausesNamespace
  End Get
  Set(ByVal Value As xEMRClausesNamespace)
    Call Me.InitElement
    Me.mvareClausesNamespace = Value
  End Set
End Property
''' <summary>
''' Same lazy creation as eClauses; the Instance element is written third.
''' </summary>
Public Property eInstance() As xEMRInstance
  Get
    Call Me.InitElement
    If Me.mvareInstance Is Nothing Then
      Me.mvareInstance = New xEMRInstance
    End If
    eInstance = Me.mvareInstance
  End Get
  Set(ByVal Value As xEMRInstance)
    Call Me.InitElement
    Me.mvareInstance = Value
  End Set
End Property
''' <summary>
''' Same lazy creation as eClauses; the RunMode element is written fourth.
''' </summary>
Public Property eRunMode() As xEMRRunMode
  Get
    Call Me.InitElement
    If Me.mvareRunMode Is Nothing Then
      Me.mvareRunMode = New xEMRRunMode
    End If
    eRunMode = Me.mvareRunMode
  End Get
  Set(ByVal Value As xEMRRunMode)
    Call Me.InitElement
    Me.mvareRunMode = Value
  End Set
End Property
''' <summary>
''' Same lazy creation as eClauses; the ErrorStatus element is written fifth.
''' </summary>
Public Property eErrorStatus() As xEMRErrorStatus
  Get
    Call Me.InitElement
    If Me.mvareErrorStatus Is Nothing Then
      Me.mvareErrorStatus = New xEMRErrorStatus
    End If
    eErrorStatus = Me.mvareErrorStatus
  End Get
  Set(ByVal Value As xEMRErrorStatus)
    Call Me.InitElement
    Me.mvareErrorStatus = Value
  End Set
End Property
''' <summary>
''' Same lazy creation as eClauses; the ErrorMessage element is written sixth.
''' </summary>
Public Property eErrorMessage() As xEMRErrorMessage
  Get
    Call Me.InitElement
    If Me.mvareErrorMessage Is Nothing Then
      Me.mvareErrorMessage = New xEMRErrorMessage
    End If
    eErrorMessage = Me.mvareErrorMessage
  End Get
  Set(ByVal Value As xEMRErrorMessage)
    Call Me.InitElement
    Me.mvareErrorMessage = Value
  End Set
End Property
''' <summary>
''' Same lazy creation as eClauses; the Query element is written last.
''' </summary>
Public Property eQuery() As xEMRQuery
  Get
    Call Me.InitElement
    If Me.mvareQuery Is Nothing Then
      Me.mvareQuery = New xEMRQuery
    End If
    eQuery = Me.mvareQuery
  End Get
  Set(ByVal Value As xEMRQuery)
    Call Me.InitElement
    Me.mvareQuery = Value
  End Set
End Property
End Class
