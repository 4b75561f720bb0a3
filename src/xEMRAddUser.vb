' Wraps one AddUser XML element, kept as the root of a private XmlDocument, behind typed
' properties for its attributes and its six child elements. Attribute properties read and write
' the element directly. The child objects are held in fields and only turned into XML when xmlNode
' is read, which rebuilds every child element from those objects. LoadXMLNode goes the other way:
' it copies a node into the document, and LoadNodes rebuilds the child objects from it. The
' element is created lazily by InitElement on first use, so each member that touches it calls that
' first.
Imports System
Imports System.Xml
Imports Microsoft.VisualBasic

Public Class xEMRAddUser
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	Private mvarXMLElement As XmlElement
	''' <summary>
	''' Owned by this instance; its single root is the element the class edits, so the document
	''' holds at most one element child at a time.
	''' </summary>
	Private mvarXMLDOM As XmlDocument
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer
	
	' members for child elements
	Private mvareInstance As xEMRInstance
	''' <summary>
	''' These child fields, with mvareInstance above, stay Nothing until set, read or loaded;
	''' Nothing means GenerateXML emits no element for that child.
	''' </summary>
	Private mvareGlobal As xEMRGlobal
	Private mvareActive As xEMRActive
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
	''' Creates the root element only when none is held, named prefix:AddUser, or plain AddUser when
	''' the prefix is empty, in the class namespace. Because the field guards it, repeated calls
	''' keep the same element.
	''' </summary>
	Private Sub InitElement()
		
		If (mvarXMLElement Is Nothing) Then
			If (mvarNamespacePrefix = "") Then
				mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
			Else
				mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, (mvarNamespacePrefix & (":" & mvarClsSchemaName)), mvarClsNamespace)
			End If
			
			' XmlDocument allows just one root element, so this relies on the document being empty
			' whenever the field is Nothing; LoadNodes keeps the two in step.
			mvarXMLDOM.AppendChild(mvarXMLElement)
		End If
		
	End Sub
	
	''' <summary>
	''' Each read rebuilds the child elements from the current child objects. The returned element
	''' is the same live node every time, so references taken earlier also see the rebuilt content.
	''' </summary>
	Public ReadOnly Property xmlNode() As XmlElement
		Get
			'Generate the xML
			GenerateXML()
			'Return a reference to the Element
			xmlNode = mvarXMLElement
		End Get
	End Property
	
	''' <summary>
	''' Replaces the current content with a deep copy of objXMLNode and reloads the child fields.
	''' Any exception makes it return False. Child fields whose element is missing from the new node
	''' drop their earlier objects.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
		Try 
			With mvarXMLDOM
				' The old root is removed first because a document can hold only one root element.
				If Not (.DocumentElement Is Nothing) Then
					.RemoveChild(.DocumentElement)
				End If
				
				If Not (objXMLNode Is Nothing) Then
					' ImportNode with a deep copy brings the node into this document, so later
					' edits here do not change the caller's tree.
					.AppendChild(.ImportNode(objXMLNode, True))
				End If
				
				' Rebinds the element field and child objects to the new root. If objXMLNode was
				' Nothing there is no root, the lookups in LoadNodes fail on the missing element,
				' and the call returns False with the document left empty.
				LoadNodes()
			End With
			
			LoadXMLNode = True
			
		Catch objException As Exception
			LoadXMLNode = False
			
		End Try
		
	End Function
	
	''' <summary>
	''' Only the document exists after construction. The AddUser element is created on first use,
	''' after the prefix and namespace below are in place.
	''' </summary>
	Public Sub New()
		' Set the namespace property values
		InitDOM()
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "AddUser"
		
	End Sub
	
	Private Sub InitDOM()
		mvarXMLDOM = New XmlDocument
	End Sub
	
	''' <summary>
	''' Rebuilds the element's children in the fixed order Instance, Global, Active, RunMode,
	''' ErrorStatus, ErrorMessage, so output order does not depend on the order of loading or
	''' setting.
	''' </summary>
	Private Sub GenerateXML()
		'This function will generate the xml for all of the child properties
		
		'Initialize the Element if necessary
		Me.InitElement()
		
		'Remove existing sub-Elements
		Dim objNodeList As XmlNodeList = mvarXMLElement.SelectNodes("./*")
		Dim objNode As XmlNode
		For Each objNode In objNodeList
			mvarXMLElement.RemoveChild(objNode)
		Next 
		objNodeList = Nothing
		
		Dim objChildNode As XmlNode
		Dim objAttribute As XmlAttribute
		
		' create child nodes for child elements
		
		If Not (Me.mvareInstance Is Nothing) Then
			' Each child is rebuilt as an EMR-prefixed element in the child's own namespace. It
			' then gets copies of the attributes and a deep import of the children of that child's
			' xmlNode, so the child object's own document is read but not moved from.
			Dim objNewNode As XmlNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Instance", Me.mvareInstance.ClsNamespace))
			For Each objAttribute In Me.mvareInstance.xmlNode.Attributes
				objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
			Next 
			For Each objChildNode In Me.mvareInstance.xmlNode.ChildNodes
				objNewNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode.CloneNode(True), True))
			Next 
			objNewNode = Nothing
		End If
		
		' Same copy pattern as Instance. A child read through its getter but never filled still
		' produces an empty element here.
		If Not (Me.mvareGlobal Is Nothing) Then
			Dim objNewNode As XmlNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Global", Me.mvareGlobal.ClsNamespace))
			For Each objAttribute In Me.mvareGlobal.xmlNode.Attributes
				objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
			Next 
			For Each objChildNode In Me.mvareGlobal.xmlNode.ChildNodes
				objNewNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode.CloneNode(True), True))
			Next 
			objNewNode = Nothing
		End If
		
		If Not (Me.mvareActive Is Nothing) Then
			Dim objNewNode As XmlNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Active", Me.mvareActive.ClsNamespace))
			For Each objAttribute In Me.mvareActive.xmlNode.Attributes
				objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
			Next 
			For Each objChildNode In Me.mvareActive.xmlNode.ChildNodes
				objNewNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode.CloneNode(True), True))
			Next 
			objNewNode = Nothing
		End If
		
		If Not (Me.mvareRunMode Is Nothing) Then
			Dim objNewNode As XmlNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:RunMode", Me.mvareRunMode.ClsNamespace))
			For Each objAttribute In Me.mvareRunMode.xmlNode.Attributes
				objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
			Next 
			For Each objChildNode In Me.mvareRunMode.xmlNode.ChildNodes
				objNewNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode.CloneNode(True), True))
			Next 
			objNewNode = Nothing
		End If
		
		If Not (Me.mvareErrorStatus Is Nothing) Then
			Dim objNewNode As XmlNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorStatus", Me.mvareErrorStatus.ClsNamespace))
			For Each objAttribute In Me.mvareErrorStatus.xmlNode.Attributes
				objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
			Next 
			For Each objChildNode In Me.mvareErrorStatus.xmlNode.ChildNodes
				objNewNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode.CloneNode(True), True))
			Next 
			objNewNode = Nothing
		End If
		
		If Not (Me.mvareErrorMessage Is Nothing) Then
			Dim objNewNode As XmlNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorMessage", Me.mvareErrorMessage.ClsNamespace))
			For Each objAttribute In Me.mvareErrorMessage.xmlNode.Attributes
				objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
			Next 
			For Each objChildNode In Me.mvareErrorMessage.xmlNode.ChildNodes
				objNewNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode.CloneNode(True), True))
			Next 
			objNewNode = Nothing
		End If
		
		objChildNode = Nothing
		objAttribute = Nothing
	End Sub
	
	''' <summary>
	''' Points the element field at the loaded root and rebuilds each child field from the first
	''' matching child element. The EMR prefix in these queries is resolved through the shared
	''' NSManager, so it must map EMR to the namespace the children use for anything to match.
	''' </summary>
	Private Sub LoadNodes()
		'This function will load the child elements
		
		' set element to this node
		mvarXMLElement = mvarXMLDOM.DocumentElement
		
		' load child nodes for child elements
		
		Dim objNode As XmlNode
		Dim objNodeList As XmlNodeList
		With mvarXMLElement
			
			objNode = .SelectSingleNode("EMR:Instance", modxResponseEMR0011VBn40.NSManager)
			If Not objNode Is Nothing Then
				' An existing child object is reused and reloaded in place, so references callers
				' already hold stay attached to the new content.
				If (mvareInstance Is Nothing) Then
					mvareInstance = New xEMRInstance()
				End If
				mvareInstance.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				' A missing element clears the field, so a later GenerateXML drops that child.
				mvareInstance = Nothing
			End If
			
			objNode = .SelectSingleNode("EMR:Global", modxResponseEMR0011VBn40.NSManager)
			If Not objNode Is Nothing Then
				If (mvareGlobal Is Nothing) Then
					mvareGlobal = New xEMRGlobal()
				End If
				mvareGlobal.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareGlobal = Nothing
			End If
			
			objNode = .SelectSingleNode("EMR:Active", modxResponseEMR0011VBn40.NSManager)
			If Not objNode Is Nothing Then
				If (mvareActive Is Nothing) Then
					mvareActive = New xEMRActive()
				End If
				mvareActive.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareActive = Nothing
			End If
			
			objNode = .SelectSingleNode("EMR:RunMode", modxResponseEMR0011VBn40.NSManager)
			If Not objNode Is Nothing Then
				If (mvareRunMode Is Nothing) Then
					mvareRunMode = New xEMRRunMode()
				End If
				mvareRunMode.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareRunMode = Nothing
			End If
			
			objNode = .SelectSingleNode("EMR:ErrorStatus", modxResponseEMR0011VBn40.NSManager)
			If Not objNode Is Nothing Then
				If (mvareErrorStatus Is Nothing) Then
					mvareErrorStatus = New xEMRErrorStatus()
				End If
				mvareErrorStatus.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareErrorStatus = Nothing
			End If
			
			objNode = .SelectSingleNode("EMR:ErrorMessage", modxResponseEMR0011VBn40.NSManager)
			If Not objNode Is Nothing Then
				If (mvareErrorMessage Is Nothing) Then
					mvareErrorMessage = New xEMRErrorMessage()
				End If
				mvareErrorMessage.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareErrorMessage = Nothing
			End If
			
		End With
		
		objNodeList = Nothing
		objNode = Nothing
	End Sub
	
	''' <summary>
	''' Attribute accessors create the element if needed and read or write it directly, without
	''' GenerateXML. A Get on an absent attribute returns an empty string, since GetAttribute does.
	''' </summary>
	Public Property aID() As Object
		Set(Value As Object)
			Me.InitElement()
			mvarXMLElement.SetAttribute("ID", Value)
		End Set
		Get
			Me.InitElement()
			aID = mvarXMLElement.GetAttribute("ID")
		End Get
	End Property
	
	Public Property aClass() As Object
		Set(Value As Object)
			Me.InitElement()
			mvarXMLElement.SetAttribute("Class", Value)
		End Set
		Get
			Me.InitElement()
			aClass = mvarXMLElement.GetAttribute("Class")
		End Get
	End Property
	
	Public Property aAlias() As Object
		Set(Value As Object)
			Me.InitElement()
			mvarXMLElement.SetAttribute("Alias", Value)
		End Set
		Get
			Me.InitElement()
			aAlias = mvarXMLElement.GetAttribute("Alias")
		End Get
	End Property
	
	Public Property aKey() As Object
		Set(Value As Object)
			Me.InitElement()
			mvarXMLElement.SetAttribute("Key", Value)
		End Set
		Get
			Me.InitElement()
			aKey = mvarXMLElement.GetAttribute("Key")
		End Get
	End Property
	
	Public Property aKeyCase() As Object
		Set(Value As Object)
			Me.InitElement()
			' Only Title, Lower, Upper and Mixed pass without action. Any other value raises only
			' when the module's mvarSTValidations flag is on. With the flag off, for example,
			' Value "Proper" falls through and is written as KeyCase="Proper".
			Select Case Value
				Case "Title"
					'no-op
				Case "Lower"
					'no-op
				Case "Upper"
					'no-op
				Case "Mixed"
					'no-op
				Case Else
					If modxResponseEMR0011VBn40.mvarSTValidations Then
						' The error number is offset from vbObjectError, and the message names the
						' current element's local name.
						Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRAddUser.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + Me.mvarXMLElement.LocalName)
					End If
			End Select
			mvarXMLElement.SetAttribute("KeyCase", Value)
		End Set
		Get
			Me.InitElement()
			aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
		End Get
	End Property
	
	Public Property aType() As Object
		Set(Value As Object)
			Me.InitElement()
			mvarXMLElement.SetAttribute("Type", Value)
		End Set
		Get
			Me.InitElement()
			aType = mvarXMLElement.GetAttribute("Type")
		End Get
	End Property
	
	Public Property aSubtype() As Object
		Set(Value As Object)
			Me.InitElement()
			mvarXMLElement.SetAttribute("Subtype", Value)
		End Set
		Get
			Me.InitElement()
			aSubtype = mvarXMLElement.GetAttribute("Subtype")
		End Get
	End Property
	
	Public Property ahref() As Object
		Set(Value As Object)
			Me.InitElement()
			mvarXMLElement.SetAttribute("href", Value)
		End Set
		Get
			Me.InitElement()
			ahref = mvarXMLElement.GetAttribute("href")
		End Get
	End Property
	
	''' <summary>
	''' The getter creates an empty child when none exists, so just reading this property makes the
	''' next GenerateXML emit an Instance element. Setting Nothing removes it from later output.
	''' </summary>
	Public Property eInstance() As xEMRInstance
		Get
			'returns the object
			Me.InitElement()
			If (mvareInstance Is Nothing) Then
				mvareInstance = New xEMRInstance()
			End If
			eInstance = mvareInstance
		End Get
		Set(Value As xEMRInstance)
			Me.InitElement()
			mvareInstance = Value
		End Set
	End Property
	
	''' <summary>
	''' Same lazy creation as eInstance: reading it adds an empty Global element to the next
	''' generated XML.
	''' </summary>
	Public Property eGlobal() As xEMRGlobal
		Get
			'returns the object
			Me.InitElement()
			If (mvareGlobal Is Nothing) Then
				mvareGlobal = New xEMRGlobal()
			End If
			eGlobal = mvareGlobal
		End Get
		Set(Value As xEMRGlobal)
			Me.InitElement()
			mvareGlobal = Value
		End Set
	End Property
	
	Public Property eActive() As xEMRActive
		Get
			'returns the object
			Me.InitElement()
			If (mvareActive Is Nothing) Then
				mvareActive = New xEMRActive()
			End If
			eActive = mvareActive
		End Get
		Set(Value As xEMRActive)
			Me.InitElement()
			mvareActive = Value
		End Set
	End Property
	
	Public Property eRunMode() As xEMRRunMode
		Get
			'returns the object
			Me.InitElement()
			If (mvareRunMode Is Nothing) Then
				mvareRunMode = New xEMRRunMode()
			End If
			eRunMode = mvareRunMode
		End Get
		Set(Value As xEMRRunMode)
			Me.InitElement()
			mvareRunMode = Value
		End Set
	End Property
	
	Public Property eErrorStatus() As xEMRErrorStatus
		Get
			'returns the object
			Me.InitElement()
			If (mvareErrorStatus Is Nothing) Then
				mvareErrorStatus = New xEMRErrorStatus()
			End If
			eErrorStatus = mvareErrorStatus
		End Get
		Set(Value As xEMRErrorStatus)
			Me.InitElement()
			mvareErrorStatus = Value
		End Set
	End Property
	
	''' <summary>
	''' Assigned objects are held by reference, so changes made to them after the set still appear
	''' when xmlNode is next read.
	''' </summary>
	Public Property eErrorMessage() As xEMRErrorMessage
		Get
			'returns the object
			Me.InitElement()
			If (mvareErrorMessage Is Nothing) Then
				mvareErrorMessage = New xEMRErrorMessage()
			End If
			eErrorMessage = mvareErrorMessage
		End Get
		Set(Value As xEMRErrorMessage)
			Me.InitElement()
			mvareErrorMessage = Value
		End Set
	End Property
	
End Class
