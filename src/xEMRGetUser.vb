' Maps one XML element, GetUser, to an object: attributes on the root are read and written
' directly, and each of about twenty known child elements is held as its own typed object. Data
' comes in through LoadXMLNode, which deep-copies the given node into a private XmlDocument and
' then LoadNodes hands each recognised child element to a matching child object. Data goes out
' through the xmlNode property, which calls GenerateXML to drop the root's child elements and
' rebuild them, in a fixed order, from whichever child objects are currently set. Edits made
' through the e-properties therefore reach the XML only on the next xmlNode read, while attribute
' edits through the a-properties go straight into the root element.
Imports System.Xml

Public Class xEMRGetUser
	''' <summary>
	''' Used only by InitElement to name the root; GenerateXML writes every child element with a
	''' hard-coded "EMR:" prefix whatever this holds.
	''' </summary>
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	''' <summary>
	''' Root element of mvarXMLDOM and the node every attribute property reads and writes; Nothing
	''' until InitElement creates it or LoadNodes points it at a loaded root.
	''' </summary>
	Private mvarXMLElement As XmlElement
	''' <summary>
	''' Owns the root element; every child copied in by GenerateXML or LoadXMLNode is imported into
	''' this document so it can be appended here.
	''' </summary>
	Private mvarXMLDOM As XmlDocument
	Private mvarIsEmpty As Boolean
	Dim iStatus As Integer

	''' <summary>
	''' Each child field is Nothing when its element is absent; GenerateXML emits an element only
	''' for fields that are set, and LoadNodes sets or clears them from loaded XML.
	''' </summary>
	Private mvareFirstName As xEMRFirstName '1 to 1
	Private mvareLastName As xEMRLastName '1 to 1
	Private mvareInstance As xEMRInstance '1 to 1
	Private mvareMiddleName As xEMRMiddleName '1 to 1
	Private mvareSalutation As xEMRSalutation '1 to 1
	Private mvareSuffix As xEMRSuffix '1 to 1
	Private mvareDesignation As xEMRDesignation '1 to 1
	Private mvareUserGroups As xEMRUserGroups '1 to 1
	Private mvareLoginName As xEMRLoginName '1 to 1
	Private mvareDisplayName As xEMRDisplayName '1 to 1
	Private mvareIdentifier As xEMRIdentifier '1 to 1
	Private mvareMRA As xEMRMRA '1 to 1
	Private mvarePassword As xEMRPassword '1 to 1
	Private mvareGlobal As xEMRGlobal '1 to 1
	Private mvareActive As xEMRActive '1 to 1
	Private mvareCreatedDateTime As xEMRCreatedDateTime '1 to 1
	Private mvareCreatedBy As xEMRCreatedBy '1 to 1
	Private mvareUpdatedDateTime As xEMRUpdatedDateTime '1 to 1
	Private mvareUpdatedBy As xEMRUpdatedBy '1 to 1
	Private mvareRunMode As xEMRRunMode '1 to 1
	Private mvareErrorStatus As xEMRErrorStatus '1 to 1
	Private mvareErrorMessage As xEMRErrorMessage '1 to 1

	''' <summary>
	''' A parent can read this to create this element in the right namespace, the same way
	''' GenerateXML reads each child's ClsNamespace.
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
	''' <summary>
	''' Creates the root only once; later calls do nothing. AppendChild makes it the document root,
	''' and XmlDocument accepts a single root, so this depends on the document having no root at
	''' that moment, as it does straight after construction.
	''' </summary>
	Private Sub InitElement()
		If mvarXMLElement Is Nothing Then
			' With the prefix "EMR" set in New, the root is named "EMR:GetUser"; an empty prefix
			' would give an unprefixed "GetUser" in the same namespace.
			If mvarNamespacePrefix = "" Then
				mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
			Else
				mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
			End If
			mvarXMLDOM.AppendChild(mvarXMLElement)
		End If
	End Sub

	''' <summary>
	''' Each read rebuilds the child elements first, then returns the live root rather than a copy,
	''' so changes a caller makes to the returned node stay only until the next read clears the
	''' child elements again.
	''' </summary>
	Public ReadOnly Property xmlNode() As XmlElement
		Get
			GenerateXML()
			xmlNode = mvarXMLElement
		End Get
	End Property

	''' <summary>
	''' Replaces the current root with a deep copy of the given node and refills the child objects
	''' from it; any exception along the way is caught and reported as False.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
		Try
			With mvarXMLDOM
				' The old root must go before appending, since a document may hold only one root
				' element.
				If Not .DocumentElement Is Nothing Then .RemoveChild(.DocumentElement)
				' ImportNode with deep set copies the node and its whole subtree into this
				' document, so the caller's node is neither moved nor changed by later edits here.
				If Not objXMLNode Is Nothing Then .AppendChild(.ImportNode(objXMLNode, True))
				LoadNodes()
			End With
			LoadXMLNode = True
		Catch objException As Exception
			LoadXMLNode = False
		End Try
	End Function

	''' <summary>
	''' The root element is not built here; the first attribute access, e-property access or xmlNode
	''' read creates it through InitElement.
	''' </summary>
	Public Sub New()
		InitDOM()
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "GetUser"
	End Sub
	Private Sub InitDOM()
		mvarXMLDOM = New XmlDocument
	End Sub
	''' <summary>
	''' Rebuilds the root's child elements from the child objects; the root's own attributes are
	''' left as they are.
	''' </summary>
	Private Sub GenerateXML()
		InitElement()
		Dim objNode As XmlNode
		Dim objAttribute As XmlAttribute
		Dim objChildNodeList As XmlNodeList
		Dim objDOMElement As XmlNode
		objChildNodeList = mvarXMLElement.SelectNodes("./*")
		For Each objNode In objChildNodeList
			mvarXMLElement.RemoveChild(objNode)
		Next
		objChildNodeList = Nothing

		' Each block creates a fresh wrapper element named here, in the child's namespace, and
		' copies into it the attributes and child nodes of the child object's xmlNode, not that
		' element itself; so the name in this call, not the child's own element name, decides the
		' output name.
		If Not mvareFirstName Is Nothing Then
			objDOMElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:FirstName", mvareFirstName.ClsNamespace))
			' Attributes are cloned and child nodes deep-cloned and imported, so the output holds
			' copies; later edits to the child object show up only after another xmlNode read.
			For Each objAttribute In mvareFirstName.xmlNode.Attributes
				objDOMElement.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareFirstName.xmlNode.ChildNodes
				objDOMElement.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
			Next
			objDOMElement = Nothing
		End If

		' Block order fixes output order: with only LastName and ErrorMessage set, the root gets
		' LastName first and ErrorMessage second, whatever order they were assigned in.
		If Not mvareLastName Is Nothing Then
			objDOMElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:LastName", mvareLastName.ClsNamespace))
			For Each objAttribute In mvareLastName.xmlNode.Attributes
				objDOMElement.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareLastName.xmlNode.ChildNodes
				objDOMElement.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
			Next
			objDOMElement = Nothing
		End If

		If Not mvareInstance Is Nothing Then
			objDOMElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
			For Each objAttribute In mvareInstance.xmlNode.Attributes
				objDOMElement.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareInstance.xmlNode.ChildNodes
				objDOMElement.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
			Next
			objDOMElement = Nothing
		End If

		If Not mvareMiddleName Is Nothing Then
			objDOMElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:MiddleName", mvareMiddleName.ClsNamespace))
			For Each objAttribute In mvareMiddleName.xmlNode.Attributes
				objDOMElement.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareMiddleName.xmlNode.ChildNodes
				objDOMElement.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
			Next
			objDOMElement = Nothing
		End If

		If Not mvareSalutation Is Nothing Then
			objDOMElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Salutation", mvareSalutation.ClsNamespace))
			For Each objAttribute In mvareSalutation.xmlNode.Attributes
				objDOMElement.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareSalutation.xmlNode.ChildNodes
				objDOMElement.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
			Next
			objDOMElement = Nothing
		End If

		If Not mvareSuffix Is Nothing Then
			objDOMElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Suffix", mvareSuffix.ClsNamespace))
			For Each objAttribute In mvareSuffix.xmlNode.Attributes
				objDOMElement.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareSuffix.xmlNode.ChildNodes
				objDOMElement.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
			Next
			objDOMElement = Nothing
		End If

		If Not mvareDesignation Is Nothing Then
			objDOMElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Designation", mvareDesignation.ClsNamespace))
			For Each objAttribute In mvareDesignation.xmlNode.Attributes
				objDOMElement.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareDesignation.xmlNode.ChildNodes
				objDOMElement.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
			Next
			objDOMElement = Nothing
		End If

		' Whatever nested structure the UserGroups object's xmlNode holds is copied whole, because
		' ImportNode is called with deep set.
		If Not mvareUserGroups Is Nothing Then
			objDOMElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:UserGroups", mvareUserGroups.ClsNamespace))
			For Each objAttribute In mvareUserGroups.xmlNode.Attributes
				objDOMElement.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareUserGroups.xmlNode.ChildNodes
				objDOMElement.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
			Next
			objDOMElement = Nothing
		End If

		If Not mvareLoginName Is Nothing Then
			objDOMElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:LoginName", mvareLoginName.ClsNamespace))
			For Each objAttribute In mvareLoginName.xmlNode.Attributes
				objDOMElement.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareLoginName.xmlNode.ChildNodes
				objDOMElement.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
			Next
			objDOMElement = Nothing
		End If

		If Not mvareDisplayName Is Nothing Then
			objDOMElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:DisplayName", mvareDisplayName.ClsNamespace))
			For Each objAttribute In mvareDisplayName.xmlNode.Attributes
				objDOMElement.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareDisplayName.xmlNode.ChildNodes
				objDOMElement.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
			Next
			objDOMElement = Nothing
		End If

		If Not mvareIdentifier Is Nothing Then
			objDOMElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Identifier", mvareIdentifier.ClsNamespace))
			For Each objAttribute In mvareIdentifier.xmlNode.Attributes
				objDOMElement.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareIdentifier.xmlNode.ChildNodes
				objDOMElement.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
			Next
			objDOMElement = Nothing
		End If

		If Not mvareMRA Is Nothing Then
			objDOMElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:MRA", mvareMRA.ClsNamespace))
			For Each objAttribute In mvareMRA.xmlNode.Attributes
				objDOMElement.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareMRA.xmlNode.ChildNodes
				objDOMElement.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
			Next
			objDOMElement = Nothing
		End If

		If Not mvarePassword Is Nothing Then
			objDOMElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Password", mvarePassword.ClsNamespace))
			For Each objAttribute In mvarePassword.xmlNode.Attributes
				objDOMElement.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvarePassword.xmlNode.ChildNodes
				objDOMElement.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
			Next
			objDOMElement = Nothing
		End If

		If Not mvareGlobal Is Nothing Then
			objDOMElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Global", mvareGlobal.ClsNamespace))
			For Each objAttribute In mvareGlobal.xmlNode.Attributes
				objDOMElement.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareGlobal.xmlNode.ChildNodes
				objDOMElement.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
			Next
			objDOMElement = Nothing
		End If

		If Not mvareActive Is Nothing Then
			objDOMElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Active", mvareActive.ClsNamespace))
			For Each objAttribute In mvareActive.xmlNode.Attributes
				objDOMElement.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareActive.xmlNode.ChildNodes
				objDOMElement.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
			Next
			objDOMElement = Nothing
		End If

		If Not mvareCreatedDateTime Is Nothing Then
			objDOMElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:CreatedDateTime", mvareCreatedDateTime.ClsNamespace))
			For Each objAttribute In mvareCreatedDateTime.xmlNode.Attributes
				objDOMElement.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareCreatedDateTime.xmlNode.ChildNodes
				objDOMElement.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
			Next
			objDOMElement = Nothing
		End If

		If Not mvareCreatedBy Is Nothing Then
			objDOMElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:CreatedBy", mvareCreatedBy.ClsNamespace))
			For Each objAttribute In mvareCreatedBy.xmlNode.Attributes
				objDOMElement.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareCreatedBy.xmlNode.ChildNodes
				objDOMElement.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
			Next
			objDOMElement = Nothing
		End If

		If Not mvareUpdatedDateTime Is Nothing Then
			objDOMElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:UpdatedDateTime", mvareUpdatedDateTime.ClsNamespace))
			For Each objAttribute In mvareUpdatedDateTime.xmlNode.Attributes
				objDOMElement.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareUpdatedDateTime.xmlNode.ChildNodes
				objDOMElement.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
			Next
			objDOMElement = Nothing
		End If

		If Not mvareUpdatedBy Is Nothing Then
			objDOMElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:UpdatedBy", mvareUpdatedBy.ClsNamespace))
			For Each objAttribute In mvareUpdatedBy.xmlNode.Attributes
				objDOMElement.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareUpdatedBy.xmlNode.ChildNodes
				objDOMElement.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
			Next
			objDOMElement = Nothing
		End If

		If Not mvareRunMode Is Nothing Then
			objDOMElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
			For Each objAttribute In mvareRunMode.xmlNode.Attributes
				objDOMElement.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareRunMode.xmlNode.ChildNodes
				objDOMElement.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
			Next
			objDOMElement = Nothing
		End If

		' ErrorStatus and ErrorMessage are appended after all the user data elements, so they are
		' always the last two children when present.
		If Not mvareErrorStatus Is Nothing Then
			objDOMElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
			For Each objAttribute In mvareErrorStatus.xmlNode.Attributes
				objDOMElement.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareErrorStatus.xmlNode.ChildNodes
				objDOMElement.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
			Next
			objDOMElement = Nothing
		End If

		If Not mvareErrorMessage Is Nothing Then
			objDOMElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
			For Each objAttribute In mvareErrorMessage.xmlNode.Attributes
				objDOMElement.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareErrorMessage.xmlNode.ChildNodes
				objDOMElement.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
			Next
			objDOMElement = Nothing
		End If

		objNode = Nothing
		objAttribute = Nothing
	End Sub
	''' <summary>
	''' Fills the child objects from the root just imported by LoadXMLNode: each known name is
	''' looked up among the root's direct children, and its object is loaded, created or cleared.
	''' </summary>
	Private Sub LoadNodes()
		Dim objNode As XmlNode
		Dim objChildNodes As XmlNodeList
		' Pointing mvarXMLElement at the imported root makes the attribute properties read the
		' loaded values and makes GenerateXML rebuild that element rather than an earlier one.
		mvarXMLElement = mvarXMLDOM.DocumentElement

		With mvarXMLElement
			' SelectSingleNode returns the first match, so only the first of several FirstName
			' children is loaded. The path is relative and matches direct children only. If a
			' name is missing from the node, its field drops its earlier object, so children
			' from a previous load or set do not survive a load that lacks them.
			objNode = .SelectSingleNode("EMR:FirstName", NSManager)
			If Not objNode Is Nothing Then
				' An existing object is reused and reloaded rather than replaced, so a reference a
				' caller took earlier through eFirstName sees the new contents.
				If mvareFirstName Is Nothing Then mvareFirstName = New xEMRFirstName
				mvareFirstName.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareFirstName = Nothing
			End If

			objNode = .SelectSingleNode("EMR:LastName", NSManager)
			If Not objNode Is Nothing Then
				If mvareLastName Is Nothing Then mvareLastName = New xEMRLastName
				mvareLastName.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareLastName = Nothing
			End If

			objNode = .SelectSingleNode("EMR:Instance", NSManager)
			If Not objNode Is Nothing Then
				If mvareInstance Is Nothing Then mvareInstance = New xEMRInstance
				mvareInstance.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareInstance = Nothing
			End If

			objNode = .SelectSingleNode("EMR:MiddleName", NSManager)
			If Not objNode Is Nothing Then
				If mvareMiddleName Is Nothing Then mvareMiddleName = New xEMRMiddleName
				mvareMiddleName.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareMiddleName = Nothing
			End If

			objNode = .SelectSingleNode("EMR:Salutation", NSManager)
			If Not objNode Is Nothing Then
				If mvareSalutation Is Nothing Then mvareSalutation = New xEMRSalutation
				mvareSalutation.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareSalutation = Nothing
			End If

			objNode = .SelectSingleNode("EMR:Suffix", NSManager)
			If Not objNode Is Nothing Then
				If mvareSuffix Is Nothing Then mvareSuffix = New xEMRSuffix
				mvareSuffix.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareSuffix = Nothing
			End If

			objNode = .SelectSingleNode("EMR:Designation", NSManager)
			If Not objNode Is Nothing Then
				If mvareDesignation Is Nothing Then mvareDesignation = New xEMRDesignation
				mvareDesignation.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareDesignation = Nothing
			End If

			' The EMR prefix in each path is resolved through NSManager, so matching goes by the
			' namespace that manager binds to the prefix, not by the prefix text used in the
			' loaded XML.
			objNode = .SelectSingleNode("EMR:UserGroups", NSManager)
			If Not objNode Is Nothing Then
				If mvareUserGroups Is Nothing Then mvareUserGroups = New xEMRUserGroups
				mvareUserGroups.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareUserGroups = Nothing
			End If

			objNode = .SelectSingleNode("EMR:LoginName", NSManager)
			If Not objNode Is Nothing Then
				If mvareLoginName Is Nothing Then mvareLoginName = New xEMRLoginName
				mvareLoginName.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareLoginName = Nothing
			End If

			objNode = .SelectSingleNode("EMR:DisplayName", NSManager)
			If Not objNode Is Nothing Then
				If mvareDisplayName Is Nothing Then mvareDisplayName = New xEMRDisplayName
				mvareDisplayName.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareDisplayName = Nothing
			End If

			objNode = .SelectSingleNode("EMR:Identifier", NSManager)
			If Not objNode Is Nothing Then
				If mvareIdentifier Is Nothing Then mvareIdentifier = New xEMRIdentifier
				mvareIdentifier.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareIdentifier = Nothing
			End If

			objNode = .SelectSingleNode("EMR:MRA", NSManager)
			If Not objNode Is Nothing Then
				If mvareMRA Is Nothing Then mvareMRA = New xEMRMRA
				mvareMRA.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareMRA = Nothing
			End If

			objNode = .SelectSingleNode("EMR:Password", NSManager)
			If Not objNode Is Nothing Then
				If mvarePassword Is Nothing Then mvarePassword = New xEMRPassword
				mvarePassword.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvarePassword = Nothing
			End If

			objNode = .SelectSingleNode("EMR:Global", NSManager)
			If Not objNode Is Nothing Then
				If mvareGlobal Is Nothing Then mvareGlobal = New xEMRGlobal
				mvareGlobal.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareGlobal = Nothing
			End If

			objNode = .SelectSingleNode("EMR:Active", NSManager)
			If Not objNode Is Nothing Then
				If mvareActive Is Nothing Then mvareActive = New xEMRActive
				mvareActive.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareActive = Nothing
			End If

			objNode = .SelectSingleNode("EMR:CreatedDateTime", NSManager)
			If Not objNode Is Nothing Then
				If mvareCreatedDateTime Is Nothing Then mvareCreatedDateTime = New xEMRCreatedDateTime
				mvareCreatedDateTime.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareCreatedDateTime = Nothing
			End If

			objNode = .SelectSingleNode("EMR:CreatedBy", NSManager)
			If Not objNode Is Nothing Then
				If mvareCreatedBy Is Nothing Then mvareCreatedBy = New xEMRCreatedBy
				mvareCreatedBy.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareCreatedBy = Nothing
			End If

			objNode = .SelectSingleNode("EMR:UpdatedDateTime", NSManager)
			If Not objNode Is Nothing Then
				If mvareUpdatedDateTime Is Nothing Then mvareUpdatedDateTime = New xEMRUpdatedDateTime
				mvareUpdatedDateTime.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareUpdatedDateTime = Nothing
			End If

			objNode = .SelectSingleNode("EMR:UpdatedBy", NSManager)
			If Not objNode Is Nothing Then
				If mvareUpdatedBy Is Nothing Then mvareUpdatedBy = New xEMRUpdatedBy
				mvareUpdatedBy.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareUpdatedBy = Nothing
			End If

			objNode = .SelectSingleNode("EMR:RunMode", NSManager)
			If Not objNode Is Nothing Then
				If mvareRunMode Is Nothing Then mvareRunMode = New xEMRRunMode
				mvareRunMode.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareRunMode = Nothing
			End If

			objNode = .SelectSingleNode("EMR:ErrorStatus", NSManager)
			If Not objNode Is Nothing Then
				If mvareErrorStatus Is Nothing Then mvareErrorStatus = New xEMRErrorStatus
				mvareErrorStatus.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareErrorStatus = Nothing
			End If

			' Last lookup; once it finishes every child field reflects the loaded node, set where
			' an element was found and Nothing where it was not.
			objNode = .SelectSingleNode("EMR:ErrorMessage", NSManager)
			If Not objNode Is Nothing Then
				If mvareErrorMessage Is Nothing Then mvareErrorMessage = New xEMRErrorMessage
				mvareErrorMessage.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareErrorMessage = Nothing
			End If

		End With
		objChildNodes = Nothing
		objNode = Nothing
	End Sub

	''' <summary>
	''' GetAttribute returns an empty string when the attribute is missing, so an unset ID reads as
	''' "". The setter passes the Object value to SetAttribute, which takes a string, so it is
	''' converted on the way in.
	''' </summary>
	Public Property aID() As Object
		Get
			InitElement()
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

	''' <summary>
	''' Same pattern as aID; each attribute property creates the root first, so it works on a new
	''' instance before anything has been loaded.
	''' </summary>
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

	''' <summary>
	''' KeyCase accepts the four names listed in the setter; the getter returns the stored text as
	''' is, with no check.
	''' </summary>
	Public Property aKeyCase() As Object
		Get
			InitElement()
			aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			' The listed cases have empty bodies because they only mark a value as accepted; all
			' checking happens in Case Else.
			Select Case Value
				Case "Title"
				Case "Lower"
				Case "Upper"
				Case "Mixed"
				Case Else
					' The error is raised only when mvarSTValidations is true, and before
					' SetAttribute, so a rejected value such as "Proper" leaves the old attribute
					' in place; with validation off the same value is written unchecked.
					If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGetUser.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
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

	''' <summary>
	''' "href" is set with no prefix or namespace, the same as the other attribute names here.
	''' </summary>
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
	''' The getter creates an empty child object when none exists, so merely reading eFirstName
	''' makes a FirstName element appear in the next xmlNode output; assigning Nothing is the way to
	''' leave it out.
	''' </summary>
	Public Property eFirstName() As xEMRFirstName
		Get
			InitElement()
			If mvareFirstName Is Nothing Then mvareFirstName = New xEMRFirstName
			eFirstName = mvareFirstName
		End Get
		Set(value As xEMRFirstName)
			InitElement()
			' The setter stores the reference it is given, so later changes the caller makes to
			' that object appear in the next rebuild; Nothing removes the element from the output.
			mvareFirstName = value
		End Set
	End Property

	Public Property eLastName() As xEMRLastName
		Get
			InitElement()
			If mvareLastName Is Nothing Then mvareLastName = New xEMRLastName
			eLastName = mvareLastName
		End Get
		Set(value As xEMRLastName)
			InitElement()
			mvareLastName = value
		End Set
	End Property

	Public Property eInstance() As xEMRInstance
		Get
			InitElement()
			If mvareInstance Is Nothing Then mvareInstance = New xEMRInstance
			eInstance = mvareInstance
		End Get
		Set(value As xEMRInstance)
			InitElement()
			mvareInstance = value
		End Set
	End Property

	Public Property eMiddleName() As xEMRMiddleName
		Get
			InitElement()
			If mvareMiddleName Is Nothing Then mvareMiddleName = New xEMRMiddleName
			eMiddleName = mvareMiddleName
		End Get
		Set(value As xEMRMiddleName)
			InitElement()
			mvareMiddleName = value
		End Set
	End Property

	Public Property eSalutation() As xEMRSalutation
		Get
			InitElement()
			If mvareSalutation Is Nothing Then mvareSalutation = New xEMRSalutation
			eSalutation = mvareSalutation
		End Get
		Set(value As xEMRSalutation)
			InitElement()
			mvareSalutation = value
		End Set
	End Property

	Public Property eSuffix() As xEMRSuffix
		Get
			InitElement()
			If mvareSuffix Is Nothing Then mvareSuffix = New xEMRSuffix
			eSuffix = mvareSuffix
		End Get
		Set(value As xEMRSuffix)
			InitElement()
			mvareSuffix = value
		End Set
	End Property

	Public Property eDesignation() As xEMRDesignation
		Get
			InitElement()
			If mvareDesignation Is Nothing Then mvareDesignation = New xEMRDesignation
			eDesignation = mvareDesignation
		End Get
		Set(value As xEMRDesignation)
			InitElement()
			mvareDesignation = value
		End Set
	End Property

	''' <summary>
	''' Like the other e-properties, reading this creates both the root, through InitElement, and an
	''' empty UserGroups object if either is missing.
	''' </summary>
	Public Property eUserGroups() As xEMRUserGroups
		Get
			InitElement()
			If mvareUserGroups Is Nothing Then mvareUserGroups = New xEMRUserGroups
			eUserGroups = mvareUserGroups
		End Get
		Set(value As xEMRUserGroups)
			InitElement()
			mvareUserGroups = value
		End Set
	End Property

	Public Property eLoginName() As xEMRLoginName
		Get
			InitElement()
			If mvareLoginName Is Nothing Then mvareLoginName = New xEMRLoginName
			eLoginName = mvareLoginName
		End Get
		Set(value As xEMRLoginName)
			InitElement()
			mvareLoginName = value
		End Set
	End Property

	Public Property eDisplayName() As xEMRDisplayName
		Get
			InitElement()
			If mvareDisplayName Is Nothing Then mvareDisplayName = New xEMRDisplayName
			eDisplayName = mvareDisplayName
		End Get
		Set(value As xEMRDisplayName)
			InitElement()
			mvareDisplayName = value
		End Set
	End Property

	Public Property eIdentifier() As xEMRIdentifier
		Get
			InitElement()
			If mvareIdentifier Is Nothing Then mvareIdentifier = New xEMRIdentifier
			eIdentifier = mvareIdentifier
		End Get
		Set(value As xEMRIdentifier)
			InitElement()
			mvareIdentifier = value
		End Set
	End Property

	Public Property eMRA() As xEMRMRA
		Get
			InitElement()
			If mvareMRA Is Nothing Then mvareMRA = New xEMRMRA
			eMRA = mvareMRA
		End Get
		Set(value As xEMRMRA)
			InitElement()
			mvareMRA = value
		End Set
	End Property

	''' <summary>
	''' Same pattern: the object returned is the one GenerateXML copies from, so edits to it reach
	''' the XML on the next xmlNode read.
	''' </summary>
	Public Property ePassword() As xEMRPassword
		Get
			InitElement()
			If mvarePassword Is Nothing Then mvarePassword = New xEMRPassword
			ePassword = mvarePassword
		End Get
		Set(value As xEMRPassword)
			InitElement()
			mvarePassword = value
		End Set
	End Property

	Public Property eGlobal() As xEMRGlobal
		Get
			InitElement()
			If mvareGlobal Is Nothing Then mvareGlobal = New xEMRGlobal
			eGlobal = mvareGlobal
		End Get
		Set(value As xEMRGlobal)
			InitElement()
			mvareGlobal = value
		End Set
	End Property

	Public Property eActive() As xEMRActive
		Get
			InitElement()
			If mvareActive Is Nothing Then mvareActive = New xEMRActive
			eActive = mvareActive
		End Get
		Set(value As xEMRActive)
			InitElement()
			mvareActive = value
		End Set
	End Property

	Public Property eCreatedDateTime() As xEMRCreatedDateTime
		Get
			InitElement()
			If mvareCreatedDateTime Is Nothing Then mvareCreatedDateTime = New xEMRCreatedDateTime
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
			If mvareCreatedBy Is Nothing Then mvareCreatedBy = New xEMRCreatedBy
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
			If mvareUpdatedDateTime Is Nothing Then mvareUpdatedDateTime = New xEMRUpdatedDateTime
			eUpdatedDateTime = mvareUpdatedDateTime
		End Get
		Set(value As xEMRUpdatedDateTime)
			InitElement()
			mvareUpdatedDateTime = value
		End Set
	End Property

	Public Property eUpdatedBy() As xEMRUpdatedBy
		Get
			InitElement()
			If mvareUpdatedBy Is Nothing Then mvareUpdatedBy = New xEMRUpdatedBy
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

	''' <summary>
	''' Last element property; its element is written last by GenerateXML and looked up last by
	''' LoadNodes, following the same create-on-read and Nothing-removes rules as the rest.
	''' </summary>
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

End Class ' xEMRGetUser
