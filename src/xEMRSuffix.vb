' Three wrapper classes each own a private XmlDocument whose single root element is Suffix,
' Designation or UserGroups, named with the EMR prefix in one fixed namespace, and they expose
' that element's attributes as properties. The element is created lazily by InitElement on first
' access, or replaced by LoadXMLNode, which imports a given node as the document root and points
' the element field at it. Reading xmlNode rebuilds the child elements: all existing element
' children are removed, and UserGroups then appends imported copies of each group's node from its
' collection. xEMRGroupCol is a Collection-backed list of xEMRGroup objects, filled from Group
' child nodes when a UserGroups element is loaded.
Option Explicit On
Public Class xEMRSuffix
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	''' <summary>
	''' mvarClsNamespace and mvarClsSchemaName are the namespace URI and local name that InitElement
	''' uses to build the root element.
	''' </summary>
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	
	''' <summary>
	''' Root element of mvarXMLDOM, or Nothing until InitElement creates it or LoadNodes takes it
	''' from a loaded document; every property reads and writes through it.
	''' </summary>
	Private mvarXMLElement As System.Xml.XmlElement
	Private mvarXMLDOM As System.Xml.XmlDocument
	''' <summary>
	''' Set by the vString setter to choose between InnerXml and InnerText.
	''' </summary>
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer
	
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
	''' Idempotent, so every accessor calls it first. It runs only while the field is Nothing, which
	''' keeps the document to one root, because XmlDocument rejects a second document element.
	''' </summary>
	Private Sub InitElement()
		If mvarXMLElement Is Nothing Then
			' With the default prefix the qualified name is "EMR:Suffix" in mvarClsNamespace. An
			' empty prefix gives the unprefixed "Suffix" in the same namespace.
			If mvarNamespacePrefix = "" Then
				mvarXMLElement = CType(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace), System.Xml.XmlElement)
			Else
				mvarXMLElement = CType(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace), System.Xml.XmlElement)
			End If
			mvarXMLDOM.AppendChild(mvarXMLElement)
		End If
	End Sub
	''' <summary>
	''' Returns the live element, not a copy, so changes a caller makes to it change this object.
	''' GenerateXML strips child elements first but keeps attributes and text.
	''' </summary>
	Public ReadOnly Property xmlNode() As System.Xml.XmlElement
		Get
			GenerateXML()
			xmlNode = mvarXMLElement
		End Get
	End Property
	''' <summary>
	''' The root is removed before importing because a document may hold only one element.
	''' ImportNode with deep=True copies the node into this document, so later edits don't touch the
	''' source. With Nothing the document is left empty and the element field becomes Nothing, so
	''' the next access builds a fresh blank element. Any exception returns False, possibly after
	''' the old root is already gone.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
		Try
			With mvarXMLDOM
				If .DocumentElement IsNot Nothing Then
					.RemoveChild(.DocumentElement)
				End If
				If objXMLNode IsNot Nothing Then
					.AppendChild(.ImportNode(objXMLNode, True))
				End If
				LoadNodes()
			End With
			LoadXMLNode = True
		Catch e As Exception
			LoadXMLNode = False
		End Try
	End Function
	''' <summary>
	''' Only the DOM is created here. The element itself waits for the first property access or
	''' LoadXMLNode.
	''' </summary>
	Public Sub New()
		InitDOM()
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "Suffix"
	End Sub
	Private Sub InitDOM()
		mvarXMLDOM = New System.Xml.XmlDocument
	End Sub
	Private Sub GenerateXML()
		Dim objXMLNodes As System.Xml.XmlNodeList
		Dim objXMLNode As System.Xml.XmlNode
		Dim objCloneNode As System.Xml.XmlNode
		Dim objXMLAttribute As System.Xml.XmlAttribute
		
		InitElement()
		objXMLNodes = mvarXMLElement.SelectNodes("./*")
		For Each objXMLNode In objXMLNodes
			mvarXMLElement.RemoveChild(objXMLNode)
		Next objXMLNode
		objXMLNodes = Nothing
		objCloneNode = Nothing
		objXMLAttribute = Nothing
	End Sub
	''' <summary>
	''' Keeps the element field in step with the document after a load; if the load left no root,
	''' this sets it to Nothing.
	''' </summary>
	Private Sub LoadNodes()
		mvarXMLElement = mvarXMLDOM.DocumentElement
	End Sub
	Public Property aID() As Object
		Get
			InitElement()
			' XmlElement.GetAttribute returns an empty string, not Nothing, when the attribute is
			' absent, so an unset ID reads as "".
			aID = mvarXMLElement.GetAttribute("ID")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("ID", CType(Value, String))
		End Set
	End Property
	Public Property aClass() As Object
		Get
			InitElement()
			aClass = mvarXMLElement.GetAttribute("Class")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Class", CType(Value, String))
		End Set
	End Property
	Public Property aAlias() As Object
		Get
			InitElement()
			aAlias = mvarXMLElement.GetAttribute("Alias")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Alias", CType(Value, String))
		End Set
	End Property
	Public Property aKey() As Object
		Get
			InitElement()
			aKey = mvarXMLElement.GetAttribute("Key")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Key", CType(Value, String))
		End Set
	End Property
	Public Property aKeyCase() As Object
		Get
			InitElement()
			aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			' Title, Lower, Upper and Mixed pass silently. Any other value, for example "Camel",
			' raises only when mvarSTValidations is True; otherwise it is stored as given.
			Select Case Value
				Case "Title"
				Case "Lower"
				Case "Upper"
				Case "Mixed"
				Case Else
					If mvarSTValidations = True Then
						Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRSuffix.aKeyCase", "Invalid enumeration value '" & Value & "'" & " for element " & mvarXMLElement.LocalName)
					End If
			End Select
			' Not reached when Err.Raise fires, so a rejected value leaves the previous KeyCase in
			' place.
			mvarXMLElement.SetAttribute("KeyCase", CType(Value, String))
		End Set
	End Property
	Public Property aType() As Object
		Get
			InitElement()
			aType = mvarXMLElement.GetAttribute("Type")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Type", CType(Value, String))
		End Set
	End Property
	Public Property aSubtype() As Object
		Get
			InitElement()
			aSubtype = mvarXMLElement.GetAttribute("Subtype")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Subtype", CType(Value, String))
		End Set
	End Property
	Public Property ahref() As Object
		Get
			InitElement()
			ahref = mvarXMLElement.GetAttribute("href")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("href", CType(Value, String))
		End Set
	End Property
	Public Property vString() As String
		Get
			InitElement()
			' InnerText joins the text of all descendants, so loaded content with nested elements
			' reads back flattened.
			vString = mvarXMLElement.InnerText
		End Get
		Set(ByVal Value As String)
			' An empty string sets InnerXml to "", which removes all children. Any other value
			' goes through InnerText, which escapes markup: "a<b" is serialised as "a&lt;b" rather
			' than parsed.
			Dim strValue As String
			InitElement()
			If Not Value Is Nothing Then
				If Value.Length = 0 Or Value = "" Then
					mvarIsEmpty = True
				Else
					mvarIsEmpty = False
				End If
			Else
				mvarIsEmpty = False
			End If
			If mvarIsEmpty = True Then
				mvarXMLElement.InnerXml = Value
			Else
				mvarXMLElement.InnerText = Value
			End If
		End Set
	End Property
End Class
''' <summary>
''' Same structure and behaviour as xEMRSuffix; only the root name Designation and the error source
''' text differ.
''' </summary>
Public Class xEMRDesignation
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	
	Private mvarXMLElement As System.Xml.XmlElement
	Private mvarXMLDOM As System.Xml.XmlDocument
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer
	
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
				mvarXMLElement = CType(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace), System.Xml.XmlElement)
			Else
				mvarXMLElement = CType(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace), System.Xml.XmlElement)
			End If
			' Appending to the document makes the new element its root; LoadXMLNode removes it
			' again before importing.
			mvarXMLDOM.AppendChild(mvarXMLElement)
		End If
	End Sub
	Public ReadOnly Property xmlNode() As System.Xml.XmlElement
		Get
			GenerateXML()
			xmlNode = mvarXMLElement
		End Get
	End Property
	''' <summary>
	''' Like xEMRSuffix.LoadXMLNode, the imported node's name isn't checked, so any element becomes
	''' the root.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
		Try
			With mvarXMLDOM
				If .DocumentElement IsNot Nothing Then
					.RemoveChild(.DocumentElement)
				End If
				If objXMLNode IsNot Nothing Then
					.AppendChild(.ImportNode(objXMLNode, True))
				End If
				LoadNodes()
			End With
			LoadXMLNode = True
		Catch e As Exception
			LoadXMLNode = False
		End Try
	End Function
	Public Sub New()
		InitDOM()
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "Designation"
	End Sub
	Private Sub InitDOM()
		mvarXMLDOM = New System.Xml.XmlDocument
	End Sub
	''' <summary>
	''' Like xEMRSuffix, only child elements are removed; Designation has no child collection to
	''' re-add.
	''' </summary>
	Private Sub GenerateXML()
		Dim objXMLNodes As System.Xml.XmlNodeList
		Dim objXMLNode As System.Xml.XmlNode
		Dim objCloneNode As System.Xml.XmlNode
		Dim objXMLAttribute As System.Xml.XmlAttribute
		
		InitElement()
		objXMLNodes = mvarXMLElement.SelectNodes("./*")
		For Each objXMLNode In objXMLNodes
			mvarXMLElement.RemoveChild(objXMLNode)
		Next objXMLNode
		objXMLNodes = Nothing
		objCloneNode = Nothing
		objXMLAttribute = Nothing
	End Sub
	Private Sub LoadNodes()
		mvarXMLElement = mvarXMLDOM.DocumentElement
	End Sub
	Public Property aID() As Object
		Get
			InitElement()
			aID = mvarXMLElement.GetAttribute("ID")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("ID", CType(Value, String))
		End Set
	End Property
	Public Property aClass() As Object
		Get
			InitElement()
			aClass = mvarXMLElement.GetAttribute("Class")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Class", CType(Value, String))
		End Set
	End Property
	Public Property aAlias() As Object
		Get
			InitElement()
			aAlias = mvarXMLElement.GetAttribute("Alias")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Alias", CType(Value, String))
		End Set
	End Property
	Public Property aKey() As Object
		Get
			InitElement()
			aKey = mvarXMLElement.GetAttribute("Key")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Key", CType(Value, String))
		End Set
	End Property
	Public Property aKeyCase() As Object
		Get
			InitElement()
			aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			Select Case Value
				Case "Title"
				Case "Lower"
				Case "Upper"
				Case "Mixed"
				Case Else
					If mvarSTValidations = True Then
						' The error number is offset by vbObjectError. The message names the
						' element's LocalName, "Designation" by default.
						Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRDesignation.aKeyCase", "Invalid enumeration value '" & Value & "'" & " for element " & mvarXMLElement.LocalName)
					End If
			End Select
			mvarXMLElement.SetAttribute("KeyCase", CType(Value, String))
		End Set
	End Property
	Public Property aType() As Object
		Get
			InitElement()
			aType = mvarXMLElement.GetAttribute("Type")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Type", CType(Value, String))
		End Set
	End Property
	Public Property aSubtype() As Object
		Get
			InitElement()
			aSubtype = mvarXMLElement.GetAttribute("Subtype")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Subtype", CType(Value, String))
		End Set
	End Property
	Public Property ahref() As Object
		Get
			InitElement()
			ahref = mvarXMLElement.GetAttribute("href")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("href", CType(Value, String))
		End Set
	End Property
	Public Property vString() As String
		Get
			InitElement()
			vString = mvarXMLElement.InnerText
		End Get
		Set(ByVal Value As String)
			Dim strValue As String
			InitElement()
			If Not Value Is Nothing Then
				If Value.Length = 0 Or Value = "" Then
					mvarIsEmpty = True
				Else
					mvarIsEmpty = False
				End If
			Else
				mvarIsEmpty = False
			End If
			' mvarIsEmpty is True only for a non-Nothing empty string.
			If mvarIsEmpty = True Then
				mvarXMLElement.InnerXml = Value
			Else
				mvarXMLElement.InnerText = Value
			End If
		End Set
	End Property
End Class
''' <summary>
''' Same attribute wrapper as the other two classes, plus a collection of Group children that is
''' serialised into the element on each xmlNode read; it has no vString.
''' </summary>
Public Class xEMRUserGroups
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	
	Private mvarXMLElement As System.Xml.XmlElement
	Private mvarXMLDOM As System.Xml.XmlDocument
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer
	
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
				mvarXMLElement = CType(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace), System.Xml.XmlElement)
			Else
				mvarXMLElement = CType(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace), System.Xml.XmlElement)
			End If
			mvarXMLDOM.AppendChild(mvarXMLElement)
		End If
	End Sub
	Public ReadOnly Property xmlNode() As System.Xml.XmlElement
		Get
			GenerateXML()
			xmlNode = mvarXMLElement
		End Get
	End Property
	Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
		Try
			With mvarXMLDOM
				If .DocumentElement IsNot Nothing Then
					.RemoveChild(.DocumentElement)
				End If
				If objXMLNode IsNot Nothing Then
					.AppendChild(.ImportNode(objXMLNode, True))
				End If
				LoadNodes()
			End With
			LoadXMLNode = True
		Catch e As Exception
			LoadXMLNode = False
		End Try
	End Function
	Public Sub New()
		InitDOM()
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "UserGroups"
	End Sub
	Private Sub InitDOM()
		mvarXMLDOM = New System.Xml.XmlDocument
	End Sub
	Private Sub GenerateXML()
		Dim objXMLNodes As System.Xml.XmlNodeList
		Dim objXMLNode As System.Xml.XmlNode
		Dim objCloneNode As System.Xml.XmlNode
		Dim objXMLAttribute As System.Xml.XmlAttribute
		
		InitElement()
		objXMLNodes = mvarXMLElement.SelectNodes("./*")
		For Each objXMLNode In objXMLNodes
			mvarXMLElement.RemoveChild(objXMLNode)
		Next objXMLNode
		objXMLNodes = Nothing
		' Because all children were removed just above, each read reflects the current collection
		' exactly. With two groups, reading xmlNode twice still yields two Group children, not
		' four.
		If Not mvareGroupCol Is Nothing Then
			Dim eGroupElement As xEMRGroup
			For Each eGroupElement In mvareGroupCol
				If Not eGroupElement.xmlNode Is Nothing Then
					' Each group's xmlNode regenerates that group's element. CloneNode and
					' ImportNode copy it into this document, so the group objects keep their own
					' nodes and the appended copies don't track later edits.
					mvarXMLElement.AppendChild(mvarXMLDOM.ImportNode(eGroupElement.xmlNode.CloneNode(True), True))
				End If
			Next
		End If
		objCloneNode = Nothing
		objXMLAttribute = Nothing
	End Sub
	''' <summary>
	''' Rebuilds the group collection from the loaded root. If the document has no root, the With
	''' block throws, and LoadXMLNode reports that as False.
	''' </summary>
	Private Sub LoadNodes()
		mvarXMLElement = mvarXMLDOM.DocumentElement
		Dim objXMLNode As System.Xml.XmlNode
		Dim objXMLNodes As System.Xml.XmlNodeList
		With mvarXMLElement
			' Only direct Group children in the namespace that NSManager maps to the EMR prefix
			' are matched.
			objXMLNodes = .SelectNodes("EMR:Group", NSManager)
			' The previous collection is always discarded and is recreated only when at least one
			' Group matches, so a root without groups leaves it Nothing and GenerateXML then emits
			' none.
			mvareGroupCol = Nothing
			For Each objXMLNode In objXMLNodes
				If mvareGroupCol Is Nothing Then
					mvareGroupCol = New xEMRGroupCol
				End If
				' Each match becomes a new xEMRGroup holding its own imported copy, added without
				' a key.
				mvareGroupCol.AddObjectNode(objXMLNode)
			Next objXMLNode
			objXMLNodes = Nothing
		End With
		objXMLNodes = Nothing
		objXMLNode = Nothing
	End Sub
	Public Property aID() As Object
		Get
			InitElement()
			aID = mvarXMLElement.GetAttribute("ID")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("ID", CType(Value, String))
		End Set
	End Property
	Public Property aClass() As Object
		Get
			InitElement()
			aClass = mvarXMLElement.GetAttribute("Class")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Class", CType(Value, String))
		End Set
	End Property
	Public Property aAlias() As Object
		Get
			InitElement()
			aAlias = mvarXMLElement.GetAttribute("Alias")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Alias", CType(Value, String))
		End Set
	End Property
	Public Property aKey() As Object
		Get
			InitElement()
			aKey = mvarXMLElement.GetAttribute("Key")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Key", CType(Value, String))
		End Set
	End Property
	Public Property aKeyCase() As Object
		Get
			InitElement()
			aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			Select Case Value
				Case "Title"
				Case "Lower"
				Case "Upper"
				Case "Mixed"
				Case Else
					If mvarSTValidations = True Then
						Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRUserGroups.aKeyCase", "Invalid enumeration value '" & Value & "'" & " for element " & mvarXMLElement.LocalName)
					End If
			End Select
			mvarXMLElement.SetAttribute("KeyCase", CType(Value, String))
		End Set
	End Property
	Public Property aType() As Object
		Get
			InitElement()
			aType = mvarXMLElement.GetAttribute("Type")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Type", CType(Value, String))
		End Set
	End Property
	Public Property aSubtype() As Object
		Get
			InitElement()
			aSubtype = mvarXMLElement.GetAttribute("Subtype")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Subtype", CType(Value, String))
		End Set
	End Property
	Public Property ahref() As Object
		Get
			InitElement()
			ahref = mvarXMLElement.GetAttribute("href")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("href", CType(Value, String))
		End Set
	End Property
	''' <summary>
	''' Group objects to serialise as children; Nothing means no Group children.
	''' </summary>
	Private mvareGroupCol As xEMRGroupCol
	''' <summary>
	''' The getter creates an empty collection on demand, so callers can add groups without checking
	''' for Nothing. The setter replaces it outright, and Nothing is accepted.
	''' </summary>
	Public Property eGroupCol() As xEMRGroupCol
		Get
			InitElement()
			If mvareGroupCol Is Nothing Then
				mvareGroupCol = New xEMRGroupCol
			End If
			eGroupCol = mvareGroupCol
		End Get
		Set(ByVal Value As xEMRGroupCol)
			InitElement()
			mvareGroupCol = Value
		End Set
	End Property
End Class
' Collections
Public Class xEMRGroupCol
	Implements System.Collections.IEnumerable
	Private mCol As Collection
	
	''' <summary>
	''' Takes a 1-based position or a string key. An out-of-range index or unknown key makes
	''' Collection.Item throw.
	''' </summary>
	Public Default ReadOnly Property Item(ByVal vntIndexKey As Object) As xEMRGroup
		Get
			Item = CType(mCol.Item(vntIndexKey), xEMRGroup)
		End Get
	End Property
	''' <summary>
	''' Widened from the Collection's Integer count.
	''' </summary>
	Public ReadOnly Property Count() As System.Int64
		Get
			Count = mCol.Count
		End Get
	End Property
	Public Sub Remove(ByVal vntIndexKey As Object)
		mCol.Remove(vntIndexKey)
	End Sub
	''' <summary>
	''' Hands out the Collection's own enumerator, which is what lets For Each in
	''' xEMRUserGroups.GenerateXML walk the groups.
	''' </summary>
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		GetEnumerator = mCol.GetEnumerator
	End Function
	Public Sub New()
		mCol = New Collection
	End Sub
	''' <summary>
	''' The Boolean from LoadXMLNode is ignored, so a node that fails to load is still added as a
	''' group.
	''' </summary>
	Public Function AddObjectNode(ByVal varxEMRGroupNode As System.Xml.XmlNode, Optional ByVal sKey As String = "") As xEMRGroup
		Dim objNewMember As xEMRGroup
		objNewMember = New xEMRGroup
		objNewMember.LoadXMLNode(varxEMRGroupNode)
		AddObjectNode = AddObject(objNewMember, sKey)
		objNewMember = Nothing
	End Function
	''' <summary>
	''' Returns the same object it stored, so callers can chain on the result.
	''' </summary>
	Public Function AddObject(ByVal varxEMRGroup As xEMRGroup, Optional ByVal sKey As String = "") As xEMRGroup
		' An empty key stores the item without one. sKey must not be Nothing, since Length is read
		' on it. A key already in use makes Collection.Add throw.
		If sKey.Length = 0 Then
			mCol.Add(varxEMRGroup)
		Else
			mCol.Add(varxEMRGroup, sKey)
		End If
		AddObject = varxEMRGroup
	End Function
End Class
