' Wraps one XML element, held in a private XmlDocument, and keeps nine optional child objects that
' map to prefixed child elements. LoadXMLNode copies an outside node in as the document element,
' and LoadNodes then builds or refreshes each child object from its matching element. Reading
' xmlNode runs GenerateXML, which throws away the root's element children and rebuilds them from
' the current child objects. Attribute properties read and write the root element directly. Child
' objects only reach the XML on the next xmlNode read.
Option Strict Off
Option Explicit On

Imports System.Xml
Public Class xEMRGetDocumentType
	
	''' <summary>
	''' Used only by InitElement to qualify the root name; with the "EMR" set in New the root is
	''' created as "EMR:GetDocumentType", and an empty prefix gives an unqualified
	''' "GetDocumentType".
	''' </summary>
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	
	''' <summary>
	''' Namespace URI of the root element, exposed through ClsNamespace so that a parent can create
	''' its wrapper element in this namespace, just as GenerateXML does for each child here.
	''' </summary>
	Private mvarClsNamespace As String
	''' <summary>
	''' Local name of the root element, joined to the prefix in InitElement.
	''' </summary>
	Private mvarClsSchemaName As String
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
	''' Creates the root element on demand and makes it the document element; every attribute and
	''' child accessor calls this first so mvarXMLElement is never Nothing when used. After a
	''' successful LoadXMLNode the field already holds the loaded element, so nothing new is
	''' created.
	''' </summary>
	Private Sub InitElement()
		If mvarXMLElement Is Nothing Then
			
			'Instantiate the node if it doesn't already exist
			If mvarNamespacePrefix = "" Then
				mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
			Else
				mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
			End If
			
			mvarXMLDOM.AppendChild(mvarXMLElement)
		End If
	End Sub
	
	''' <summary>
	''' The root element: either created by InitElement or set to the loaded document element by
	''' LoadNodes; all attribute values live on it, not in fields.
	''' </summary>
	Private mvarXMLElement As XmlElement
	''' <summary>
	''' Owns every node this class builds; child content is imported into it so that it can be
	''' appended under the root.
	''' </summary>
	Private mvarXMLDOM As XmlDocument
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer
	
	''' <summary>
	''' Rebuilds the children on every read, so the element returned always reflects the current
	''' child objects; child nodes taken from an earlier read are removed from the root by the
	''' rebuild.
	''' </summary>
	Public ReadOnly Property xmlNode() As XmlElement
		Get
			GenerateXML()
			xmlNode = mvarXMLElement
		End Get
	End Property
	
	
	''' <summary>
	''' Deep-imports the given node, so later edits here do not touch the caller's node. On any
	''' exception it returns False, and by then the old document element may already be gone,
	''' leaving the object partly reset.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
		Try
			With mvarXMLDOM
				'Remove any existing document element
				If Not .DocumentElement Is Nothing Then
					' XmlDocument allows only one document element, so the old one must go before
					' the new one is appended.
					.RemoveChild(.DocumentElement)
				End If
				
				'Append passed node as document element
				If Not objXMLNode Is Nothing Then .AppendChild(.ImportNode(objXMLNode, True))
				
				' If objXMLNode was Nothing, the document is now empty, mvarXMLElement becomes
				' Nothing inside LoadNodes and the child lookup throws, so the call returns False;
				' the next accessor then creates a fresh root through InitElement.
				LoadNodes()
			End With
			
			LoadXMLNode = True
		Catch e As Exception
			LoadXMLNode = False
		End Try
		
	End Function
	
	''' <summary>
	''' The root element is not created here; it appears on the first accessor call, or comes from
	''' LoadXMLNode.
	''' </summary>
	Public Sub New()
		
		MyBase.New()
		InitDOM()
		mvarNamespacePrefix = "EMR"
		
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "GetDocumentType"
	End Sub
	
	Private Sub InitDOM()
		mvarXMLDOM = New XmlDocument
	End Sub
	
	''' <summary>
	''' Output order is fixed by the order of the blocks below (DocumentType, Instance, CreatedDate,
	''' CreatedBy, UpdatedDate, UpdatedBy, RunMode, ErrorStatus, ErrorMessage), whatever order a
	''' loaded node had. Children that are Nothing produce no element.
	''' </summary>
	Private Sub GenerateXML()
		Dim objXMLNodes As XmlNodeList
		Dim objXMLNode As XmlNode
		Dim objXMLAttribute As XmlAttribute
		
		'Initialize root node
		InitElement()
		
		'Erase all Child nodes
		objXMLNodes = mvarXMLElement.SelectNodes("./*")
		For Each objXMLNode In objXMLNodes
			mvarXMLElement.RemoveChild(objXMLNode)
		Next 
		objXMLNodes = Nothing
		
		'NOTE: We use CloneNode() here to ensure the
		'the child class structure is always in sync
		'with it's node in the parent class' DOM. This ensures
		'changes in child objects are reflected automatically
		'in the parent XMLNode property - i.e. no need to
		'call child GenerateXML() functions unless you want
		'to force GenerateXML() to fire on child objects
		If Not mvareDocumentType Is Nothing Then
			' The wrapper is always named with the literal "EMR:" prefix, not mvarNamespacePrefix,
			' in the child's own namespace. The child's root attributes are copied onto it and the
			' child's content is deep-copied beneath it, so the child's own root name is replaced
			' by the wrapper's.
			With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:DocumentType", mvareDocumentType.ClsNamespace))
				For	Each objXMLAttribute In mvareDocumentType.xmlNode.Attributes()
					.Attributes.SetNamedItem(objXMLAttribute.Clone)
				Next
				For	Each objXMLNode In mvareDocumentType.xmlNode.ChildNodes
					.AppendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
				Next
			End With
		End If
		
		' Same copy pattern as above; each child's xmlNode is read once for its attributes and
		' again for its child nodes.
		If Not mvareInstance Is Nothing Then
			With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
				For	Each objXMLAttribute In mvareInstance.xmlNode.Attributes()
					.Attributes.SetNamedItem(objXMLAttribute.Clone)
				Next
				For	Each objXMLNode In mvareInstance.xmlNode.ChildNodes
					.AppendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
				Next
			End With
		End If
		
		If Not mvareCreatedDate Is Nothing Then
			With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:CreatedDate", mvareCreatedDate.ClsNamespace))
				For	Each objXMLAttribute In mvareCreatedDate.xmlNode.Attributes()
					.Attributes.SetNamedItem(objXMLAttribute.Clone)
				Next
				For	Each objXMLNode In mvareCreatedDate.xmlNode.ChildNodes
					.AppendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
				Next
			End With
		End If
		
		If Not mvareCreatedBy Is Nothing Then
			With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:CreatedBy", mvareCreatedBy.ClsNamespace))
				For	Each objXMLAttribute In mvareCreatedBy.xmlNode.Attributes()
					.Attributes.SetNamedItem(objXMLAttribute.Clone)
				Next
				For	Each objXMLNode In mvareCreatedBy.xmlNode.ChildNodes
					.AppendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
				Next
			End With
		End If
		
		If Not mvareUpdatedDate Is Nothing Then
			With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:UpdatedDate", mvareUpdatedDate.ClsNamespace))
				For	Each objXMLAttribute In mvareUpdatedDate.xmlNode.Attributes()
					.Attributes.SetNamedItem(objXMLAttribute.Clone)
				Next
				For	Each objXMLNode In mvareUpdatedDate.xmlNode.ChildNodes
					.AppendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
				Next
			End With
		End If
		
		If Not mvareUpdatedBy Is Nothing Then
			With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:UpdatedBy", mvareUpdatedBy.ClsNamespace))
				For	Each objXMLAttribute In mvareUpdatedBy.xmlNode.Attributes()
					.Attributes.SetNamedItem(objXMLAttribute.Clone)
				Next
				For	Each objXMLNode In mvareUpdatedBy.xmlNode.ChildNodes
					.AppendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
				Next
			End With
		End If
		
		If Not mvareRunMode Is Nothing Then
			With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
				For	Each objXMLAttribute In mvareRunMode.xmlNode.Attributes()
					.Attributes.SetNamedItem(objXMLAttribute.Clone)
				Next
				For	Each objXMLNode In mvareRunMode.xmlNode.ChildNodes
					.AppendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
				Next
			End With
		End If
		
		' ErrorStatus and ErrorMessage come last, after RunMode, in every generated element.
		If Not mvareErrorStatus Is Nothing Then
			With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
				For	Each objXMLAttribute In mvareErrorStatus.xmlNode.Attributes()
					.Attributes.SetNamedItem(objXMLAttribute.Clone)
				Next
				For	Each objXMLNode In mvareErrorStatus.xmlNode.ChildNodes
					.AppendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
				Next
			End With
		End If
		
		If Not mvareErrorMessage Is Nothing Then
			With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
				For	Each objXMLAttribute In mvareErrorMessage.xmlNode.Attributes()
					.Attributes.SetNamedItem(objXMLAttribute.Clone)
				Next
				For	Each objXMLNode In mvareErrorMessage.xmlNode.ChildNodes
					.AppendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
				Next
			End With
		End If
		
		
		
		objXMLNode = Nothing
		objXMLAttribute = Nothing
	End Sub
	
	''' <summary>
	''' Binds mvarXMLElement to the loaded document element, then looks up each known child by its
	''' prefixed name through NSManager. SelectSingleNode takes only the first match, so a second
	''' element with the same name is ignored.
	''' </summary>
	Private Sub LoadNodes()
		Dim objXMLNode As XmlNode
		Dim objXMLNodes As XmlNodeList
		
		'Initialize root node
		mvarXMLElement = mvarXMLDOM.DocumentElement
		
		With mvarXMLElement
			
			
			' Searches only direct children of the root; an element nested deeper does not count
			' as present.
			objXMLNode = .SelectSingleNode("EMR:DocumentType", NSManager)
			If Not objXMLNode Is Nothing Then
				' An existing child object is reused, not replaced. When an element is missing
				' from the loaded node, the object from earlier state is dropped and not written
				' again on the next generation.
				If mvareDocumentType Is Nothing Then
					mvareDocumentType = New xEMRDocumentType
				End If
				
				mvareDocumentType.LoadXMLNode(objXMLNode)
				
				objXMLNode = Nothing
			Else
				mvareDocumentType = Nothing
			End If
			objXMLNode = .SelectSingleNode("EMR:Instance", NSManager)
			If Not objXMLNode Is Nothing Then
				If mvareInstance Is Nothing Then
					mvareInstance = New xEMRInstance
				End If
				
				mvareInstance.LoadXMLNode(objXMLNode)
				
				objXMLNode = Nothing
			Else
				mvareInstance = Nothing
			End If
			objXMLNode = .SelectSingleNode("EMR:CreatedDate", NSManager)
			If Not objXMLNode Is Nothing Then
				If mvareCreatedDate Is Nothing Then
					mvareCreatedDate = New xEMRCreatedDate
				End If
				
				mvareCreatedDate.LoadXMLNode(objXMLNode)
				
				objXMLNode = Nothing
			Else
				mvareCreatedDate = Nothing
			End If
			objXMLNode = .SelectSingleNode("EMR:CreatedBy", NSManager)
			If Not objXMLNode Is Nothing Then
				If mvareCreatedBy Is Nothing Then
					mvareCreatedBy = New xEMRCreatedBy
				End If
				
				mvareCreatedBy.LoadXMLNode(objXMLNode)
				
				objXMLNode = Nothing
			Else
				mvareCreatedBy = Nothing
			End If
			objXMLNode = .SelectSingleNode("EMR:UpdatedDate", NSManager)
			If Not objXMLNode Is Nothing Then
				If mvareUpdatedDate Is Nothing Then
					mvareUpdatedDate = New xEMRUpdatedDate
				End If
				
				mvareUpdatedDate.LoadXMLNode(objXMLNode)
				
				objXMLNode = Nothing
			Else
				mvareUpdatedDate = Nothing
			End If
			objXMLNode = .SelectSingleNode("EMR:UpdatedBy", NSManager)
			If Not objXMLNode Is Nothing Then
				If mvareUpdatedBy Is Nothing Then
					mvareUpdatedBy = New xEMRUpdatedBy
				End If
				
				mvareUpdatedBy.LoadXMLNode(objXMLNode)
				
				objXMLNode = Nothing
			Else
				mvareUpdatedBy = Nothing
			End If
			objXMLNode = .SelectSingleNode("EMR:RunMode", NSManager)
			If Not objXMLNode Is Nothing Then
				If mvareRunMode Is Nothing Then
					mvareRunMode = New xEMRRunMode
				End If
				
				mvareRunMode.LoadXMLNode(objXMLNode)
				
				objXMLNode = Nothing
			Else
				mvareRunMode = Nothing
			End If
			objXMLNode = .SelectSingleNode("EMR:ErrorStatus", NSManager)
			If Not objXMLNode Is Nothing Then
				If mvareErrorStatus Is Nothing Then
					mvareErrorStatus = New xEMRErrorStatus
				End If
				
				mvareErrorStatus.LoadXMLNode(objXMLNode)
				
				objXMLNode = Nothing
			Else
				mvareErrorStatus = Nothing
			End If
			' Last child lookup; any element under the root that matches none of the nine names is
			' kept in the DOM until the next GenerateXML removes it.
			objXMLNode = .SelectSingleNode("EMR:ErrorMessage", NSManager)
			If Not objXMLNode Is Nothing Then
				If mvareErrorMessage Is Nothing Then
					mvareErrorMessage = New xEMRErrorMessage
				End If
				
				mvareErrorMessage.LoadXMLNode(objXMLNode)
				
				objXMLNode = Nothing
			Else
				mvareErrorMessage = Nothing
			End If
			
			
		End With
		
		objXMLNodes = Nothing
		objXMLNode = Nothing
	End Sub
	
	'**** Attribute Management ************************************
	Public Property aID() As Object
		Get 
			' GetAttribute returns an empty string, not Nothing, when the attribute is absent, so
			' an unset ID reads as "".
			InitElement()
			aID = mvarXMLElement.GetAttribute("ID")
			
			
		End Get
		Set(ByVal Value As Object)
			InitElement()
			
			' With Option Strict Off, the Object value is converted to a String at run time for
			' SetAttribute; the same holds for every attribute setter below.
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
			' Only "Title", "Lower", "Upper" and "Mixed" pass silently; the empty Case branches
			' just fall through to the write below. For example, "Upper" is stored as given, while
			' "Camel" raises an error when mvarSTValidations is on and is stored anyway when it is
			' off.
			Select Case Value
				Case "Title"
				Case "Lower"
				Case "Upper"
				Case "Mixed"
				Case Else
					' The raised message names this element's local name, e.g. "GetDocumentType",
					' taken from the live root element.
					If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGetDocumentType.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
			End Select
			
			' Reached for valid values and, when validations are off, for invalid ones too.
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
			' Like the other attribute getters, this reads the root directly, so a value set
			' before LoadXMLNode is lost when the loaded node replaces the root.
			ahref = mvarXMLElement.GetAttribute("href")
			
			
		End Get
		Set(ByVal Value As Object)
			InitElement()
			
			mvarXMLElement.SetAttribute("href", Value)
			
		End Set
	End Property
	
	
	'**** Child Management ***************************************
	Private mvareDocumentType As xEMRDocumentType
	Public Property eDocumentType() As xEMRDocumentType
		Get
			InitElement()
			' Reading this property creates an empty child when none exists, so a mere read makes
			' an EMR:DocumentType element appear on the next xmlNode call.
			If mvareDocumentType Is Nothing Then
				mvareDocumentType = New xEMRDocumentType
			End If
			eDocumentType = mvareDocumentType
		End Get
		Set(ByVal Value As xEMRDocumentType)
			InitElement()
			' Stores the caller's object itself, so later changes to it show up on the next
			' xmlNode read; assigning Nothing drops the element from the next generation.
			mvareDocumentType = Value
		End Set
	End Property
	
	
	
	
	Private mvareInstance As xEMRInstance
	Public Property eInstance() As xEMRInstance
		Get
			InitElement()
			' Same create-on-read rule as eDocumentType, producing an EMR:Instance element.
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
	
	
	
	
	Private mvareCreatedDate As xEMRCreatedDate
	Public Property eCreatedDate() As xEMRCreatedDate
		Get
			InitElement()
			If mvareCreatedDate Is Nothing Then
				mvareCreatedDate = New xEMRCreatedDate
			End If
			eCreatedDate = mvareCreatedDate
		End Get
		Set(ByVal Value As xEMRCreatedDate)
			InitElement()
			mvareCreatedDate = Value
		End Set
	End Property
	
	
	
	
	Private mvareCreatedBy As xEMRCreatedBy
	Public Property eCreatedBy() As xEMRCreatedBy
		Get
			InitElement()
			If mvareCreatedBy Is Nothing Then
				mvareCreatedBy = New xEMRCreatedBy
			End If
			eCreatedBy = mvareCreatedBy
		End Get
		Set(ByVal Value As xEMRCreatedBy)
			InitElement()
			mvareCreatedBy = Value
		End Set
	End Property
	
	
	
	
	Private mvareUpdatedDate As xEMRUpdatedDate
	Public Property eUpdatedDate() As xEMRUpdatedDate
		Get
			InitElement()
			' Same create-on-read rule; an unfilled UpdatedDate object still yields an element,
			' with whatever its own xmlNode supplies.
			If mvareUpdatedDate Is Nothing Then
				mvareUpdatedDate = New xEMRUpdatedDate
			End If
			eUpdatedDate = mvareUpdatedDate
		End Get
		Set(ByVal Value As xEMRUpdatedDate)
			InitElement()
			mvareUpdatedDate = Value
		End Set
	End Property
	
	
	
	
	Private mvareUpdatedBy As xEMRUpdatedBy
	Public Property eUpdatedBy() As xEMRUpdatedBy
		Get
			InitElement()
			If mvareUpdatedBy Is Nothing Then
				mvareUpdatedBy = New xEMRUpdatedBy
			End If
			eUpdatedBy = mvareUpdatedBy
		End Get
		Set(ByVal Value As xEMRUpdatedBy)
			InitElement()
			mvareUpdatedBy = Value
		End Set
	End Property
	
	
	
	
	Private mvareRunMode As xEMRRunMode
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
	
	
	
	
	Private mvareErrorStatus As xEMRErrorStatus
	Public Property eErrorStatus() As xEMRErrorStatus
		Get
			InitElement()
			' Same create-on-read rule as the other children.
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
	
	
	
	
	Private mvareErrorMessage As xEMRErrorMessage
	Public Property eErrorMessage() As xEMRErrorMessage
		Get
			InitElement()
			' Last child accessor; like the others, it changes the XML only when GenerateXML next
			' runs, not at the moment of the read.
			If mvareErrorMessage Is Nothing Then
				mvareErrorMessage = New xEMRErrorMessage
			End If
			eErrorMessage = mvareErrorMessage
		End Get
		Set(ByVal Value As xEMRErrorMessage)
			InitElement()
			' Replaces any object that LoadNodes had built from the loaded ErrorMessage element.
			mvareErrorMessage = Value
		End Set
	End Property
	
	
	
	
End Class
