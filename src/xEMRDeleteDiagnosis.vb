' Wraps one XML element named DeleteDiagnosis, held as the root of a private XmlDocument, and
' exposes its attributes and five optional child elements as properties. Attribute properties read
' and write the root element directly, while each child element is mirrored by a wrapper object of
' its own type. LoadXMLNode copies an incoming node into the document, and LoadNodes rebuilds the
' wrappers from it. Reading xmlNode runs GenerateXML, which discards the element's children and
' rebuilds them from the wrappers. Changes made through the child wrappers therefore reach the XML
' only when xmlNode is next read.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports VB = Microsoft.VisualBasic
Public Class xEMRDeleteDiagnosis
	
	''' <summary>
	''' Prefix used when InitElement builds the root name; an empty prefix yields an unprefixed
	''' name.
	''' </summary>
	Dim mvarNamespacePrefix As String
	Dim mvarNamespace As String
	Dim mvarClsNamespace As String
	Dim mvarClsSchemaName As String
	''' <summary>
	''' Root element of mvarXMLDOM once InitElement creates it or LoadNodes picks it up; Nothing
	''' until then.
	''' </summary>
	Dim mvarXMLElement As System.Xml.XmlElement
	Dim mvarXMLDOM As System.Xml.XmlDocument
	Dim mvarIsEmpty As Boolean
	Dim iStatus As Integer
	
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
	''' Creates the root element on first use, so every property works on a fresh object. With
	''' prefix EMR the qualified name becomes EMR:DeleteDiagnosis. Appending it makes it the
	''' document's root, so this step runs only while no element is held.
	''' </summary>
	Private Sub InitElement()
		If (mvarXMLElement Is Nothing) Then
			If (mvarNamespacePrefix = "") Then
				mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
			Else
				mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
			End If
			mvarXMLDOM.AppendChild(mvarXMLElement)
		End If
		
	End Sub
	Public ReadOnly Property xmlNode() As System.Xml.XmlElement
		Get
			' Child elements are rebuilt on every read, so the returned element reflects the
			' wrapper objects at this moment. It is the live element of this class's document, not
			' a copy.
			GenerateXML()
			xmlNode = mvarXMLElement
		End Get
	End Property
	Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
		' On any exception the function returns False, and by then the previous root may already
		' have been removed, leaving the object partly reset.
		Try
			With mvarXMLDOM
				If (Not .DocumentElement Is Nothing) Then
					.RemoveChild(.DocumentElement)
				End If
				
				' A deep ImportNode copies the whole subtree into this document, so later edits
				' here do not touch the caller's node. When Nothing is passed, the document stays
				' empty. LoadNodes then has no root to search, throws, and the function returns
				' False.
				If (Not objXMLNode Is Nothing) Then .AppendChild(.ImportNode(objXMLNode, True))
				
				LoadNodes()
				
			End With
			' True means the node was imported and every wrapper was rebuilt without an exception.
			LoadXMLNode = True
		Catch e As Exception
			LoadXMLNode = False
		End Try
		
	End Function
	
	Public Sub New()
		InitDOM()
		
		' Prefix, name and namespace are set here, before any element exists, because InitElement
		' reads them lazily on first use.
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "DeleteDiagnosis"
		
	End Sub
	
	Private Sub InitDOM()
		mvarXMLDOM = New System.Xml.XmlDocument
		
	End Sub
	''' <summary>
	''' Wrappers for the optional child elements. Nothing means the child is left out of the
	''' generated XML.
	''' </summary>
	Private mvareDiagnosis As xEMRDiagnosis
	
	Private mvareInstance As xEMRInstance
	
	Private mvareRunMode As xEMRRunMode
	
	Private mvareErrorStatus As xEMRErrorStatus
	
	Private mvareErrorMessage As xEMRErrorMessage
	
	Private Sub GenerateXML()
		Dim objNode As XmlNode
		Dim objXMLNode As XmlNode
		Dim objAttribute As XmlAttribute
		
		InitElement()
		
		' Existing child elements are cleared first, so repeated reads of xmlNode do not duplicate
		' children. Attributes on the root are kept.
		For	Each objNode In mvarXMLElement.SelectNodes("./*")
			mvarXMLElement.RemoveChild(objNode)
		Next objNode
		
		' Each present wrapper becomes a child element in the fixed order Diagnosis, Instance,
		' RunMode, ErrorStatus, ErrorMessage, whatever order the children had when loaded. The
		' element name always carries the EMR prefix, with the namespace taken from the wrapper.
		If Not mvareDiagnosis Is Nothing Then
			With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Diagnosis", mvareDiagnosis.ClsNamespace))
				' Attributes are cloned and child nodes deep-imported from the wrapper's own
				' xmlNode, so the output holds copies rather than the wrapper's nodes.
				For Each objAttribute In mvareDiagnosis.xmlNode.Attributes
					.Attributes.SetNamedItem(objAttribute.Clone())
				Next objAttribute
				For Each objXMLNode In mvareDiagnosis.xmlNode.ChildNodes
					.AppendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
				Next objXMLNode
			End With
		End If
		
		If Not mvareInstance Is Nothing Then
			With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
				For Each objAttribute In mvareInstance.xmlNode.Attributes
					.Attributes.SetNamedItem(objAttribute.Clone())
				Next objAttribute
				For Each objXMLNode In mvareInstance.xmlNode.ChildNodes
					.AppendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
				Next objXMLNode
			End With
		End If
		
		If Not mvareRunMode Is Nothing Then
			With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
				For Each objAttribute In mvareRunMode.xmlNode.Attributes
					.Attributes.SetNamedItem(objAttribute.Clone())
				Next objAttribute
				For Each objXMLNode In mvareRunMode.xmlNode.ChildNodes
					.AppendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
				Next objXMLNode
			End With
		End If
		
		If Not mvareErrorStatus Is Nothing Then
			With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
				For Each objAttribute In mvareErrorStatus.xmlNode.Attributes
					.Attributes.SetNamedItem(objAttribute.Clone())
				Next objAttribute
				For Each objXMLNode In mvareErrorStatus.xmlNode.ChildNodes
					.AppendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
				Next objXMLNode
			End With
		End If
		
		If Not mvareErrorMessage Is Nothing Then
			With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
				For Each objAttribute In mvareErrorMessage.xmlNode.Attributes
					.Attributes.SetNamedItem(objAttribute.Clone())
				Next objAttribute
				For Each objXMLNode In mvareErrorMessage.xmlNode.ChildNodes
					.AppendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
				Next objXMLNode
			End With
		End If
		
        objXMLNode = Nothing
        objAttribute = Nothing
		
    End Sub
	
	''' <summary>
	''' Points mvarXMLElement at the newly loaded root. An existing wrapper is reloaded rather than
	''' replaced. A wrapper whose element is missing from the new XML is dropped.
	''' </summary>
	Private Sub LoadNodes()
		Dim objXMLNode As Xml.XmlNode
		Dim objXMLNodeList As Xml.XmlNodeList
		Dim objXMLElement As Xml.XmlElement
		
		' Holding the loaded root here means a later InitElement sees an element and creates
		' nothing new.
		mvarXMLElement = mvarXMLDOM.DocumentElement
		
		objXMLElement = mvarXMLElement
		With objXMLElement
			' Lookups use the EMR prefix resolved through NSManager and take only the first
			' matching direct child of each name. An existing wrapper is reused, so references
			' already handed out stay attached.
			objXMLNode = .SelectSingleNode("EMR:Diagnosis", NSManager)
			If Not objXMLNode Is Nothing Then
				If (mvareDiagnosis Is Nothing) Then mvareDiagnosis = New xEMRDiagnosis
				mvareDiagnosis.LoadXMLNode(objXMLNode)
				objXMLNode = Nothing
			Else
				mvareDiagnosis = Nothing
			End If
			objXMLNode = .SelectSingleNode("EMR:Instance", NSManager)
			If Not objXMLNode Is Nothing Then
				If (mvareInstance Is Nothing) Then mvareInstance = New xEMRInstance
				mvareInstance.LoadXMLNode(objXMLNode)
				objXMLNode = Nothing
			Else
				mvareInstance = Nothing
			End If
			objXMLNode = .SelectSingleNode("EMR:RunMode", NSManager)
			If Not objXMLNode Is Nothing Then
				If (mvareRunMode Is Nothing) Then mvareRunMode = New xEMRRunMode
				mvareRunMode.LoadXMLNode(objXMLNode)
				objXMLNode = Nothing
			Else
				mvareRunMode = Nothing
			End If
			objXMLNode = .SelectSingleNode("EMR:ErrorStatus", NSManager)
			If Not objXMLNode Is Nothing Then
				If (mvareErrorStatus Is Nothing) Then mvareErrorStatus = New xEMRErrorStatus
				mvareErrorStatus.LoadXMLNode(objXMLNode)
				objXMLNode = Nothing
			Else
				mvareErrorStatus = Nothing
			End If
			objXMLNode = .SelectSingleNode("EMR:ErrorMessage", NSManager)
			If Not objXMLNode Is Nothing Then
				If (mvareErrorMessage Is Nothing) Then mvareErrorMessage = New xEMRErrorMessage
				mvareErrorMessage.LoadXMLNode(objXMLNode)
				objXMLNode = Nothing
			Else
				mvareErrorMessage = Nothing
			End If
		End With
		objXMLElement = Nothing
		objXMLNodeList = Nothing
		objXMLNode = Nothing
		
	End Sub
	
	''' <summary>
	''' Attribute properties act directly on the root element. Reading an absent attribute returns
	''' an empty string, as GetAttribute does, and CStr in the setter turns Nothing into an empty
	''' string.
	''' </summary>
	Public Property aID() As Object
		Get
			InitElement()
			aID = mvarXMLElement.GetAttribute("ID")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("ID", CStr(Value))
		End Set
	End Property
	
	
	Public Property aClass() As Object
		Get
			InitElement()
			aClass = mvarXMLElement.GetAttribute("Class")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Class", CStr(Value))
		End Set
	End Property
	
	
	Public Property aAlias() As Object
		Get
			InitElement()
			aAlias = mvarXMLElement.GetAttribute("Alias")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Alias", CStr(Value))
		End Set
	End Property
	
	
	Public Property aKey() As Object
		Get
			InitElement()
			aKey = mvarXMLElement.GetAttribute("Key")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Key", CStr(Value))
		End Set
	End Property
	
	
	Public Property aKeyCase() As Object
		Get
			InitElement()
			aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			' Only Title, Lower, Upper and Mixed pass silently. For example, Mixed is written with
			' no error. Any other value raises an error when mvarSTValidations is set and is
			' otherwise written unchanged.
			Select	Case Value
				Case "Title", "Lower", "Upper", "Mixed"
				Case Else
					If mvarSTValidations Then _
							Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRDeleteDiagnosis.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
			End Select
			
			mvarXMLElement.SetAttribute("KeyCase", CStr(Value))
		End Set
	End Property
	
	
	Public Property aType() As Object
		Get
			InitElement()
			aType = mvarXMLElement.GetAttribute("Type")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Type", CStr(Value))
		End Set
	End Property
	
	
	Public Property aSubtype() As Object
		Get
			InitElement()
			aSubtype = mvarXMLElement.GetAttribute("Subtype")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Subtype", CStr(Value))
		End Set
	End Property
	
	
	Public Property ahref() As Object
		Get
			InitElement()
			ahref = mvarXMLElement.GetAttribute("href")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("href", CStr(Value))
		End Set
	End Property
	
	
	''' <summary>
	''' Reading a child property creates an empty wrapper when none exists, so even a read makes
	''' that child appear in the next generated XML. Setting Nothing removes the child from the
	''' output.
	''' </summary>
	Public Property eDiagnosis() As xEMRDiagnosis
		Get
			InitElement()
			If (mvareDiagnosis Is Nothing) Then mvareDiagnosis = New xEMRDiagnosis
			eDiagnosis = mvareDiagnosis
		End Get
		Set(ByVal Value As xEMRDiagnosis)
			InitElement()
			mvareDiagnosis = Value
		End Set
	End Property
	
	Public Property eInstance() As xEMRInstance
		Get
			InitElement()
			If (mvareInstance Is Nothing) Then mvareInstance = New xEMRInstance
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
			If (mvareRunMode Is Nothing) Then mvareRunMode = New xEMRRunMode
			eRunMode = mvareRunMode
		End Get
		Set(ByVal Value As xEMRRunMode)
			InitElement()
			mvareRunMode = Value
		End Set
	End Property
	
	Public Property eErrorStatus() As xEMRErrorStatus
		Get
			InitElement()
			If (mvareErrorStatus Is Nothing) Then mvareErrorStatus = New xEMRErrorStatus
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
			If (mvareErrorMessage Is Nothing) Then mvareErrorMessage = New xEMRErrorMessage
			eErrorMessage = mvareErrorMessage
		End Get
		Set(ByVal Value As xEMRErrorMessage)
			InitElement()
			mvareErrorMessage = Value
		End Set
	End Property
End Class
