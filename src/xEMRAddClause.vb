''' <summary>
''' Wraps one XML element, named AddClause with prefix EMR in a fixed namespace, held as the root of
''' a private XmlDocument. It exposes the element's attributes as properties and five optional child
''' objects. Attribute properties read and write the element directly, and InitElement creates the
''' element lazily. Child objects stay separate until xmlNode is read, when GenerateXML rebuilds the
''' element's children from them in a fixed order. LoadXMLNode works the other way: it imports a
''' node as the new root, then LoadNodes rebuilds the child objects from it, so a child edit only
''' shows in the XML after the next xmlNode read.
''' </summary>
Public Class xEMRAddClause
	''' <summary>
	''' Prefix for the root element name; an empty value makes InitElement create an unprefixed
	''' name.
	''' </summary>
	Private mvarNamespacePrefix As String			'local copy
	Private mvarNamespace As String			'local copy
	Private mvarClsNamespace As String			'local copy
	Private mvarClsSchemaName As String			'local copy
	''' <summary>
	''' Root element of mvarXMLDOM; every attribute property reads and writes here, and LoadNodes
	''' repoints it after a load.
	''' </summary>
	Private mvarXMLElement As System.Xml.XmlElement			'local copy
	''' <summary>
	''' Owner document for the root and every generated child, so nodes from child objects must be
	''' imported into it before they can be appended.
	''' </summary>
	Private mvarXMLDOM As System.Xml.XmlDocument			'local copy
	Private mvarIsEmpty As Boolean			'local copy
	Private iStatus As Integer
	Public ReadOnly Property ClsNamespace() As String
		Get
			'−−− <UserCode>
			ClsNamespace = mvarClsNamespace
			'−−− </UserCode>
		End Get
	End Property
	Public ReadOnly Property NamespacePrefix() As String
		Get
			'−−− <UserCode>
			NamespacePrefix = mvarNamespacePrefix
			'−−− </UserCode>
		End Get
	End Property
	Private Sub InitElement()
		' Runs once per element; later calls see the existing element and do nothing, so every
		' accessor can call this freely.
		If mvarXMLElement Is Nothing Then
			'−−− <UserCode>
			If mvarNamespacePrefix = "" Then
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
			Else
				' With the constructor's values this builds the qualified name EMR:AddClause in
				' the class namespace.
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix + ":" + mvarClsSchemaName, mvarClsNamespace)
			End If
			' The element becomes the document root; an XmlDocument holds only one, which is why
			' LoadXMLNode removes the old root first.
			mvarXMLDOM.AppendChild(mvarXMLElement)
			'−−− </UserCode>
		End If
	End Sub
	''' <summary>
	''' Reading this has a side effect: the element's child elements are discarded and regenerated
	''' from the current child objects each time.
	''' </summary>
	Public ReadOnly Property xmlNode() As System.Xml.XmlElement
		Get
			'−−− <UserCode>
			GenerateXML()
			xmlNode = mvarXMLElement
			'−−− </UserCode>
		End Get
	End Property
	''' <summary>
	''' Replaces the whole document with a copy of the given node and reloads the child objects from
	''' it; any exception is swallowed and reported as False.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
		Try
			'−−− <UserCode>
			With mvarXMLDOM
				If Not .DocumentElement Is Nothing Then
					' Removes the current root so the imported node can take its place without a
					' second document element.
					.RemoveChild(.DocumentElement)
				End If
				If Not objXMLNode Is Nothing Then
					' ImportNode with deep True copies the node and its subtree into this
					' document, leaving the caller's node untouched.
					.AppendChild(.ImportNode(objXMLNode, True))
				End If
				' Passing Nothing leaves no root, so the lookups in LoadNodes throw and this call
				' returns False with the document empty.
				LoadNodes()
			End With
			LoadXMLNode = True
			'−−− </UserCode>
		Catch objException As Exception
			LoadXMLNode = False
		End Try
	End Function


	''' <summary>
	''' Sets the name and namespace used by InitElement; the element itself is not created until an
	''' accessor first needs it.
	''' </summary>
	Public Sub New()
		MyBase.New()
		InitDOM()
		'−−− <UserCode>
mvarNamespacePrefix = "EMR"
mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
mvarClsSchemaName = "AddClause"

		'−−− </UserCode>
	End Sub

	Private Sub InitDOM()
		mvarXMLDOM = New System.Xml.XmlDocument
	End Sub

	''' <summary>
	''' Regenerates child elements from the child objects while leaving attributes on the root as
	''' they are.
	''' </summary>
	Private Sub GenerateXML()
		InitElement()
		' Clear the current Element node
		Dim objChildNodeList As System.Xml.XmlNodeList
		Dim objChildNode As System.Xml.XmlNode
		objChildNodeList = mvarXMLElement.SelectNodes("./*")
		' The list is walked and nodes removed from the live element; the matched set was taken
		' before removal starts.
		For	Each objChildNode in	objChildNodeList
			 mvarXMLElement.RemoveChild(objChildNode)
		Next 
		objChildNodeList = Nothing
		Dim objAttribute As System.Xml.XmlAttribute
		Dim objXMLElement As System.Xml.XmlNode
		Dim objChildElement As System.Xml.XmlNode
		' Generate the node for the Instance child
		If Not (mvareInstance Is Nothing) Then
			' Each child comes out in this fixed order, Instance, RunMode, ErrorStatus,
			' ErrorMessage then Query, whatever order they were set or loaded in.
			objXMLElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
			' Copy the attributes to the new node
			For Each objAttribute In mvareInstance.xmlNode.Attributes
				 ' The child's own attributes are copied onto the new wrapper element rather than
				 ' the child element being appended itself.
				 objXMLElement.Attributes.SetNamedItem(objAttribute.Clone())
			Next 
			' Append all of the child nodes
			For	Each objChildElement in	mvareInstance.xmlNode.ChildNodes
				 ' Children are cloned and imported because they belong to the child object's
				 ' document and cannot be appended here directly.
				 objXMLElement.AppendChild(mvarXMLDOM.ImportNode(objChildElement.CloneNode(True), True))
			Next 
			objXMLElement = Nothing
		End If
		' Generate the node for the RunMode child
		If Not (mvareRunMode Is Nothing) Then
			objXMLElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
			' Copy the attributes to the new node
			For Each objAttribute In mvareRunMode.xmlNode.Attributes
				 objXMLElement.Attributes.SetNamedItem(objAttribute.Clone())
			Next 
			' Append all of the child nodes
			For	Each objChildElement in	mvareRunMode.xmlNode.ChildNodes
				 objXMLElement.AppendChild(mvarXMLDOM.ImportNode(objChildElement.CloneNode(True), True))
			Next 
			objXMLElement = Nothing
		End If
		' Generate the node for the ErrorStatus child
		If Not (mvareErrorStatus Is Nothing) Then
			objXMLElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
			' Copy the attributes to the new node
			For Each objAttribute In mvareErrorStatus.xmlNode.Attributes
				 objXMLElement.Attributes.SetNamedItem(objAttribute.Clone())
			Next 
			' Append all of the child nodes
			For	Each objChildElement in	mvareErrorStatus.xmlNode.ChildNodes
				 objXMLElement.AppendChild(mvarXMLDOM.ImportNode(objChildElement.CloneNode(True), True))
			Next 
			objXMLElement = Nothing
		End If
		' Generate the node for the ErrorMessage child
		If Not (mvareErrorMessage Is Nothing) Then
			objXMLElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
			' Copy the attributes to the new node
			For Each objAttribute In mvareErrorMessage.xmlNode.Attributes
				 objXMLElement.Attributes.SetNamedItem(objAttribute.Clone())
			Next 
			' Append all of the child nodes
			For	Each objChildElement in	mvareErrorMessage.xmlNode.ChildNodes
				 objXMLElement.AppendChild(mvarXMLDOM.ImportNode(objChildElement.CloneNode(True), True))
			Next 
			objXMLElement = Nothing
		End If
		' Generate the node for the Query child
		If Not (mvareQuery Is Nothing) Then
			objXMLElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Query", mvareQuery.ClsNamespace))
			' Copy the attributes to the new node
			For Each objAttribute In mvareQuery.xmlNode.Attributes
				 objXMLElement.Attributes.SetNamedItem(objAttribute.Clone())
			Next 
			' Append all of the child nodes
			For	Each objChildElement in	mvareQuery.xmlNode.ChildNodes
				 objXMLElement.AppendChild(mvarXMLDOM.ImportNode(objChildElement.CloneNode(True), True))
			Next 
			objXMLElement = Nothing
		End If
		objChildElement = Nothing
		objAttribute = Nothing
	End Sub

	Private Sub LoadNodes()
		' After a load the root comes from the document, so attribute properties now act on the
		' imported element.
		mvarXMLElement = mvarXMLDOM.DocumentElement
		Dim objChild As System.Xml.XmlNode
		Dim objChildren As System.Xml.XmlNodeList
		With mvarXMLElement
			' Lookups use the EMR prefix through NSManager and return only the first match for
			' each name.
			objChild = .SelectSingleNode("EMR:Instance", NSManager)
			If Not (objChild Is Nothing) Then
				' An existing child object is reused and reloaded rather than replaced, so callers
				' holding a reference see the new data.
				If (mvareInstance Is Nothing) Then
					mvareInstance = New xEMRInstance
				End If
				mvareInstance.LoadXMLNode(objChild)
				objChild = Nothing
			Else
				' A child absent from the loaded XML is cleared, so output after a load matches
				' the input's set of children.
				mvareInstance = Nothing
			End If
			objChild = .SelectSingleNode("EMR:RunMode", NSManager)
			If Not (objChild Is Nothing) Then
				If (mvareRunMode Is Nothing) Then
					mvareRunMode = New xEMRRunMode
				End If
				mvareRunMode.LoadXMLNode(objChild)
				objChild = Nothing
			Else
				mvareRunMode = Nothing
			End If
			objChild = .SelectSingleNode("EMR:ErrorStatus", NSManager)
			If Not (objChild Is Nothing) Then
				If (mvareErrorStatus Is Nothing) Then
					mvareErrorStatus = New xEMRErrorStatus
				End If
				mvareErrorStatus.LoadXMLNode(objChild)
				objChild = Nothing
			Else
				mvareErrorStatus = Nothing
			End If
			objChild = .SelectSingleNode("EMR:ErrorMessage", NSManager)
			If Not (objChild Is Nothing) Then
				If (mvareErrorMessage Is Nothing) Then
					mvareErrorMessage = New xEMRErrorMessage
				End If
				mvareErrorMessage.LoadXMLNode(objChild)
				objChild = Nothing
			Else
				mvareErrorMessage = Nothing
			End If
			objChild = .SelectSingleNode("EMR:Query", NSManager)
			If Not (objChild Is Nothing) Then
				If (mvareQuery Is Nothing) Then
					mvareQuery = New xEMRQuery
				End If
				mvareQuery.LoadXMLNode(objChild)
				objChild = Nothing
			Else
				mvareQuery = Nothing
			End If
		End With
		objChildren = Nothing
		objChild = Nothing
	End Sub


	Public Property aID() As Object

		Get
			'−−− <UserCode>
			InitElement()
			' GetAttribute returns an empty string when the attribute is absent, so this never
			' returns Nothing.
			aID = mvarXMLElement.GetAttribute("ID")
			'−−− </UserCode>
		End Get
		Set(ByVal value As Object)
			'−−− <UserCode>
			InitElement()
			' Values are stored as strings; for example, setting 5 writes ID="5" and reading it
			' back gives the string "5".
			mvarXMLElement.SetAttribute("ID", CStr(value))
			'−−− </UserCode>
		End Set
	End Property

	Public Property aClass() As Object

		Get
			'−−− <UserCode>
			InitElement()
			aClass = mvarXMLElement.GetAttribute("Class")
			'−−− </UserCode>
		End Get
		Set(ByVal value As Object)
			'−−− <UserCode>
			InitElement()
			mvarXMLElement.SetAttribute("Class", CStr(value))
			'−−− </UserCode>
		End Set
	End Property

	Public Property aAlias() As Object

		Get
			'−−− <UserCode>
			InitElement()
			aAlias = mvarXMLElement.GetAttribute("Alias")
			'−−− </UserCode>
		End Get
		Set(ByVal value As Object)
			'−−− <UserCode>
			InitElement()
			mvarXMLElement.SetAttribute("Alias", CStr(value))
			'−−− </UserCode>
		End Set
	End Property

	Public Property aKey() As Object

		Get
			'−−− <UserCode>
			InitElement()
			aKey = mvarXMLElement.GetAttribute("Key")
			'−−− </UserCode>
		End Get
		Set(ByVal value As Object)
			'−−− <UserCode>
			InitElement()
			mvarXMLElement.SetAttribute("Key", CStr(value))
			'−−− </UserCode>
		End Set
	End Property

	Public Property aKeyCase() As Object

		Get
			'−−− <UserCode>
			InitElement()
			aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
			'−−− </UserCode>
		End Get
		Set(ByVal value As Object)
			'−−− <UserCode>
			InitElement()
			' Title, Lower, Upper and Mixed pass silently; any other value raises only when
			' mvarSTValidations is on and is otherwise stored unchanged.
			Select Case value
			Case "Title", "Lower", "Upper", "Mixed"
			Case Else
				If mvarSTValidations Then
				    ' The error's source names the class and property, and its message includes
				    ' the element's local name, AddClause.
				    Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRAddClause.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
				End If
			End Select
			mvarXMLElement.SetAttribute("KeyCase", CStr(value))
			'−−− </UserCode>
		End Set
	End Property

	Public Property aType() As Object

		Get
			'−−− <UserCode>
			InitElement()
			aType = mvarXMLElement.GetAttribute("Type")
			'−−− </UserCode>
		End Get
		Set(ByVal value As Object)
			'−−− <UserCode>
			InitElement()
			mvarXMLElement.SetAttribute("Type", CStr(value))
			'−−− </UserCode>
		End Set
	End Property

	Public Property aSubtype() As Object

		Get
			'−−− <UserCode>
			InitElement()
			aSubtype = mvarXMLElement.GetAttribute("Subtype")
			'−−− </UserCode>
		End Get
		Set(ByVal value As Object)
			'−−− <UserCode>
			InitElement()
			mvarXMLElement.SetAttribute("Subtype", CStr(value))
			'−−− </UserCode>
		End Set
	End Property

	Public Property ahref() As Object

		Get
			'−−− <UserCode>
			InitElement()
			ahref = mvarXMLElement.GetAttribute("href")
			'−−− </UserCode>
		End Get
		Set(ByVal value As Object)
			'−−− <UserCode>
			InitElement()
			mvarXMLElement.SetAttribute("href", CStr(value))
			'−−− </UserCode>
		End Set
	End Property


	Dim mvareInstance As xEMRInstance
	''' <summary>
	''' The getter creates an empty child on first read, so merely reading this property makes an
	''' empty EMR:Instance appear in the next xmlNode output.
	''' </summary>
	Public Property eInstance() As xEMRInstance


		Get
			'−−− <UserCode>
			InitElement()
			If mvareInstance Is Nothing Then
				mvareInstance = New xEMRInstance
			End If
			eInstance = mvareInstance
			'−−− </UserCode>
		End Get
		Set(ByVal value As xEMRInstance)
			'−−− <UserCode>
			InitElement()
			' The setter keeps the caller's object itself, so later changes to it show up in the
			' next xmlNode read.
			mvareInstance = value
			'−−− </UserCode>
		End Set
	End Property

	Dim mvareRunMode As xEMRRunMode
	''' <summary>
	''' Same lazy creation as eInstance: reading it adds an EMR:RunMode element to generated output.
	''' </summary>
	Public Property eRunMode() As xEMRRunMode


		Get
			'−−− <UserCode>
			InitElement()
			If mvareRunMode Is Nothing Then
				mvareRunMode = New xEMRRunMode
			End If
			eRunMode = mvareRunMode
			'−−− </UserCode>
		End Get
		Set(ByVal value As xEMRRunMode)
			'−−− <UserCode>
			InitElement()
			mvareRunMode = value
			'−−− </UserCode>
		End Set
	End Property

	Dim mvareErrorStatus As xEMRErrorStatus
	''' <summary>
	''' Reading creates an empty ErrorStatus child if none exists, which then appears when xmlNode
	''' is next read.
	''' </summary>
	Public Property eErrorStatus() As xEMRErrorStatus


		Get
			'−−− <UserCode>
			InitElement()
			If mvareErrorStatus Is Nothing Then
				mvareErrorStatus = New xEMRErrorStatus
			End If
			eErrorStatus = mvareErrorStatus
			'−−− </UserCode>
		End Get
		Set(ByVal value As xEMRErrorStatus)
			'−−− <UserCode>
			InitElement()
			mvareErrorStatus = value
			'−−− </UserCode>
		End Set
	End Property

	Dim mvareErrorMessage As xEMRErrorMessage
	''' <summary>
	''' Reading creates an empty ErrorMessage child if none exists, which then appears when xmlNode
	''' is next read.
	''' </summary>
	Public Property eErrorMessage() As xEMRErrorMessage


		Get
			'−−− <UserCode>
			InitElement()
			If mvareErrorMessage Is Nothing Then
				mvareErrorMessage = New xEMRErrorMessage
			End If
			eErrorMessage = mvareErrorMessage
			'−−− </UserCode>
		End Get
		Set(ByVal value As xEMRErrorMessage)
			'−−− <UserCode>
			InitElement()
			mvareErrorMessage = value
			'−−− </UserCode>
		End Set
	End Property

	Dim mvareQuery As xEMRQuery
	''' <summary>
	''' Reading creates an empty Query child if none exists; setting Nothing removes it from
	''' generated output.
	''' </summary>
	Public Property eQuery() As xEMRQuery


		Get
			'−−− <UserCode>
			InitElement()
			If mvareQuery Is Nothing Then
				mvareQuery = New xEMRQuery
			End If
			eQuery = mvareQuery
			'−−− </UserCode>
		End Get
		Set(ByVal value As xEMRQuery)
			'−−− <UserCode>
			InitElement()
			mvareQuery = value
			'−−− </UserCode>
		End Set
	End Property
End Class
