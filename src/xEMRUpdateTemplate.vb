' Wraps one UpdateTemplate XML element in a private XmlDocument. Its attributes are exposed as
' string-valued properties and its seven optional child parts as wrapper objects. Loading goes
' through LoadXMLNode to LoadNodes, which imports the given node as the document root and hands
' each matching child to its part object's own LoadXMLNode. Writing goes the other way: reading
' xmlNode runs GenerateXML, which drops the root's element children and rebuilds them from
' whichever parts are set. Attributes sit directly on the root element, so they survive that
' rebuild, while child content is only as current as the part objects.
Imports System.Xml
Public Class xEMRUpdateTemplate
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	''' <summary>
	''' Root element. It is Nothing until InitElement or LoadNodes sets it, and every attribute
	''' property reads and writes it directly.
	''' </summary>
	Private mvarXMLElement As XmlElement
	Private mvarXMLDOM As XmlDocument
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer
	''' <summary>
	''' The seven part fields share one rule: Nothing means the part is absent and GenerateXML
	''' writes no element for it. They are filled by LoadNodes or by the e* properties.
	''' </summary>
	Private mvareNameNew As xEMRNameNew
	Private mvareProcedureNew As xEMRProcedureNew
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
	''' <summary>
	''' Creates the root at most once, so any property can be used before a load. With the
	''' constructor's prefix the name is "EMR:UpdateTemplate" in ClsNamespace, and an empty prefix
	''' gives an unprefixed name. Appending to the document works only while it has no root, so
	''' LoadNodes keeps mvarXMLElement pointing at the current root and this branch is not taken
	''' again.
	''' </summary>
	Private Sub InitElement()
		If mvarXMLElement Is Nothing Then
               If mvarNamespacePrefix = "" Then
                   mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
               Else
                   mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
               End If
			mvarXMLDOM.AppendChild(mvarXMLElement)
		End If
	End Sub
	
	''' <summary>
	''' Every read rebuilds the children, so the element reflects the part objects at that moment.
	''' The same element instance, owned by this object's document, is returned each time, so
	''' inserting it into another document needs ImportNode.
	''' </summary>
	Public ReadOnly Property xmlNode() As XmlElement
		Get
			GenerateXML()
			xmlNode = mvarXMLElement
		End Get
	End Property

	
	''' <summary>
	''' Any previous root is removed first because an XmlDocument holds only one document element.
	''' The deep import copies the node, so later edits to the caller's node do not reach this
	''' object. Any exception gives False. For example, passing Nothing leaves the document empty,
	''' LoadNodes then has no root to search, and the call returns False.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
		Try
			With mvarXMLDOM
				If Not (.DocumentElement Is Nothing) Then
					.RemoveChild(.DocumentElement)
				End If
				If Not (objXMLNode Is Nothing) Then
					.AppendChild(mvarXMLDOM.ImportNode(objXMLNode, True))
				End If
				LoadNodes()
			End With
			LoadXMLNode = True
		Catch objException As Exception
			LoadXMLNode = False
		End Try
	End Function
	
       ''' <summary>
       ''' Prefix and namespaces are only stored here. The root element is not created until the
       ''' first property access runs InitElement.
       ''' </summary>
       Public Sub New()
           MyBase.New()
           InitDOM()
           mvarNamespacePrefix = "EMR"
           mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
           mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
           mvarClsSchemaName = "UpdateTemplate"
       End Sub
	
	Private Sub InitDOM()
		mvarXMLDOM = New XmlDocument
	End Sub
	
	''' <summary>
	''' Rebuilds the root's children from the part objects, and works in place on the existing root.
	''' </summary>
	Private Sub GenerateXML()
		Dim oElement As XmlNode
		Dim objNodes As XmlNodeList
		Dim objNode As XmlNode
		Dim objAttribute As XmlAttribute
		Dim objNodeClone As XmlNode
		InitElement()
		
		''remove all child nodes
		objNodes = mvarXMLElement.SelectNodes("./*")
		For	 Each objNode In objNodes	
			mvarXMLElement.RemoveChild(objNode)
		Next objNode
		objNodes = Nothing
		''create children
		If Not (mvareNameNew Is Nothing) Then
               oElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:NameNew", mvareNameNew.ClsNamespace))
			'' add attributes
			For	 Each objAttribute In mvareNameNew.xmlNode.Attributes
                   Call oElement.Attributes.SetNamedItem(objAttribute.Clone())
			Next
			'' add children
			For	 Each objNodeClone In mvareNameNew.xmlNode.ChildNodes
                   ' ImportNode brings a copy into this document, so the part's own document is
                   ' left untouched.
                   Call oElement.AppendChild(mvarXMLDOM.ImportNode(objNodeClone.CloneNode(True), True))
			Next
			oElement = Nothing
		End If
		If Not (mvareProcedureNew Is Nothing) Then
               oElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ProcedureNew", mvareProcedureNew.ClsNamespace))
			'' add attributes
			For	 Each objAttribute In mvareProcedureNew.xmlNode.Attributes
                   Call oElement.Attributes.SetNamedItem(objAttribute.Clone())
			Next
			'' add children
			For	 Each objNodeClone In mvareProcedureNew.xmlNode.ChildNodes
                   Call oElement.AppendChild(mvarXMLDOM.ImportNode(objNodeClone.CloneNode(True), True))
			Next
			oElement = Nothing
		End If
		If Not (mvareInstance Is Nothing) Then
               oElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
			'' add attributes
			For	 Each objAttribute In mvareInstance.xmlNode.Attributes
                   Call oElement.Attributes.SetNamedItem(objAttribute.Clone())
			Next
			'' add children
			For	 Each objNodeClone In mvareInstance.xmlNode.ChildNodes
                   Call oElement.AppendChild(mvarXMLDOM.ImportNode(objNodeClone.CloneNode(True), True))
			Next
			oElement = Nothing
		End If
		If Not (mvareRunMode Is Nothing) Then
               oElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
			'' add attributes
			For	 Each objAttribute In mvareRunMode.xmlNode.Attributes
                   Call oElement.Attributes.SetNamedItem(objAttribute.Clone())
			Next
			'' add children
			For	 Each objNodeClone In mvareRunMode.xmlNode.ChildNodes
                   Call oElement.AppendChild(mvarXMLDOM.ImportNode(objNodeClone.CloneNode(True), True))
			Next
			oElement = Nothing
		End If
		If Not (mvareErrorStatus Is Nothing) Then
               oElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
			'' add attributes
			For	 Each objAttribute In mvareErrorStatus.xmlNode.Attributes
                   Call oElement.Attributes.SetNamedItem(objAttribute.Clone())
			Next
			'' add children
			For	 Each objNodeClone In mvareErrorStatus.xmlNode.ChildNodes
                   Call oElement.AppendChild(mvarXMLDOM.ImportNode(objNodeClone.CloneNode(True), True))
			Next
			oElement = Nothing
		End If
		If Not (mvareErrorMessage Is Nothing) Then
               oElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
			'' add attributes
			For	 Each objAttribute In mvareErrorMessage.xmlNode.Attributes
                   Call oElement.Attributes.SetNamedItem(objAttribute.Clone())
			Next
			'' add children
			For	 Each objNodeClone In mvareErrorMessage.xmlNode.ChildNodes
                   Call oElement.AppendChild(mvarXMLDOM.ImportNode(objNodeClone.CloneNode(True), True))
			Next
			oElement = Nothing
		End If
		If Not (mvareQuery Is Nothing) Then
               oElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Query", mvareQuery.ClsNamespace))
			'' add attributes
			For	 Each objAttribute In mvareQuery.xmlNode.Attributes
                   Call oElement.Attributes.SetNamedItem(objAttribute.Clone())
			Next
			'' add children
			For	 Each objNodeClone In mvareQuery.xmlNode.ChildNodes
                   Call oElement.AppendChild(mvarXMLDOM.ImportNode(objNodeClone.CloneNode(True), True))
			Next
			oElement = Nothing
		End If
		objNodeClone = Nothing
		objAttribute = Nothing
	End Sub
	
	''' <summary>
	''' Each lookup takes only the first matching child, so a second NameNew in the input is
	''' ignored. The EMR prefix in the query is resolved through NSManager, so a match depends on
	''' the namespace URI bound there rather than the prefix spelled in the input.
	''' </summary>
	Private Sub LoadNodes()
		' Must run after the import. Rebinding here is what stops InitElement from appending a
		' second root.
		mvarXMLElement = mvarXMLDOM.DocumentElement
		Dim objNode As XmlNode
		Dim oElement As XmlElement
		Dim objNodes As XmlNodeList
		oElement = mvarXMLElement
           objNode = oElement.SelectSingleNode("EMR:NameNew", NSManager)
		If Not (objNode Is Nothing) Then
			' An existing part object is reused and reloaded, not replaced. A part missing
			' from the new XML drops its old value and is not written by the next
			' GenerateXML.
			If mvareNameNew Is Nothing Then
				mvareNameNew = New xEMRNameNew
			End If
			Call mvareNameNew.LoadXMLNode(objNode)
			objNode = Nothing
		Else
			mvareNameNew = Nothing
		End If
           objNode = oElement.SelectSingleNode("EMR:ProcedureNew", NSManager)
		If Not (objNode Is Nothing) Then
			If mvareProcedureNew Is Nothing Then
				mvareProcedureNew = New xEMRProcedureNew
			End If
			Call mvareProcedureNew.LoadXMLNode(objNode)
			objNode = Nothing
		Else
			mvareProcedureNew = Nothing
		End If
           objNode = oElement.SelectSingleNode("EMR:Instance", NSManager)
		If Not (objNode Is Nothing) Then
			If mvareInstance Is Nothing Then
				mvareInstance = New xEMRInstance
			End If
			Call mvareInstance.LoadXMLNode(objNode)
			objNode = Nothing
		Else
			mvareInstance = Nothing
		End If
           objNode = oElement.SelectSingleNode("EMR:RunMode", NSManager)
		If Not (objNode Is Nothing) Then
			If mvareRunMode Is Nothing Then
				mvareRunMode = New xEMRRunMode
			End If
			Call mvareRunMode.LoadXMLNode(objNode)
			objNode = Nothing
		Else
			mvareRunMode = Nothing
		End If
           objNode = oElement.SelectSingleNode("EMR:ErrorStatus", NSManager)
		If Not (objNode Is Nothing) Then
			If mvareErrorStatus Is Nothing Then
				mvareErrorStatus = New xEMRErrorStatus
			End If
			Call mvareErrorStatus.LoadXMLNode(objNode)
			objNode = Nothing
		Else
			mvareErrorStatus = Nothing
		End If
           objNode = oElement.SelectSingleNode("EMR:ErrorMessage", NSManager)
		If Not (objNode Is Nothing) Then
			If mvareErrorMessage Is Nothing Then
				mvareErrorMessage = New xEMRErrorMessage
			End If
			Call mvareErrorMessage.LoadXMLNode(objNode)
			objNode = Nothing
		Else
			mvareErrorMessage = Nothing
		End If
           objNode = oElement.SelectSingleNode("EMR:Query", NSManager)
		If Not (objNode Is Nothing) Then
			If mvareQuery Is Nothing Then
				mvareQuery = New xEMRQuery
			End If
			Call mvareQuery.LoadXMLNode(objNode)
			objNode = Nothing
		Else
			mvareQuery = Nothing
		End If
		oElement = Nothing
		objNodes = Nothing
		objNode = Nothing
	End Sub
	
	''aID
	Public Property aID() As Object
		Get
			InitElement()
			' GetAttribute returns an empty string when the attribute is missing, so unset and
			' empty look the same.
			aID = mvarXMLElement.GetAttribute("ID")
		End Get
		Set (ByVal Value As Object)
               InitElement()
			' CStr(Nothing) gives an empty string, so assigning Nothing writes ID="" instead of
			' removing the attribute.
			mvarXMLElement.SetAttribute("ID", CStr(Value))
		End Set
	End Property
	''aClass
	Public Property aClass() As Object
		Get
			InitElement()
			aClass = mvarXMLElement.GetAttribute("Class")
		End Get
		Set (ByVal Value As Object)
               InitElement()
			mvarXMLElement.SetAttribute("Class", CStr(Value))
		End Set
	End Property
	''aAlias
	Public Property aAlias() As Object
		Get
			InitElement()
			aAlias = mvarXMLElement.GetAttribute("Alias")
		End Get
		Set (ByVal Value As Object)
               InitElement()
			mvarXMLElement.SetAttribute("Alias", CStr(Value))
		End Set
	End Property
	''aKey
	Public Property aKey() As Object
		Get
			InitElement()
			aKey = mvarXMLElement.GetAttribute("Key")
		End Get
		Set (ByVal Value As Object)
               InitElement()
			mvarXMLElement.SetAttribute("Key", CStr(Value))
		End Set
	End Property
	''aKeyCase
	Public Property aKeyCase() As Object
		Get
			InitElement()
			aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
		End Get
		Set (ByVal Value As Object)
               InitElement()
			' Title, Lower, Upper and Mixed are accepted. Any other value raises only when
			' mvarSTValidations is true; otherwise it falls through and is stored as given.
			Select Case Value
				Case "Title", "Lower", "Upper", "Mixed"
				Case Else
					'' invalid enumeration value
					If mvarSTValidations Then
                           Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRUpdateTemplate.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
					End If
			End Select
			' Reached only for an accepted value or with validation off, because Err.Raise leaves
			' the setter.
			mvarXMLElement.SetAttribute("KeyCase", CStr(Value))
		End Set
	End Property
	''aType
	Public Property aType() As Object
		Get
			InitElement()
			aType = mvarXMLElement.GetAttribute("Type")
		End Get
		Set (ByVal Value As Object)
               InitElement()
			mvarXMLElement.SetAttribute("Type", CStr(Value))
		End Set
	End Property
	''aSubtype
	Public Property aSubtype() As Object
		Get
			InitElement()
			aSubtype = mvarXMLElement.GetAttribute("Subtype")
		End Get
		Set (ByVal Value As Object)
               InitElement()
			mvarXMLElement.SetAttribute("Subtype", CStr(Value))
		End Set
	End Property
	''ahref
	Public Property ahref() As Object
		Get
			InitElement()
			ahref = mvarXMLElement.GetAttribute("href")
		End Get
		Set (ByVal Value As Object)
               InitElement()
			mvarXMLElement.SetAttribute("href", CStr(Value))
		End Set
	End Property
	''' <summary>
	''' The getter creates an empty part on first read, so merely reading eNameNew makes a NameNew
	''' element appear on the next GenerateXML. The setter stores the given object itself, so later
	''' changes to it show up in output, and assigning Nothing drops the part. InitElement in both
	''' makes sure the root exists. The other e* properties follow this pattern.
	''' </summary>
	Public Property eNameNew() As xEMRNameNew
		Get
               InitElement()
			If mvareNameNew Is Nothing Then
				mvareNameNew = New xEMRNameNew
			End If
			eNameNew = mvareNameNew
		End Get
		Set (ByVal Value As xEMRNameNew)
               InitElement()
			mvareNameNew = Value
		End Set
	End Property
	Public Property eProcedureNew() As xEMRProcedureNew
		Get
               InitElement()
			If mvareProcedureNew Is Nothing Then
				mvareProcedureNew = New xEMRProcedureNew
			End If
			eProcedureNew = mvareProcedureNew
		End Get
		Set (ByVal Value As xEMRProcedureNew)
               InitElement()
			mvareProcedureNew = Value
		End Set
	End Property
	Public Property eInstance() As xEMRInstance
		Get
               InitElement()
			If mvareInstance Is Nothing Then
				mvareInstance = New xEMRInstance
			End If
			eInstance = mvareInstance
		End Get
		Set (ByVal Value As xEMRInstance)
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
		Set (ByVal Value As xEMRRunMode)
               InitElement()
			mvareRunMode = Value
		End Set
	End Property
	Public Property eErrorStatus() As xEMRErrorStatus
		Get
               InitElement()
			If mvareErrorStatus Is Nothing Then
				mvareErrorStatus = New xEMRErrorStatus
			End If
			eErrorStatus = mvareErrorStatus
		End Get
		Set (ByVal Value As xEMRErrorStatus)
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
		Set (ByVal Value As xEMRErrorMessage)
               InitElement()
			mvareErrorMessage = Value
		End Set
	End Property
	''' <summary>
	''' Same lazy-create pattern. Query is the last part GenerateXML writes, so its element always
	''' follows any other part present.
	''' </summary>
	Public Property eQuery() As xEMRQuery
		Get
               InitElement()
			If mvareQuery Is Nothing Then
				mvareQuery = New xEMRQuery
			End If
			eQuery = mvareQuery
		End Get
		Set (ByVal Value As xEMRQuery)
               InitElement()
			mvareQuery = Value
		End Set
	End Property

End Class
