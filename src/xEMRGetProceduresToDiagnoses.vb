' Wraps one GetProceduresToDiagnoses response element in a private XmlDocument. The element's
' attributes live directly on the DOM node, and up to seven child sections are held as separate
' wrapper objects. Loading runs one way: LoadXMLNode imports a node as the document element, and
' LoadNodes hands each matching child element to a new or reused wrapper. Output runs the other
' way: each read of xmlNode calls GenerateXML, which drops the element children and rebuilds them
' from the current wrappers in a fixed order. Every property calls InitElement first, so the root
' element is created on demand before any attribute or section is touched.
Imports System.Xml
Imports solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.modxResponseEMR0011VBn40

Public Class xEMRGetProceduresToDiagnoses
  Private mvarNamespacePrefix As String
  Private mvarNamespace As String
  Private mvarClsNamespace As String
  Private mvarClsSchemaName As String
  ''' <summary>
  ''' Root element that every attribute property reads and writes. It stays Nothing until
  ''' InitElement creates it or LoadNodes takes the loaded document element.
  ''' </summary>
  Private mvarXMLElement As XmlElement
  ''' <summary>
  ''' Owns the root and every node built for it. A document holds only one document element, which
  ''' is why InitElement appends only while no root is held and LoadXMLNode removes the old root
  ''' first.
  ''' </summary>
  Private mvarXMLDOM As XmlDocument
  Private mvarIsEmpty As Boolean
  Private iStatus As Integer
  ''' <summary>
  ''' One wrapper per child section. Nothing means the section is left out of the generated XML.
  ''' </summary>
  Private mvareProceduresToDiagnoses As xEMRProceduresToDiagnoses
  Private mvareProceduresToDiagnosesNamespace As xEMRProceduresToDiagnosesNamespace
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
    ' Creates the root once. Its name carries the prefix unless the prefix is empty, for example
    ' EMR:GetProceduresToDiagnoses, and the class namespace is used either way.
    If mvarXMLElement Is Nothing = True Then
      If mvarNamespacePrefix = "" Then
        mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element,mvarClsSchemaName,mvarClsNamespace)
      Else
        mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element,mvarNamespacePrefix & ":" & mvarClsSchemaName,mvarClsNamespace)
      End If
      mvarXMLDOM.AppendChild(mvarXMLElement)
    End If
  End Sub
  Public ReadOnly Property xmlNode() As XmlElement 
    Get
      ' Every read rebuilds the children, so the returned element reflects edits made to the
      ' section wrappers since the last read. A caller still holding an earlier result sees the
      ' same element, now rebuilt.
      GenerateXML()
      xmlNode = mvarXMLElement
    End Get
  End Property
  ''' <summary>
  ''' Replaces the current content with a deep copy of the given node and redistributes its children
  ''' to the section wrappers. Any exception gives False. For example, a Nothing node leaves the
  ''' document empty, LoadNodes then works on a Nothing root, and the resulting exception is caught
  ''' here.
  ''' </summary>
  Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
    Try
      With mvarXMLDOM
        If Not .DocumentElement Is Nothing Then .RemoveChild(.DocumentElement)
        ' ImportNode copies the node into this document, so later edits here do not reach the
        ' caller's tree.
        If Not objXMLNode Is Nothing Then .AppendChild(.ImportNode(objXMLNode,True))
        LoadNodes()
        LoadXMLNode = True
      End With
    Catch objException As Exception
      LoadXMLNode = False
    End Try
  End Function

  ''' <summary>
  ''' InitDOM runs first so the document exists before any property can call InitElement. The
  ''' prefix, namespace and schema name set here decide the root's qualified name.
  ''' </summary>
  Public Sub New()
    InitDOM()
    
    mvarNamespacePrefix = "EMR"
    mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
    mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
    mvarClsSchemaName = "GetProceduresToDiagnoses"
  End Sub
  
  Private Sub InitDOM()
    mvarXMLDOM = New XmlDocument
  End Sub
  Private Sub GenerateXML()
    InitElement()
    Dim nlChildren As XmlNodeList
    Dim nChild As XmlNode
    Dim nNewItem As XmlNode
    Dim nAttribute As XmlAttribute
    
    nlChildren = mvarXMLElement.SelectNodes("./*")
    For Each nChild In nlChildren
      mvarXMLElement.RemoveChild(nChild)
    Next
    nlChildren = Nothing
    
    'build child nodes in the natural order they are defined in the schema
    If Not mvareProceduresToDiagnoses Is Nothing Then
      ' Each section gets a new element named with the fixed EMR prefix in the wrapper's
      ' namespace. It then receives copies of the wrapper's attributes and imported deep copies of
      ' the wrapper's children. The wrapper's own element is not moved into this document.
      nNewItem = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element,"EMR:ProceduresToDiagnoses",mvareProceduresToDiagnoses.ClsNamespace))
      'add attributes
      For Each nAttribute In mvareProceduresToDiagnoses.xmlNode.Attributes
        nNewItem.Attributes.SetNamedItem(nAttribute.Clone)
      Next
      For Each nChild In mvareProceduresToDiagnoses.xmlNode.ChildNodes
        nNewItem.AppendChild(mvarXMLDOM.ImportNode(nChild.CloneNode(True),True))
      Next
      nNewItem = Nothing
    End If
    ' Sections are appended in this fixed sequence whatever order they had in the loaded XML, so a
    ' load followed by a read can reorder a document's children.
    If Not mvareProceduresToDiagnosesNamespace Is Nothing Then
      nNewItem = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element,"EMR:ProceduresToDiagnosesNamespace",mvareProceduresToDiagnosesNamespace.ClsNamespace))
      'add attributes
      For Each nAttribute In mvareProceduresToDiagnosesNamespace.xmlNode.Attributes
        nNewItem.Attributes.SetNamedItem(nAttribute.Clone)
      Next
      For Each nChild In mvareProceduresToDiagnosesNamespace.xmlNode.ChildNodes
        nNewItem.AppendChild(mvarXMLDOM.ImportNode(nChild.CloneNode(True),True))
      Next
      nNewItem = Nothing
    End If
    If Not mvareInstance Is Nothing Then
      nNewItem = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element,"EMR:Instance",mvareInstance.ClsNamespace))
      'add attributes
      For Each nAttribute In mvareInstance.xmlNode.Attributes
        nNewItem.Attributes.SetNamedItem(nAttribute.Clone)
      Next
      For Each nChild In mvareInstance.xmlNode.ChildNodes
        nNewItem.AppendChild(mvarXMLDOM.ImportNode(nChild.CloneNode(True),True))
      Next
      nNewItem = Nothing
    End If
    If Not mvareRunMode Is Nothing Then
      nNewItem = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element,"EMR:RunMode",mvareRunMode.ClsNamespace))
      'add attributes
      For Each nAttribute In mvareRunMode.xmlNode.Attributes
        nNewItem.Attributes.SetNamedItem(nAttribute.Clone)
      Next
      For Each nChild In mvareRunMode.xmlNode.ChildNodes
        nNewItem.AppendChild(mvarXMLDOM.ImportNode(nChild.CloneNode(True),True))
      Next
      nNewItem = Nothing
    End If
    If Not mvareErrorStatus Is Nothing Then
      nNewItem = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element,"EMR:ErrorStatus",mvareErrorStatus.ClsNamespace))
      'add attributes
      For Each nAttribute In mvareErrorStatus.xmlNode.Attributes
        nNewItem.Attributes.SetNamedItem(nAttribute.Clone)
      Next
      For Each nChild In mvareErrorStatus.xmlNode.ChildNodes
        nNewItem.AppendChild(mvarXMLDOM.ImportNode(nChild.CloneNode(True),True))
      Next
      nNewItem = Nothing
    End If
    If Not mvareErrorMessage Is Nothing Then
      nNewItem = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element,"EMR:ErrorMessage",mvareErrorMessage.ClsNamespace))
      'add attributes
      For Each nAttribute In mvareErrorMessage.xmlNode.Attributes
        nNewItem.Attributes.SetNamedItem(nAttribute.Clone)
      Next
      For Each nChild In mvareErrorMessage.xmlNode.ChildNodes
        nNewItem.AppendChild(mvarXMLDOM.ImportNode(nChild.CloneNode(True),True))
      Next
      nNewItem = Nothing
    End If
    ' Query is written last. Only sections whose wrapper is not Nothing appear, so an object with
    ' no sections set yields a root carrying only attributes.
    If Not mvareQuery Is Nothing Then
      nNewItem = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element,"EMR:Query",mvareQuery.ClsNamespace))
      'add attributes
      For Each nAttribute In mvareQuery.xmlNode.Attributes
        nNewItem.Attributes.SetNamedItem(nAttribute.Clone)
      Next
      For Each nChild In mvareQuery.xmlNode.ChildNodes
        nNewItem.AppendChild(mvarXMLDOM.ImportNode(nChild.CloneNode(True),True))
      Next
      nNewItem = Nothing
    End If
    nChild = Nothing
    nAttribute = Nothing
  End Sub
  Private Sub LoadNodes()
    Dim objNode As XmlNode
    Dim nodeChildren As XmlNodeList
    
    ' The loaded document element becomes the root. Later attribute reads therefore see the loaded
    ' attributes, and InitElement does not create a second root.
    mvarXMLElement = mvarXMLDOM.DocumentElement
    With mvarXMLElement
      ' Each name is looked up through NSManager with the EMR prefix, and only the first matching
      ' child is taken. Later duplicates are ignored here and disappear on the next GenerateXML.
      objNode = .SelectSingleNode("EMR:ProceduresToDiagnoses",NSManager)
      If Not objNode Is Nothing Then
        ' An existing child object is reused and reloaded. A section absent from the loaded XML
        ' drops any earlier object for it.
        If mvareProceduresToDiagnoses Is Nothing Then mvareProceduresToDiagnoses = New xEMRProceduresToDiagnoses
        ' The wrapper's Boolean result is not checked, so a section that fails to load still lets
        ' this method finish and LoadXMLNode return True.
        mvareProceduresToDiagnoses.LoadXMLNode(objNode)
        objNode = Nothing
      Else
        mvareProceduresToDiagnoses = Nothing
      End If
      objNode = .SelectSingleNode("EMR:ProceduresToDiagnosesNamespace",NSManager)
      If Not objNode Is Nothing Then
        If mvareProceduresToDiagnosesNamespace Is Nothing Then mvareProceduresToDiagnosesNamespace = New xEMRProceduresToDiagnosesNamespace
        mvareProceduresToDiagnosesNamespace.LoadXMLNode(objNode)
        objNode = Nothing
      Else
        mvareProceduresToDiagnosesNamespace = Nothing
      End If
      objNode = .SelectSingleNode("EMR:Instance",NSManager)
      If Not objNode Is Nothing Then
        If mvareInstance Is Nothing Then mvareInstance = New xEMRInstance
        mvareInstance.LoadXMLNode(objNode)
        objNode = Nothing
      Else
        mvareInstance = Nothing
      End If
      objNode = .SelectSingleNode("EMR:RunMode",NSManager)
      If Not objNode Is Nothing Then
        If mvareRunMode Is Nothing Then mvareRunMode = New xEMRRunMode
        mvareRunMode.LoadXMLNode(objNode)
        objNode = Nothing
      Else
        mvareRunMode = Nothing
      End If
      objNode = .SelectSingleNode("EMR:ErrorStatus",NSManager)
      If Not objNode Is Nothing Then
        If mvareErrorStatus Is Nothing Then mvareErrorStatus = New xEMRErrorStatus
        mvareErrorStatus.LoadXMLNode(objNode)
        objNode = Nothing
      Else
        mvareErrorStatus = Nothing
      End If
      objNode = .SelectSingleNode("EMR:ErrorMessage",NSManager)
      If Not objNode Is Nothing Then
        If mvareErrorMessage Is Nothing Then mvareErrorMessage = New xEMRErrorMessage
        mvareErrorMessage.LoadXMLNode(objNode)
        objNode = Nothing
      Else
        mvareErrorMessage = Nothing
      End If
      objNode = .SelectSingleNode("EMR:Query",NSManager)
      If Not objNode Is Nothing Then
        If mvareQuery Is Nothing Then mvareQuery = New xEMRQuery
        mvareQuery.LoadXMLNode(objNode)
        objNode = Nothing
      Else
        mvareQuery = Nothing
      End If
    End With
    nodeChildren = Nothing
    objNode = Nothing
  End Sub
  Public Property aID() As Object
    Get
      ' Returns an empty string when the attribute is absent, as GetAttribute does. InitElement
      ' first makes sure a root exists, even on a fresh object.
      InitElement()
      aID = mvarXMLElement.GetAttribute("ID")
    End Get
    Set(value As Object)
      InitElement()
      ' value is typed Object but SetAttribute takes strings, so the value is converted on the way
      ' in.
      mvarXMLElement.SetAttribute("ID",value)
    End Set
  End Property
Public Property aClass() As Object
    Get
      InitElement()
      aClass = mvarXMLElement.GetAttribute("Class")
    End Get
    Set(value As Object)
      InitElement()
      mvarXMLElement.SetAttribute("Class",value)
    End Set
  End Property
Public Property aAlias() As Object
    Get
      InitElement()
      aAlias = mvarXMLElement.GetAttribute("Alias")
    End Get
    Set(value As Object)
      InitElement()
      mvarXMLElement.SetAttribute("Alias",value)
    End Set
  End Property
Public Property aKey() As Object
    Get
      InitElement()
      aKey = mvarXMLElement.GetAttribute("Key")
    End Get
    Set(value As Object)
      InitElement()
      mvarXMLElement.SetAttribute("Key",value)
    End Set
  End Property
Public Property aKeyCase() As Object
  'Title|Lower|Upper|Mixed
    Get
      InitElement()
      aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
    End Get
    Set(value As Object)
      InitElement()
      ' The four listed names pass as given. Any other value raises an error only when the
      ' validation flag is set; otherwise it is stored unchanged. Under the default binary
      ' comparison the match is case sensitive, so "title" counts as invalid.
      Select Case value
      Case "Title","Lower","Upper","Mixed"
      Case Else
        If mvarSTValidations = True Then
           ' The message is built by joining value with strings, which assumes value can be
           ' concatenated as text.
           Err.Raise(vbObjectError + INVALIDENUMVALUE,".xEMRGetProceduresToDiagnoses.aKeyCase","Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
        End If
      End Select
    
      mvarXMLElement.SetAttribute("KeyCase",value)
    End Set
  End Property
Public Property aType() As Object
    Get
      InitElement()
      aType = mvarXMLElement.GetAttribute("Type")
    End Get
    Set(value As Object)
      InitElement()
      mvarXMLElement.SetAttribute("Type",value)
    End Set
  End Property
Public Property aSubtype() As Object
    Get
      InitElement()
      aSubtype = mvarXMLElement.GetAttribute("Subtype")
    End Get
    Set(value As Object)
      InitElement()
      mvarXMLElement.SetAttribute("Subtype",value)
    End Set
  End Property
Public Property ahref() As Object
    Get
      InitElement()
      ahref = mvarXMLElement.GetAttribute("href")
    End Get
    Set(value As Object)
      InitElement()
      mvarXMLElement.SetAttribute("href",value)
    End Set
  End Property
''' <summary>
''' The getter creates an empty wrapper on first read. Merely reading this property therefore makes
''' the section appear in the next generated XML, while assigning Nothing removes it.
''' </summary>
Public Property eProceduresToDiagnoses() As xEMRProceduresToDiagnoses 
    Get
      InitElement()
      If mvareProceduresToDiagnoses Is Nothing Then mvareProceduresToDiagnoses = New xEMRProceduresToDiagnoses
      eProceduresToDiagnoses = mvareProceduresToDiagnoses
    End Get
    Set(value As xEMRProceduresToDiagnoses)
      InitElement()
      mvareProceduresToDiagnoses = value
    End Set
  End Property
Public Property eProceduresToDiagnosesNamespace() As xEMRProceduresToDiagnosesNamespace 
    Get
      InitElement()
      If mvareProceduresToDiagnosesNamespace Is Nothing Then mvareProceduresToDiagnosesNamespace = New xEMRProceduresToDiagnosesNamespace
      eProceduresToDiagnosesNamespace = mvareProceduresToDiagnosesNamespace
    End Get
    Set(value As xEMRProceduresToDiagnosesNamespace)
      InitElement()
      mvareProceduresToDiagnosesNamespace = value
    End Set
  End Property
Public Property eInstance() As xEMRInstance 
    Get
      InitElement()
      ' Same lazy creation as the other section getters. Callers can write eInstance.aID directly
      ' without first assigning a wrapper.
      If mvareInstance Is Nothing Then mvareInstance = New xEMRInstance
      eInstance = mvareInstance
    End Get
    Set(value As xEMRInstance)
      InitElement()
      mvareInstance = value
    End Set
  End Property
Public Property eRunMode() As xEMRRunMode 
    Get
      InitElement()
      If mvareRunMode Is Nothing Then mvareRunMode = New xEMRRunMode
      eRunMode = mvareRunMode
    End Get
    Set(value As xEMRRunMode)
      InitElement()
      mvareRunMode = value
    End Set
  End Property
Public Property eErrorStatus() As xEMRErrorStatus 
    Get
      InitElement()
      If mvareErrorStatus Is Nothing Then mvareErrorStatus = New xEMRErrorStatus
      eErrorStatus = mvareErrorStatus
    End Get
    Set(value As xEMRErrorStatus)
      InitElement()
      mvareErrorStatus = value
    End Set
  End Property
Public Property eErrorMessage() As xEMRErrorMessage 
    Get
      InitElement()
      If mvareErrorMessage Is Nothing Then mvareErrorMessage = New xEMRErrorMessage
      eErrorMessage = mvareErrorMessage
    End Get
    Set(value As xEMRErrorMessage)
      InitElement()
      mvareErrorMessage = value
    End Set
  End Property
Public Property eQuery() As xEMRQuery 
    Get
      InitElement()
      ' Returns the stored wrapper itself rather than a copy, so edits made through it show up on
      ' the next xmlNode read.
      If mvareQuery Is Nothing Then mvareQuery = New xEMRQuery
      eQuery = mvareQuery
    End Get
    Set(value As xEMRQuery)
      InitElement()
      ' Stores the caller's wrapper by reference. Later changes the caller makes to that object
      ' are picked up when GenerateXML next runs.
      mvareQuery = value
    End Set
  End Property
End Class
