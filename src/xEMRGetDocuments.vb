' Wraps a GetDocuments response element held in a private XmlDocument. Its attributes are exposed
' as properties and its eight child parts as typed objects. Attributes are read and written
' directly on the element, while child parts live in fields and become XML only when xmlNode is
' read. Reading xmlNode runs GenerateXML, which rebuilds every child element from those objects.
' LoadXMLNode goes the other way: it imports a copy of a node as the document root, and LoadNodes
' fills or clears each part object from the matching child. InitElement creates the root lazily,
' so the accessors call it first.
Imports System.Xml

Public Class xEMRGetDocuments

	Private mvarNamespacePrefix As String
	Private mvarNamespace as String
	Private mvarClsNamespace as String
	Private mvarClsSchemaName As String
	''' <summary>
	''' Root element of mvarXMLDOM. It is either created by InitElement or taken from the loaded
	''' document by LoadNodes, and GenerateXML rebuilds its child elements.
	''' </summary>
	Private mvarXMLElement as System.Xml.XmlElement
	''' <summary>
	''' Owns the root element and every node imported into it, so nodes from other documents must go
	''' through ImportNode before being appended.
	''' </summary>
	Private mvarXMLDOM as System.Xml.XmlDocument
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer

	Public ReadOnly Property ClsNamespace() As String
		Get
			Return mvarClsNamespace
		End Get
	End Property

	Public ReadOnly Property NamespacePrefix() As String
		Get
			Return mvarNamespacePrefix
		End Get
	End Property

	Private Sub InitElement()
		' Creation happens only once. After that, or after a load, the existing element and its
		' attributes are kept.
		If mvarXMLElement Is Nothing Then
			' The constructor sets the prefix to "EMR", so the prefixed branch is the one normally
			' taken, giving a root named EMR:GetDocuments.
			If mvarNamespacePrefix = ""	Then
				mvarXMLElement = mvarXMLDOM.CreateNode( xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
			Else
				mvarXMLElement = mvarXMLDOM.CreateNode( xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
			End If
			' Appending makes the new element the document root. LoadXMLNode removes it when a
			' node is loaded.
			mvarXMLDOM.AppendChild(mvarXMLElement)
		End If
	End Sub

	Public ReadOnly Property xmlNode() As System.Xml.XmlElement
		Get
			' Every read rebuilds the child elements from the part fields. Changes made directly
			' to children of the returned element are overwritten on the next read, but its
			' attributes persist.
			GenerateXML()
			Return mvarXMLElement
		End Get
	End Property

	''' <summary>
	''' Returns True when the node was imported and parsed, and False when any exception occurs.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As Xml.XmlNode) As Boolean
		Try
			With	mvarXMLDOM
				' The old root is removed first so the imported node can become the new
				' DocumentElement.
				If Not (.DocumentElement	Is Nothing)	Then	.RemoveChild(.DocumentElement)
				' ImportNode with True deep-copies the node into this document, so the caller's
				' node is neither moved nor changed by later edits.
				If Not (objXMLNode	Is Nothing)	Then	.AppendChild(.ImportNode(objXMLNode,	True))
				' Parses the new root into the part fields, replacing or clearing each one.
				LoadNodes()
			End With

			LoadXMLNode = True

		Catch e As System.Exception
			LoadXMLNode = False
		End Try
	End Function

	Public Sub New()
		InitDOM()

		' The prefix must stay "EMR" to agree with the "EMR:" names hard-coded in GenerateXML and
		' LoadNodes.
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "GetDocuments"

	End Sub

	Private Sub InitDOM()
		mvarXMLDOM = New xml.XmlDocument
	End Sub

	''' <summary>
	''' Regenerates the children of the root from the part fields. Attributes on the root itself are
	''' left as they are.
	''' </summary>
	Private Sub GenerateXML()
		Dim nlXML As System.Xml.XmlNodeList
		Dim objXMLNode As System.Xml.XmlNode
		Dim objXMLNewNode As Xml.XmlNode
		Dim objXMLAttr As Xml.XmlAttribute

		' Guarantees a root element exists even if nothing was ever loaded.
		InitElement()

		'Remove all its child elements
		nlXML = mvarXMLElement.SelectNodes("./*")
		For Each objXMLNode In nlXML
			mvarXMLElement.RemoveChild(objXMLNode)
		Next
		nlXML = Nothing

		' Parts are written in a fixed order: Transcriptionist, Documents, DocumentsNamespace,
		' Instance, RunMode, ErrorStatus, ErrorMessage, Query. For example, an input with Query
		' before Documents comes out with Documents first. A Nothing field writes no element.
		If Not (mvareTranscriptionist Is Nothing) Then
			' The new child uses the fixed "EMR:" prefix with the part's own ClsNamespace. The
			' part's attributes and deep-copied children are then copied in, so the part's own
			' tree is left in place.
			objXMLNewNode = mvarXMLElement.appendChild(mvarXMLDOM.createNode(xml.XmlNodeType.Element, "EMR:Transcriptionist", mvareTranscriptionist.ClsNamespace))
			For Each objXMLAttr In mvareTranscriptionist.xmlNode.Attributes
				objXMLNewNode.Attributes.SetNamedItem(objXMLAttr.Clone)
			Next
			For Each objXMLNode In mvareTranscriptionist.xmlNode.childNodes
				objXMLNewNode.appendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
			Next
			objXMLNewNode = Nothing
		End If
		' Each remaining block follows the same copy pattern for its own part field.
		If Not (mvareDocuments Is Nothing) Then
			objXMLNewNode = mvarXMLElement.appendChild(mvarXMLDOM.createNode(xml.XmlNodeType.Element, "EMR:Documents", mvareDocuments.ClsNamespace))
			For Each objXMLAttr In mvareDocuments.xmlNode.Attributes
				objXMLNewNode.Attributes.SetNamedItem(objXMLAttr.Clone)
			Next
			For Each objXMLNode In mvareDocuments.xmlNode.childNodes
				objXMLNewNode.appendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
			Next
			objXMLNewNode = Nothing
		End If
		If Not (mvareDocumentsNamespace Is Nothing) Then
			objXMLNewNode = mvarXMLElement.appendChild(mvarXMLDOM.createNode(xml.XmlNodeType.Element, "EMR:DocumentsNamespace", mvareDocumentsNamespace.ClsNamespace))
			For Each objXMLAttr In mvareDocumentsNamespace.xmlNode.Attributes
				objXMLNewNode.Attributes.SetNamedItem(objXMLAttr.Clone)
			Next
			For Each objXMLNode In mvareDocumentsNamespace.xmlNode.childNodes
				objXMLNewNode.appendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
			Next
			objXMLNewNode = Nothing
		End If
		If Not (mvareInstance Is Nothing) Then
			objXMLNewNode = mvarXMLElement.appendChild(mvarXMLDOM.createNode(xml.XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
			For Each objXMLAttr In mvareInstance.xmlNode.Attributes
				objXMLNewNode.Attributes.SetNamedItem(objXMLAttr.Clone)
			Next
			For Each objXMLNode In mvareInstance.xmlNode.childNodes
				objXMLNewNode.appendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
			Next
			objXMLNewNode = Nothing
		End If
		If Not (mvareRunMode Is Nothing) Then
			objXMLNewNode = mvarXMLElement.appendChild(mvarXMLDOM.createNode(xml.XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
			For Each objXMLAttr In mvareRunMode.xmlNode.Attributes
				objXMLNewNode.Attributes.SetNamedItem(objXMLAttr.Clone)
			Next
			For Each objXMLNode In mvareRunMode.xmlNode.childNodes
				objXMLNewNode.appendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
			Next
			objXMLNewNode = Nothing
		End If
		If Not (mvareErrorStatus Is Nothing) Then
			objXMLNewNode = mvarXMLElement.appendChild(mvarXMLDOM.createNode(xml.XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
			For Each objXMLAttr In mvareErrorStatus.xmlNode.Attributes
				objXMLNewNode.Attributes.SetNamedItem(objXMLAttr.Clone)
			Next
			For Each objXMLNode In mvareErrorStatus.xmlNode.childNodes
				objXMLNewNode.appendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
			Next
			objXMLNewNode = Nothing
		End If
		If Not (mvareErrorMessage Is Nothing) Then
			objXMLNewNode = mvarXMLElement.appendChild(mvarXMLDOM.createNode(xml.XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
			For Each objXMLAttr In mvareErrorMessage.xmlNode.Attributes
				objXMLNewNode.Attributes.SetNamedItem(objXMLAttr.Clone)
			Next
			For Each objXMLNode In mvareErrorMessage.xmlNode.childNodes
				objXMLNewNode.appendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
			Next
			objXMLNewNode = Nothing
		End If
		' Query is written last, after the error parts.
		If Not (mvareQuery Is Nothing) Then
			objXMLNewNode = mvarXMLElement.appendChild(mvarXMLDOM.createNode(xml.XmlNodeType.Element, "EMR:Query", mvareQuery.ClsNamespace))
			For Each objXMLAttr In mvareQuery.xmlNode.Attributes
				objXMLNewNode.Attributes.SetNamedItem(objXMLAttr.Clone)
			Next
			For Each objXMLNode In mvareQuery.xmlNode.childNodes
				objXMLNewNode.appendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
			Next
			objXMLNewNode = Nothing
		End If

		objXMLNode = Nothing
		objXMLAttr = Nothing
	End Sub

	Private Sub LoadNodes()
		Dim	objXMLNode	As System.Xml.XmlNode
		Dim	nlXML 	as System.Xml.XmlNodeList
		Dim objXMLElement as System.Xml.XmlElement

		' The loaded root becomes the working element. Attributes read through aID and the other
		' properties now come from the input.
		mvarXMLElement = mvarXMLDOM.DocumentElement
		With mvarXMLElement
			' The relative path matches a direct child only, resolved through the shared namespace
			' manager. Only the first match is kept, so duplicate children are dropped when
			' GenerateXML next rebuilds the root.
			objXMLNode = .SelectSingleNode("EMR:Transcriptionist", modxResponseEMR0011VBn40.NSManager)
			If objXMLNode IsNot Nothing Then
				' An existing part object is reused and reloaded. A part absent from the input
				' drops whatever object it held before, so GenerateXML does not write it.
				If mvareTranscriptionist Is Nothing Then mvareTranscriptionist = New xEMRTranscriptionist()
				mvareTranscriptionist.LoadXMLNode(objXMLNode)
				objXMLNode = Nothing
			Else
				mvareTranscriptionist = Nothing
			End If
			' Same reuse-or-clear rule as for Transcriptionist.
			objXMLNode = .SelectSingleNode("EMR:Documents", modxResponseEMR0011VBn40.NSManager)
			If objXMLNode IsNot Nothing Then
				If mvareDocuments Is Nothing Then mvareDocuments = New xEMRDocuments()
				mvareDocuments.LoadXMLNode(objXMLNode)
				objXMLNode = Nothing
			Else
				mvareDocuments = Nothing
			End If
			objXMLNode = .SelectSingleNode("EMR:DocumentsNamespace", modxResponseEMR0011VBn40.NSManager)
			If objXMLNode IsNot Nothing Then
				If mvareDocumentsNamespace Is Nothing Then mvareDocumentsNamespace = New xEMRDocumentsNamespace()
				mvareDocumentsNamespace.LoadXMLNode(objXMLNode)
				objXMLNode = Nothing
			Else
				mvareDocumentsNamespace = Nothing
			End If
			objXMLNode = .SelectSingleNode("EMR:Instance", modxResponseEMR0011VBn40.NSManager)
			If objXMLNode IsNot Nothing Then
				If mvareInstance Is Nothing Then mvareInstance = New xEMRInstance()
				mvareInstance.LoadXMLNode(objXMLNode)
				objXMLNode = Nothing
			Else
				mvareInstance = Nothing
			End If
			objXMLNode = .SelectSingleNode("EMR:RunMode", modxResponseEMR0011VBn40.NSManager)
			If objXMLNode IsNot Nothing Then
				If mvareRunMode Is Nothing Then mvareRunMode = New xEMRRunMode()
				mvareRunMode.LoadXMLNode(objXMLNode)
				objXMLNode = Nothing
			Else
				mvareRunMode = Nothing
			End If
			objXMLNode = .SelectSingleNode("EMR:ErrorStatus", modxResponseEMR0011VBn40.NSManager)
			If objXMLNode IsNot Nothing Then
				If mvareErrorStatus Is Nothing Then mvareErrorStatus = New xEMRErrorStatus()
				mvareErrorStatus.LoadXMLNode(objXMLNode)
				objXMLNode = Nothing
			Else
				mvareErrorStatus = Nothing
			End If
			objXMLNode = .SelectSingleNode("EMR:ErrorMessage", modxResponseEMR0011VBn40.NSManager)
			If objXMLNode IsNot Nothing Then
				If mvareErrorMessage Is Nothing Then mvareErrorMessage = New xEMRErrorMessage()
				mvareErrorMessage.LoadXMLNode(objXMLNode)
				objXMLNode = Nothing
			Else
				mvareErrorMessage = Nothing
			End If
			' Query is the last part parsed. Parts not listed here are not preserved, since
			' GenerateXML removes all child elements.
			objXMLNode = .SelectSingleNode("EMR:Query", modxResponseEMR0011VBn40.NSManager)
			If objXMLNode IsNot Nothing Then
				If mvareQuery Is Nothing Then mvareQuery = New xEMRQuery()
				mvareQuery.LoadXMLNode(objXMLNode)
				objXMLNode = Nothing
			Else
				mvareQuery = Nothing
			End If
		End With

		objXMLElement = Nothing
		nlXML = Nothing
		objXMLNode = Nothing
	End Sub

	Public Property aID() As Object
		Get
			' GetAttribute returns an empty string when the attribute is absent, so an unset ID
			' reads as "".
			InitElement()
			Return mvarXMLElement.GetAttribute("ID")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			' CStr turns Nothing into an empty string, so the attribute is still written, with no
			' value.
			mvarXMLElement.SetAttribute("ID", CStr(Value))
		End Set
	End Property
	Public Property aClass() As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Class")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Class", CStr(Value))
		End Set
	End Property
	Public Property aAlias() As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Alias")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Alias", CStr(Value))
		End Set
	End Property
	Public Property aKey() As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Key")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Key", CStr(Value))
		End Set
	End Property
	''' <summary>
	''' Shadows has no effect on behaviour here: it hides any like-named inherited member rather
	''' than overriding it.
	''' </summary>
	Public Shadows Property aKeyCase() As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("KeyCase")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			' The empty branches accept the four allowed values, which are compared
			' case-sensitively. Anything else falls to the Else branch.
			If Value = "Title" Then
			ElseIf Value = "Lower" Then
			ElseIf Value = "Upper" Then
			ElseIf Value = "Mixed" Then
			Else
				' An error is raised only when the module's validation flag is on. With the flag
				' off, an invalid value such as "upper" is still written by the next line.
				If modxResponseEMR0011VBn40.mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGetDocuments.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
			End If

			mvarXMLElement.SetAttribute("KeyCase", CStr(Value))
		End Set
	End Property
	Public Property aType() As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Type")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Type", CStr(Value))
		End Set
	End Property
	Public Property aSubtype() As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Subtype")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Subtype", CStr(Value))
		End Set
	End Property
	Public Property ahref() As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("href")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("href", CStr(Value))
		End Set
	End Property

	Private mvareTranscriptionist As xEMRTranscriptionist
	''' <summary>
	''' Reading a part getter creates an empty part when none exists. Afterwards, xmlNode emits an
	''' EMR:Transcriptionist element even if nothing was set on it.
	''' </summary>
	Public Shadows Property eTranscriptionist() As xEMRTranscriptionist
		Get
			InitElement()
			If mvareTranscriptionist Is Nothing Then
				mvareTranscriptionist = New xEMRTranscriptionist()
			End If
			Return mvareTranscriptionist
		End Get
		Set(ByVal Value As xEMRTranscriptionist)
			InitElement()
			' Assigning Nothing removes the part, so the next xmlNode read writes no
			' Transcriptionist element.
			mvareTranscriptionist = Value
		End Set
	End Property
	Private mvareDocuments As xEMRDocuments
	''' <summary>
	''' Same lazy-creation rule as eTranscriptionist: reading is enough to make Documents appear in
	''' the output.
	''' </summary>
	Public Shadows Property eDocuments() As xEMRDocuments
		Get
			InitElement()
			If mvareDocuments Is Nothing Then
				mvareDocuments = New xEMRDocuments()
			End If
			Return mvareDocuments
		End Get
		Set(ByVal Value As xEMRDocuments)
			InitElement()
			mvareDocuments = Value
		End Set
	End Property
	Private mvareDocumentsNamespace As xEMRDocumentsNamespace
	Public Shadows Property eDocumentsNamespace() As xEMRDocumentsNamespace
		Get
			InitElement()
			If mvareDocumentsNamespace Is Nothing Then
				mvareDocumentsNamespace = New xEMRDocumentsNamespace()
			End If
			Return mvareDocumentsNamespace
		End Get
		Set(ByVal Value As xEMRDocumentsNamespace)
			InitElement()
			mvareDocumentsNamespace = Value
		End Set
	End Property
	Private mvareInstance As xEMRInstance
	''' <summary>
	''' Reading eInstance creates an empty part, which GenerateXML will then write.
	''' </summary>
	Public Shadows Property eInstance() As xEMRInstance
		Get
			InitElement()
			If mvareInstance Is Nothing Then
				mvareInstance = New xEMRInstance()
			End If
			Return mvareInstance
		End Get
		Set(ByVal Value As xEMRInstance)
			InitElement()
			mvareInstance = Value
		End Set
	End Property
	Private mvareRunMode As xEMRRunMode
	Public Shadows Property eRunMode() As xEMRRunMode
		Get
			InitElement()
			If mvareRunMode Is Nothing Then
				mvareRunMode = New xEMRRunMode()
			End If
			Return mvareRunMode
		End Get
		Set(ByVal Value As xEMRRunMode)
			InitElement()
			mvareRunMode = Value
		End Set
	End Property
	Private mvareErrorStatus As xEMRErrorStatus
	''' <summary>
	''' An error part created by this getter is written on the next xmlNode read, even when no error
	''' occurred.
	''' </summary>
	Public Shadows Property eErrorStatus() As xEMRErrorStatus
		Get
			InitElement()
			If mvareErrorStatus Is Nothing Then
				mvareErrorStatus = New xEMRErrorStatus()
			End If
			Return mvareErrorStatus
		End Get
		Set(ByVal Value As xEMRErrorStatus)
			InitElement()
			mvareErrorStatus = Value
		End Set
	End Property
	Private mvareErrorMessage As xEMRErrorMessage
	Public Shadows Property eErrorMessage() As xEMRErrorMessage
		Get
			InitElement()
			If mvareErrorMessage Is Nothing Then
				mvareErrorMessage = New xEMRErrorMessage()
			End If
			Return mvareErrorMessage
		End Get
		Set(ByVal Value As xEMRErrorMessage)
			InitElement()
			mvareErrorMessage = Value
		End Set
	End Property
	Private mvareQuery As xEMRQuery
	''' <summary>
	''' Like the other part getters, this creates Query on demand. Setting it to Nothing omits
	''' EMR:Query from the rebuilt element.
	''' </summary>
	Public Shadows Property eQuery() As xEMRQuery
		Get
			InitElement()
			If mvareQuery Is Nothing Then
				mvareQuery = New xEMRQuery()
			End If
			Return mvareQuery
		End Get
		Set(ByVal Value As xEMRQuery)
			InitElement()
			mvareQuery = Value
		End Set
	End Property
End Class
