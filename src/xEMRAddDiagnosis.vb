' Two classes each wrap one element of an EMR response schema, AddDiagnosis and UpdateDiagnosis,
' and each keeps a private XmlDocument. The root element of that document holds the attributes,
' and its child elements are built from nested wrapper objects. Data comes in through property
' setters, which write attributes onto the root and store wrapper references. It can also come in
' through LoadXMLNode, which imports a node and passes each recognised child element to a new or
' reused wrapper. Data goes out through xmlNode, which rebuilds every child element from the
' wrappers on each read, so child content lives only in the wrappers between reads.
Option Strict Off
Option Explicit On
Option Compare Binary

Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Xsl

''' <summary>
''' Its root element is named EMR:AddDiagnosis and may hold the child elements Instance, RunMode,
''' ErrorStatus and ErrorMessage, each backed by one wrapper field below.
''' </summary>
Public Class xEMRAddDiagnosis
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	''' <summary>
	''' Root element of mvarXMLDOM. It is Nothing until InitElement creates it or LoadNodes binds it
	''' to a loaded root, and every attribute accessor goes through this reference.
	''' </summary>
	Private mvarXMLElement As XmlElement
	''' <summary>
	''' Private document that owns the root and every node built for output; nodes from other
	''' documents are imported into it before being attached.
	''' </summary>
	Private mvarXMLDOM As XmlDocument
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer
	''' <summary>
	''' In these child wrappers, Nothing means the matching element is left out of generated XML.
	''' They are the only store for child content, because GenerateXML discards the child elements
	''' already in the DOM before rebuilding.
	''' </summary>
	Private mvareInstance As xEMRInstance
	Private mvareRunMode As xEMRRunMode
	Private mvareErrorStatus As xEMRErrorStatus
	Private mvareErrorMessage As xEMRErrorMessage
	
	''' <summary>
	''' GenerateXML reads this same property on each child wrapper to choose the namespace of the
	''' wrapper element it builds.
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
	''' Creates the root only once, named prefix:schema name, e.g. EMR:AddDiagnosis with the
	''' constructor's values, or the bare schema name when the prefix is empty. Because LoadNodes
	''' keeps mvarXMLElement pointed at any loaded root, the Nothing check skips creation whenever a
	''' root is already present.
	''' </summary>
	Private Sub InitElement()
		If mvarXMLElement Is Nothing Then
			If mvarNamespacePrefix = "" Then
				mvarXMLElement = CType(mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace), XmlElement)
			Else
				mvarXMLElement = CType(mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace), XmlElement)
			End If
			' Appending to the document itself makes this the document element, which is what
			' LoadXMLNode later finds and removes.
			mvarXMLDOM.AppendChild(mvarXMLElement)
		End If
	End Sub
	
	''' <summary>
	''' Each read rebuilds the child elements from the wrapper fields before returning the root.
	''' Callers get the live root, not a copy, and the next read replaces its child elements again.
	''' </summary>
	Public ReadOnly Property xmlNode() As XmlElement
		Get
			GenerateXML()
			xmlNode = mvarXMLElement
		End Get
	End Property
	
	''' <summary>
	''' Replaces all content: the old root is removed, a deep copy of objXMLNode is imported, and
	''' LoadNodes rebinds the fields to it, leaving the caller's node untouched. Any exception
	''' returns False instead of propagating. With Nothing, LoadNodes fails on the missing root, but
	''' mvarXMLElement is already cleared, so the next accessor builds a fresh empty root.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
		Try
			With mvarXMLDOM
				If (Not .DocumentElement Is Nothing) Then
					' A document holds one element root, so the old one has to go before the
					' imported node can be appended.
					.RemoveChild(.DocumentElement)
				End If
				If Not (objXMLNode Is Nothing) Then
					.AppendChild(.ImportNode(objXMLNode, True))
				End If
				Call LoadNodes()
			End With
			LoadXMLNode = True
		Catch e As Exception
			LoadXMLNode = False
		End Try
	End Function
	
	''' <summary>
	''' InitDOM runs first so the document exists before any accessor. The prefix and namespace set
	''' here take effect only when InitElement later creates the root.
	''' </summary>
	Public Sub New()
		
		Call InitDOM()
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "AddDiagnosis"
		
	End Sub
	
	Private Sub InitDOM()
		
		mvarXMLDOM = New XmlDocument
		
	End Sub
	
	Private Sub GenerateXML()
		Dim vNodeList As XmlNodeList
		Dim vNode As XmlNode
		Dim vNewNode As XmlNode
		Dim vAttributeNode As XmlAttribute
		
		Call InitElement()
		
		'Remove any child nodes (they'll all be regenerated...)
		vNodeList = mvarXMLElement.SelectNodes("./*")
		For Each vNode In vNodeList
			mvarXMLElement.RemoveChild(vNode)
		Next vNode
		
		vNodeList = Nothing

		' The wrapper element always takes the EMR prefix with the child's ClsNamespace. Reading
		' the child's xmlNode makes the child regenerate its own content first, and its child
		' nodes are deep-copied into this document, so later edits to the child appear only after
		' the next regeneration here.
		If (Not mvareInstance Is Nothing) Then
			vNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
			With vNewNode
				For Each vAttributeNode In mvareInstance.xmlNode.Attributes()
					.Attributes.SetNamedItem(vAttributeNode.Clone)
				Next
				For Each vNode In mvareInstance.xmlNode.ChildNodes()
					.AppendChild(mvarXMLDOM.ImportNode(vNode.CloneNode(True), True))
				Next
			End With
			vNewNode = Nothing
		End If
		If (Not mvareRunMode Is Nothing) Then
			vNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
			With vNewNode
				For Each vAttributeNode In mvareRunMode.xmlNode.Attributes()
					.Attributes.SetNamedItem(vAttributeNode.Clone)
				Next
				For Each vNode In mvareRunMode.xmlNode.ChildNodes()
					.AppendChild(mvarXMLDOM.ImportNode(vNode.CloneNode(True), True))
				Next
			End With
			vNewNode = Nothing
		End If
		If (Not mvareErrorStatus Is Nothing) Then
			vNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
			With vNewNode
				For Each vAttributeNode In mvareErrorStatus.xmlNode.Attributes()
					.Attributes.SetNamedItem(vAttributeNode.Clone)
				Next
				For Each vNode In mvareErrorStatus.xmlNode.ChildNodes()
					.AppendChild(mvarXMLDOM.ImportNode(vNode.CloneNode(True), True))
				Next
			End With
			vNewNode = Nothing
		End If
		If (Not mvareErrorMessage Is Nothing) Then
			vNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
			With vNewNode
				For Each vAttributeNode In mvareErrorMessage.xmlNode.Attributes()
					.Attributes.SetNamedItem(vAttributeNode.Clone)
				Next
				For Each vNode In mvareErrorMessage.xmlNode.ChildNodes()
					.AppendChild(mvarXMLDOM.ImportNode(vNode.CloneNode(True), True))
				Next
			End With
			vNewNode = Nothing
		End If
		vNode = Nothing
		vAttributeNode = Nothing
	End Sub
	
	''' <summary>
	''' Binds mvarXMLElement to the newly imported root so the attribute properties read loaded
	''' values, then fills each child wrapper. The EMR prefix in these queries is resolved through
	''' NSManager. Existing wrappers are reloaded in place rather than replaced, so a reference
	''' obtained earlier from eInstance sees the new values.
	''' </summary>
	Private Sub LoadNodes()
		Dim objElement As XmlElement
		Dim objNode As XmlNode
		Dim objNodeList As XmlNodeList
		
		'UPGRADE_NOTE: Object objElement may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.V90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		objElement = mvarXMLDOM.DocumentElement
		mvarXMLElement = objElement
		With objElement
			' Only the first matching child of each name is read. If it is absent, the current
			' wrapper is dropped, so no values from an earlier load or assignment carry over.
			objNode = .SelectSingleNode("EMR:Instance", NSManager)
			If objNode IsNot Nothing Then
				If mvareInstance Is Nothing Then
					mvareInstance = New xEMRInstance
				End If
				' The Boolean returned by the child's load is ignored. For example, if the root
				' has two EMR:Instance children, the second is lost on the next xmlNode read,
				' since GenerateXML emits one element per wrapper.
				Call mvareInstance.LoadXMLNode(objNode)
				'UPGRADE_NOTE: Object objNode may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.V90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
				objNode = Nothing
			Else
				mvareInstance = Nothing
			End If
			objNode = .SelectSingleNode("EMR:RunMode", NSManager)
			If objNode IsNot Nothing Then
				If mvareRunMode Is Nothing Then
					mvareRunMode = New xEMRRunMode
				End If
				Call mvareRunMode.LoadXMLNode(objNode)
				'UPGRADE_NOTE: Object objNode may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.V90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
				objNode = Nothing
			Else
				mvareRunMode = Nothing
			End If
			objNode = .SelectSingleNode("EMR:ErrorStatus", NSManager)
			If objNode IsNot Nothing Then
				If mvareErrorStatus Is Nothing Then
					mvareErrorStatus = New xEMRErrorStatus
				End If
				Call mvareErrorStatus.LoadXMLNode(objNode)
				'UPGRADE_NOTE: Object objNode may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.V90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
				objNode = Nothing
			Else
				mvareErrorStatus = Nothing
			End If
			objNode = .SelectSingleNode("EMR:ErrorMessage", NSManager)
			If objNode IsNot Nothing Then
				If mvareErrorMessage Is Nothing Then
					mvareErrorMessage = New xEMRErrorMessage
				End If
				Call mvareErrorMessage.LoadXMLNode(objNode)
				'UPGRADE_NOTE: Object objNode may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.V90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
				objNode = Nothing
			Else
				mvareErrorMessage = Nothing
			End If
		End With
		'UPGRADE_NOTE: Object objElement may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.V90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		objElement = Nothing
		'UPGRADE_NOTE: Object objNodeList may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.V90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		objNodeList = Nothing
		'UPGRADE_NOTE: Object objNode may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.V90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		objNode = Nothing
		
	End Sub
	
	''' <summary>
	''' Each attribute property calls InitElement first, so reading one before any load creates an
	''' empty root. GetAttribute returns an empty string for a missing attribute. Values are typed
	''' Object and, with Option Strict Off, are converted to String at run time when set.
	''' </summary>
	Public Property aID() As Object
		Get
			Call InitElement()
			aID = mvarXMLElement.GetAttribute("ID")
		End Get
		Set(ByVal Value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("ID", Value)
		End Set
	End Property
	
	Public Property aClass() As Object
		Get
			Call InitElement()
			aClass = mvarXMLElement.GetAttribute("Class")
		End Get
		Set(ByVal Value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Class", Value)
		End Set
	End Property
	
	Public Property aAlias() As Object
		Get
			Call InitElement()
			aAlias = mvarXMLElement.GetAttribute("Alias")
		End Get
		Set(ByVal Value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Alias", Value)
		End Set
	End Property
	
	Public Property aKey() As Object
		Get
			Call InitElement()
			aKey = mvarXMLElement.GetAttribute("Key")
		End Get
		Set(ByVal Value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Key", Value)
		End Set
	End Property
	
	Public Property aKeyCase() As Object
		Get
			Call InitElement()
			aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
		End Get
		Set(ByVal Value As Object)
			Call InitElement()
			' The empty Case branches accept the four listed values. Matching is case-sensitive
			' under Option Compare Binary, so e.g. upper falls to Case Else. A rejected value
			' raises only when mvarSTValidations is true, which also skips the store; otherwise it
			' is written anyway.
			Select Case Value
				Case "Title"
				Case "Lower"
				Case "Upper"
				Case "Mixed"
				Case Else
					If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRAddDiagnosis.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
			End Select
			mvarXMLElement.SetAttribute("KeyCase", Value)
		End Set
	End Property
	
	Public Property aType() As Object
		Get
			Call InitElement()
			aType = mvarXMLElement.GetAttribute("Type")
		End Get
		Set(ByVal Value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Type", Value)
		End Set
	End Property
	
	Public Property aSubtype() As Object
		Get
			Call InitElement()
			aSubtype = mvarXMLElement.GetAttribute("Subtype")
		End Get
		Set(ByVal Value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Subtype", Value)
		End Set
	End Property
	
	Public Property ahref() As Object
		Get
			Call InitElement()
			ahref = mvarXMLElement.GetAttribute("href")
		End Get
		Set(ByVal Value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("href", Value)
		End Set
	End Property
	
	''' <summary>
	''' The getter creates an empty wrapper when none exists, so merely reading eInstance makes the
	''' next xmlNode output contain an Instance element. The setter stores the reference itself, and
	''' setting Nothing removes the element from later output.
	''' </summary>
	Public Property eInstance() As xEMRInstance
		Get
			Call InitElement()
			If mvareInstance Is Nothing Then
				mvareInstance = New xEMRInstance
			End If
			eInstance = mvareInstance
		End Get
		Set(ByVal Value As xEMRInstance)
			Call InitElement()
			mvareInstance = Value
		End Set
	End Property
	
	''' <summary>
	''' Uses the same lazy creation as eInstance; setting Nothing drops RunMode from generated
	''' output.
	''' </summary>
	Public Property eRunMode() As xEMRRunMode
		Get
			Call InitElement()
			If mvareRunMode Is Nothing Then
				mvareRunMode = New xEMRRunMode
			End If
			eRunMode = mvareRunMode
		End Get
		Set(ByVal Value As xEMRRunMode)
			Call InitElement()
			mvareRunMode = Value
		End Set
	End Property
	
	''' <summary>
	''' Reading creates an empty ErrorStatus wrapper that will then be emitted; assign Nothing to
	''' omit it.
	''' </summary>
	Public Property eErrorStatus() As xEMRErrorStatus
		Get
			Call InitElement()
			If mvareErrorStatus Is Nothing Then
				mvareErrorStatus = New xEMRErrorStatus
			End If
			eErrorStatus = mvareErrorStatus
		End Get
		Set(ByVal Value As xEMRErrorStatus)
			Call InitElement()
			mvareErrorStatus = Value
		End Set
	End Property
	
	''' <summary>
	''' Reading creates an empty ErrorMessage wrapper that will then be emitted; assign Nothing to
	''' omit it.
	''' </summary>
	Public Property eErrorMessage() As xEMRErrorMessage
		Get
			Call InitElement()
			If mvareErrorMessage Is Nothing Then
				mvareErrorMessage = New xEMRErrorMessage
			End If
			eErrorMessage = mvareErrorMessage
		End Get
		Set(ByVal Value As xEMRErrorMessage)
			Call InitElement()
			mvareErrorMessage = Value
		End Set
	End Property
End Class
''' <summary>
''' Has the same structure as xEMRAddDiagnosis, with root EMR:UpdateDiagnosis and an extra
''' DiagnosisNew child wrapper that is loaded and emitted before the other four.
''' </summary>
Public Class xEMRUpdateDiagnosis
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	Private mvarXMLElement As XmlElement
	Private mvarXMLDOM As XmlDocument
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer
	''' <summary>
	''' Backs the DiagnosisNew child; as with the other wrappers, Nothing leaves it out of generated
	''' XML.
	''' </summary>
	Private mvareDiagnosisNew As xEMRDiagnosisNew
	Private mvareInstance As xEMRInstance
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
	
	Private Sub InitElement()
		If mvarXMLElement Is Nothing Then
			If mvarNamespacePrefix = "" Then
				mvarXMLElement = CType(mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace), XmlElement)
			Else
				mvarXMLElement = CType(mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace), XmlElement)
			End If
			mvarXMLDOM.AppendChild(mvarXMLElement)
		End If
	End Sub
	
	Public ReadOnly Property xmlNode() As XmlElement
		Get
			GenerateXML()
			xmlNode = mvarXMLElement
		End Get
	End Property
	
	''' <summary>
	''' Follows the same load contract as xEMRAddDiagnosis: the root is replaced by an imported deep
	''' copy, and any failure, including a Nothing argument, yields False.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
		
		Try
			With mvarXMLDOM
				If (Not .DocumentElement Is Nothing) Then
					.RemoveChild(.DocumentElement)
				End If
				If Not (objXMLNode Is Nothing) Then
					.AppendChild(.ImportNode(objXMLNode, True))
				End If
				Call LoadNodes()
			End With
			LoadXMLNode = True
		Catch e As Exception
			LoadXMLNode = False
		End Try
		
	End Function
	
	''' <summary>
	''' Shares its namespace with xEMRAddDiagnosis; only the schema name differs, giving the root
	''' EMR:UpdateDiagnosis.
	''' </summary>
	Public Sub New()
		
		Call InitDOM()
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "UpdateDiagnosis"
		
	End Sub
	
	Private Sub InitDOM()
		
		mvarXMLDOM = New XmlDocument
		
	End Sub
	
	''' <summary>
	''' Emission order is DiagnosisNew, Instance, RunMode, ErrorStatus, ErrorMessage, and reordering
	''' these blocks reorders the elements in the output. Root attributes survive because only
	''' element children are cleared.
	''' </summary>
	Private Sub GenerateXML()
		Dim vNodeList As XmlNodeList
		Dim vNode As XmlNode
		Dim vNewNode As XmlNode
		Dim vAttributeNode As XmlAttribute
		
		Call InitElement()
		
		'Remove any child nodes (they'll all be regenerated...)
		vNodeList = mvarXMLElement.SelectNodes("./*")
		For Each vNode In vNodeList
			mvarXMLElement.RemoveChild(vNode)
		Next vNode
		
		vNodeList = Nothing
		
		' The EMR:DiagnosisNew element is placed in the child's ClsNamespace and filled from the
		' child's freshly regenerated element.
		If (Not mvareDiagnosisNew Is Nothing) Then
			vNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:DiagnosisNew", mvareDiagnosisNew.ClsNamespace))
			With vNewNode
				For Each vAttributeNode In mvareDiagnosisNew.xmlNode.Attributes()
					.Attributes.SetNamedItem(vAttributeNode.Clone)
				Next
				For Each vNode In mvareDiagnosisNew.xmlNode.ChildNodes()
					.AppendChild(mvarXMLDOM.ImportNode(vNode.CloneNode(True), True))
				Next
			End With
			vNewNode = Nothing
		End If
		If (Not mvareInstance Is Nothing) Then
			vNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
			With vNewNode
				For Each vAttributeNode In mvareInstance.xmlNode.Attributes()
					.Attributes.SetNamedItem(vAttributeNode.Clone)
				Next
				For Each vNode In mvareInstance.xmlNode.ChildNodes()
					.AppendChild(mvarXMLDOM.ImportNode(vNode.CloneNode(True), True))
				Next
			End With
			vNewNode = Nothing
		End If
		If (Not mvareRunMode Is Nothing) Then
			vNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
			With vNewNode
				For Each vAttributeNode In mvareRunMode.xmlNode.Attributes()
					.Attributes.SetNamedItem(vAttributeNode.Clone)
				Next
				For Each vNode In mvareRunMode.xmlNode.ChildNodes()
					.AppendChild(mvarXMLDOM.ImportNode(vNode.CloneNode(True), True))
				Next
			End With
			vNewNode = Nothing
		End If
		If (Not mvareErrorStatus Is Nothing) Then
			vNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
			With vNewNode
				For Each vAttributeNode In mvareErrorStatus.xmlNode.Attributes()
					.Attributes.SetNamedItem(vAttributeNode.Clone)
				Next
				For Each vNode In mvareErrorStatus.xmlNode.ChildNodes()
					.AppendChild(mvarXMLDOM.ImportNode(vNode.CloneNode(True), True))
				Next
			End With
			vNewNode = Nothing
		End If
		If (Not mvareErrorMessage Is Nothing) Then
			vNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
			With vNewNode
				For Each vAttributeNode In mvareErrorMessage.xmlNode.Attributes()
					.Attributes.SetNamedItem(vAttributeNode.Clone)
				Next
				For Each vNode In mvareErrorMessage.xmlNode.ChildNodes()
					.AppendChild(mvarXMLDOM.ImportNode(vNode.CloneNode(True), True))
				Next
			End With
			vNewNode = Nothing
		End If
		vNode = Nothing
		vAttributeNode = Nothing
		
	End Sub
	
	''' <summary>
	''' Reads DiagnosisNew first, then the same four children as xEMRAddDiagnosis, reloading
	''' existing wrappers in place so that references held by callers stay valid.
	''' </summary>
	Private Sub LoadNodes()
		Dim objElement As XmlElement
		Dim objNode As XmlNode
		Dim objNodeList As XmlNodeList
		
		'UPGRADE_NOTE: Object objElement may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.V90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		objElement = mvarXMLDOM.DocumentElement
		mvarXMLElement = objElement
		With objElement
			' A missing DiagnosisNew drops the current wrapper, so no earlier values carry over.
			objNode = .SelectSingleNode("EMR:DiagnosisNew", NSManager)
			If objNode IsNot Nothing Then
				If mvareDiagnosisNew Is Nothing Then
					mvareDiagnosisNew = New xEMRDiagnosisNew
				End If
				' The child's load result is discarded, so even after a failed child load the
				' wrapper stays set and is emitted on the next xmlNode read.
				Call mvareDiagnosisNew.LoadXMLNode(objNode)
				'UPGRADE_NOTE: Object objNode may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.V90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
				objNode = Nothing
			Else
				mvareDiagnosisNew = Nothing
			End If
			objNode = .SelectSingleNode("EMR:Instance", NSManager)
			If objNode IsNot Nothing Then
				If mvareInstance Is Nothing Then
					mvareInstance = New xEMRInstance
				End If
				Call mvareInstance.LoadXMLNode(objNode)
				'UPGRADE_NOTE: Object objNode may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.V90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
				objNode = Nothing
			Else
				mvareInstance = Nothing
			End If
			objNode = .SelectSingleNode("EMR:RunMode", NSManager)
			If objNode IsNot Nothing Then
				If mvareRunMode Is Nothing Then
					mvareRunMode = New xEMRRunMode
				End If
				Call mvareRunMode.LoadXMLNode(objNode)
				'UPGRADE_NOTE: Object objNode may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.V90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
				objNode = Nothing
			Else
				mvareRunMode = Nothing
			End If
			objNode = .SelectSingleNode("EMR:ErrorStatus", NSManager)
			If objNode IsNot Nothing Then
				If mvareErrorStatus Is Nothing Then
					mvareErrorStatus = New xEMRErrorStatus
				End If
				Call mvareErrorStatus.LoadXMLNode(objNode)
				'UPGRADE_NOTE: Object objNode may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.V90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
				objNode = Nothing
			Else
				mvareErrorStatus = Nothing
			End If
			objNode = .SelectSingleNode("EMR:ErrorMessage", NSManager)
			If objNode IsNot Nothing Then
				If mvareErrorMessage Is Nothing Then
					mvareErrorMessage = New xEMRErrorMessage
				End If
				Call mvareErrorMessage.LoadXMLNode(objNode)
				'UPGRADE_NOTE: Object objNode may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.V90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
				objNode = Nothing
			Else
				mvareErrorMessage = Nothing
			End If
		End With
		'UPGRADE_NOTE: Object objElement may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.V90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		objElement = Nothing
		'UPGRADE_NOTE: Object objNodeList may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.V90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		objNodeList = Nothing
		'UPGRADE_NOTE: Object objNode may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.V90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		objNode = Nothing
		
	End Sub
	
	''' <summary>
	''' Attributes are written straight onto the root in the DOM, so they persist across xmlNode
	''' reads and are replaced only by the next LoadXMLNode.
	''' </summary>
	Public Property aID() As Object
		Get
			Call InitElement()
			aID = mvarXMLElement.GetAttribute("ID")
		End Get
		Set(ByVal Value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("ID", Value)
		End Set
	End Property
	
	Public Property aClass() As Object
		Get
			Call InitElement()
			aClass = mvarXMLElement.GetAttribute("Class")
		End Get
		Set(ByVal Value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Class", Value)
		End Set
	End Property
	
	Public Property aAlias() As Object
		Get
			Call InitElement()
			aAlias = mvarXMLElement.GetAttribute("Alias")
		End Get
		Set(ByVal Value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Alias", Value)
		End Set
	End Property
	
	Public Property aKey() As Object
		Get
			Call InitElement()
			aKey = mvarXMLElement.GetAttribute("Key")
		End Get
		Set(ByVal Value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Key", Value)
		End Set
	End Property
	
	Public Property aKeyCase() As Object
		Get
			Call InitElement()
			aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
		End Get
		Set(ByVal Value As Object)
			Call InitElement()
			' Title, Lower, Upper and Mixed are accepted by exact case. Any other value raises
			' only when mvarSTValidations is true; otherwise it is still stored.
			Select Case Value
				Case "Title"
				Case "Lower"
				Case "Upper"
				Case "Mixed"
				Case Else
					If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRUpdateDiagnosis.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
			End Select
			mvarXMLElement.SetAttribute("KeyCase", Value)
		End Set
	End Property
	
	Public Property aType() As Object
		Get
			Call InitElement()
			aType = mvarXMLElement.GetAttribute("Type")
		End Get
		Set(ByVal Value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Type", Value)
		End Set
	End Property
	
	Public Property aSubtype() As Object
		Get
			Call InitElement()
			aSubtype = mvarXMLElement.GetAttribute("Subtype")
		End Get
		Set(ByVal Value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Subtype", Value)
		End Set
	End Property
	
	Public Property ahref() As Object
		Get
			Call InitElement()
			ahref = mvarXMLElement.GetAttribute("href")
		End Get
		Set(ByVal Value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("href", Value)
		End Set
	End Property
	
	''' <summary>
	''' Reading creates an empty DiagnosisNew wrapper if absent, and that wrapper then appears in
	''' output; assign Nothing to omit it. The stored object is shared with the caller, not copied.
	''' </summary>
	Public Property eDiagnosisNew() As xEMRDiagnosisNew
		Get
			Call InitElement()
			If mvareDiagnosisNew Is Nothing Then
				mvareDiagnosisNew = New xEMRDiagnosisNew
			End If
			eDiagnosisNew = mvareDiagnosisNew
		End Get
		Set(ByVal Value As xEMRDiagnosisNew)
			Call InitElement()
			mvareDiagnosisNew = Value
		End Set
	End Property
	
	''' <summary>
	''' Reading creates an empty Instance wrapper if absent; the setter keeps the caller's
	''' reference, so later edits to it appear in the next xmlNode read.
	''' </summary>
	Public Property eInstance() As xEMRInstance
		Get
			Call InitElement()
			If mvareInstance Is Nothing Then
				mvareInstance = New xEMRInstance
			End If
			eInstance = mvareInstance
		End Get
		Set(ByVal Value As xEMRInstance)
			Call InitElement()
			mvareInstance = Value
		End Set
	End Property
	
	''' <summary>
	''' Uses the same lazy creation as eInstance; setting Nothing drops RunMode from generated
	''' output.
	''' </summary>
	Public Property eRunMode() As xEMRRunMode
		Get
			Call InitElement()
			If mvareRunMode Is Nothing Then
				mvareRunMode = New xEMRRunMode
			End If
			eRunMode = mvareRunMode
		End Get
		Set(ByVal Value As xEMRRunMode)
			Call InitElement()
			mvareRunMode = Value
		End Set
	End Property
	
	''' <summary>
	''' Reading creates an empty ErrorStatus wrapper that will then be emitted; assign Nothing to
	''' omit it.
	''' </summary>
	Public Property eErrorStatus() As xEMRErrorStatus
		Get
			Call InitElement()
			If mvareErrorStatus Is Nothing Then
				mvareErrorStatus = New xEMRErrorStatus
			End If
			eErrorStatus = mvareErrorStatus
		End Get
		Set(ByVal Value As xEMRErrorStatus)
			Call InitElement()
			mvareErrorStatus = Value
		End Set
	End Property
	
	''' <summary>
	''' Reading creates an empty ErrorMessage wrapper that will then be emitted; assign Nothing to
	''' omit it.
	''' </summary>
	Public Property eErrorMessage() As xEMRErrorMessage
		Get
			Call InitElement()
			If mvareErrorMessage Is Nothing Then
				mvareErrorMessage = New xEMRErrorMessage
			End If
			eErrorMessage = mvareErrorMessage
		End Get
		Set(ByVal Value As xEMRErrorMessage)
			Call InitElement()
			mvareErrorMessage = Value
		End Set
	End Property
End Class
