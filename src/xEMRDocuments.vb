''' <summary>
''' EMR Documents XML Node Class
''' </summary>
Public Class xEMRDocuments
	''' <summary>
	''' Each instance keeps its own XmlDocument, and its only root is the element this class reads
	''' and writes.
	''' </summary>
	Private mvarNamespacePrefix As String	'The variable to hold the class namespace prefix
	Private mvarNamespace As String	'The variable to hold the namespace
	Private mvarClsNamespace As String	'The variable to hold the class namespace
	Private mvarClsSchemaName As String	'The variable to hold the class schema name
	Private mvarXMLElement As System.Xml.XmlElement	'The variable to hold node's XML element
	Private mvarXMLDOM As System.Xml.XmlDocument	'The variable to hold node's DOM
	Private mvarIsEmpty As Boolean	'The variable to hold if node value is empty
	Private iStatus As Integer
	''' <summary>
	''' Read only. Returns namespace of this node object
	''' </summary>
	Public ReadOnly Property ClsNamespace() As String
		Get
			ClsNamespace = mvarClsNamespace
		End Get
	End Property
	''' <summary>
	''' Read only. Returns namespace prefix of this node object
	''' </summary>
	Public ReadOnly Property NamespacePrefix() As String
		Get
			NamespacePrefix = mvarNamespacePrefix
		End Get
	End Property
	''' <summary>
	''' Inits a new Element into memory
	''' </summary>
	Private Sub InitElement()
		If mvarXMLElement Is Nothing Then
			If mvarNamespacePrefix = "" Then
				' The prefix is "EMR", so this branch runs only if the prefix is blank. Otherwise
				' the qualified name is "EMR:Documents" in mvarClsNamespace.
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
			Else
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)

			End If
			' An XmlDocument holds one document element, so this runs only while no element
			' exists. Every property calls InitElement first, so the root is created on first use.
			mvarXMLDOM.AppendChild(mvarXMLElement)
		End If
	End Sub
	''' <summary>
	''' Returns the node's XML DOM element
	''' </summary>
	Public ReadOnly Property xmlNode() As System.Xml.XmlElement
		Get
			' The returned element is live and owned by this object's DOM, so changes made through
			' it show up here. It must be imported before it is added to another document.
			GenerateXML()
			xmlNode = mvarXMLElement
		End Get
	End Property
	''' <summary>
	''' Loads a node object from a DOM node
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
		Try
			With mvarXMLDOM
				If Not .DocumentElement Is Nothing Then
					' The old root must go before the new one is appended, because a document
					' allows only one root.
					.RemoveChild(.DocumentElement)
				End If
				If Not objXMLNode Is Nothing Then
					' ImportNode copies the node and its subtree into this DOM, so later edits
					' here leave the caller's document untouched. A Nothing argument leaves the
					' DOM empty, and LoadNodes then sets the element to Nothing, so the next
					' property access creates a fresh one.
					.AppendChild(.ImportNode(objXMLNode, True))
				End If
				LoadNodes()
			End With
			LoadXMLNode = True
		Catch oError As Exception

			' Any exception is swallowed and reported only as False.
			LoadXMLNode = False
		End Try
	End Function
	''' <summary>
	''' Class instance initialize
	''' </summary>
	Public Sub New()
		InitDOM()
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "Documents"
	End Sub
	''' <summary>
	''' Inits a new DOM into memory
	''' </summary>
	Private Sub InitDOM()
		mvarXMLDOM = New System.Xml.XmlDocument
	End Sub
	''' <summary>
	''' Generates the XML DOM node from class
	''' </summary>
	Private Sub GenerateXML()
		InitElement()

		'Clear XML DOM node
		Dim listNodes As System.Xml.XmlNodeList = mvarXMLElement.SelectNodes("./*")
		Dim currentNode As System.Xml.XmlNode
		Dim currentAttribute As System.Xml.XmlAttribute
		For Each currentNode In listNodes
			mvarXMLElement.RemoveChild(currentNode)
		Next
		listNodes = Nothing
		currentNode = Nothing
		currentAttribute = Nothing
	End Sub
	''' <summary>
	''' Load root node
	''' </summary>
	Private Sub LoadNodes()

		' After a load, the element is the imported root, or Nothing if no node was given.
		mvarXMLElement = mvarXMLDOM.DocumentElement

	End Sub
	#Region "Properties"
	''' <summary>
	''' Read/Write. Reads or writes to ID attribute
	''' </summary>
	Public Property aID() As Object
		Get
			InitElement()
			' GetAttribute returns an empty string, never Nothing, when the attribute is absent.
			aID = mvarXMLElement.GetAttribute("ID")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			' Setting the attribute again replaces the earlier value.
			mvarXMLElement.SetAttribute("ID", Value)
		End Set
	End Property
	''' <summary>
	''' Read/Write. Reads or writes to Class attribute
	''' </summary>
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
	''' <summary>
	''' Read/Write. Reads or writes to Alias attribute
	''' </summary>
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
	''' Read/Write. Reads or writes to Key attribute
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
	''' Read/Write. Reads or writes to KeyCase attribute
	''' </summary>
	Public Property aKeyCase() As Object
		Get
			InitElement()
			aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
		End Get
		Set(ByVal Value As Object)
			'       Validate when setting value
			InitElement()
			Select Case Value
				Case "Title"
				Case "Lower"
				Case "Upper"
				Case "Mixed"
				Case Else
					' Values other than these four raise only when mvarSTValidations is True.
					' Otherwise the value is written below unchanged.
					If (mvarSTValidations) Then Call Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRDocuments.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
			End Select

			mvarXMLElement.SetAttribute("KeyCase", Value)
		End Set
	End Property
	''' <summary>
	''' Read/Write. Reads or writes to Type attribute
	''' </summary>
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
	''' <summary>
	''' Read/Write. Reads or writes to Subtype attribute
	''' </summary>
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
	''' Read/Write. Reads or writes to href attribute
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
	''' Read/Write. Reads or writes to AnyXML into XML Node
	''' </summary>
	Public Property AnyXMLNode() As System.Xml.XmlNode
		Get
			InitElement()
			Dim xmlTempDOM As New System.Xml.XmlDocument
			' The stored text is base64 of UTF-8 bytes, the same encoding the setter
			' uses, so both sides must change together. An element with no text decodes to an
			' empty string, and LoadXml then throws an XmlException.
			xmlTempDOM.LoadXml(System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(mvarXMLElement.InnerText)))
			Dim tempNode As System.Xml.XmlNode
			' The clone still belongs to the temporary document, so a caller must ImportNode it
			' before appending it to another document.
			tempNode = xmlTempDOM.DocumentElement.CloneNode(True)
			AnyXMLNode = tempNode
		End Get
		Set(ByVal Value As System.Xml.XmlNode)
			InitElement()
			If Not Value Is Nothing Then
				If ((TypeOf Value Is System.Xml.XmlNode) Or (TypeOf Value Is System.Xml.XmlElement)) Then
					' The whole node, tag included, is stored as text. For example, <a/> becomes
					' the bytes 3C 61 2F 3E and is stored as "PGEvPg==".
					mvarXMLElement.InnerText = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Value.OuterXml))

				Else
					Throw New Exception("Object value is not type of either XmlNode or XmlElement")
				End If
			Else
				Throw New Exception("Object value is Nothing")
			End If
		End Set
	End Property
	''' <summary>
	''' Read/Write. Reads or writes to AnyXML into string(XML) property
	''' </summary>
	Public Property AnyXMLString() As String
		Get
			InitElement()
			' Text that starts with "Mixed:" is not decoded and yields Nothing.
			If Not mvarXMLElement.InnerText.StartsWith("Mixed:") Then
				AnyXMLString = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(mvarXMLElement.InnerText))

			Else
				AnyXMLString = Nothing

			End If
		End Get
		Set(ByVal Value As String)
			InitElement()
			Dim xmlTempDOM As New System.Xml.XmlDocument
			Try
				' Nothing, or an empty or whitespace-only string, leaves the element unchanged.
				If Value IsNot Nothing AndAlso Value.Trim().Length > 0 Then
					' LoadXml only proves the string is well-formed. The original string is
					' encoded, not the parsed DOM, so its formatting is kept exactly.
					xmlTempDOM.LoadXml(Value)
					If xmlTempDOM.InnerXml <> "" Then
						mvarXMLElement.InnerText = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Value))
					Else
						Throw New Exception("XmlString is not WelFormed")
					End If
				End If
			Catch e As System.Xml.XmlException
				' Only an XmlException is turned into this message, and the parser's message and
				' position are not carried over.
				Throw New Exception("XmlString is not WelFormed")
			End Try
		End Set
	End Property
	#End Region
End Class
''' <summary>
''' EMR DocumentsNamespace XML Node Class
''' </summary>
Public Class xEMRDocumentsNamespace
	''' <summary>
	''' Each instance keeps its own XmlDocument, and its only root is the element this class reads
	''' and writes.
	''' </summary>
	Private mvarNamespacePrefix As String	'The variable to hold the class namespace prefix
	Private mvarNamespace As String	'The variable to hold the namespace
	Private mvarClsNamespace As String	'The variable to hold the class namespace
	Private mvarClsSchemaName As String	'The variable to hold the class schema name
	Private mvarXMLElement As System.Xml.XmlElement	'The variable to hold node's XML element
	Private mvarXMLDOM As System.Xml.XmlDocument	'The variable to hold node's DOM
	Private mvarIsEmpty As Boolean	'The variable to hold if node value is empty
	Private iStatus As Integer
	''' <summary>
	''' Read only. Returns namespace of this node object
	''' </summary>
	Public ReadOnly Property ClsNamespace() As String
		Get
			ClsNamespace = mvarClsNamespace
		End Get
	End Property
	''' <summary>
	''' Read only. Returns namespace prefix of this node object
	''' </summary>
	Public ReadOnly Property NamespacePrefix() As String
		Get
			NamespacePrefix = mvarNamespacePrefix
		End Get
	End Property
	''' <summary>
	''' Inits a new Element into memory
	''' </summary>
	Private Sub InitElement()
		If mvarXMLElement Is Nothing Then
			If mvarNamespacePrefix = "" Then
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
			Else
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)

			End If
			' There is one root per document, so the element is created only once per instance.
			mvarXMLDOM.AppendChild(mvarXMLElement)
		End If
	End Sub
	''' <summary>
	''' Returns the node's XML DOM element
	''' </summary>
	Public ReadOnly Property xmlNode() As System.Xml.XmlElement
		Get
			' Child elements are removed but text and attributes are kept. The live element from
			' this DOM is returned.
			GenerateXML()
			xmlNode = mvarXMLElement
		End Get
	End Property
	''' <summary>
	''' Loads a node object from a DOM node
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
		Try
			With mvarXMLDOM
				If Not .DocumentElement Is Nothing Then
					.RemoveChild(.DocumentElement)
				End If
				If Not objXMLNode Is Nothing Then
					' The node is deep-copied into this DOM. A Nothing argument leaves the DOM
					' empty until the next property access.
					.AppendChild(.ImportNode(objXMLNode, True))
				End If
				LoadNodes()
			End With
			LoadXMLNode = True
		Catch oError As Exception

			' Any exception is swallowed and reported only as False.
			LoadXMLNode = False
		End Try
	End Function
	''' <summary>
	''' Class instance initialize
	''' </summary>
	Public Sub New()
		InitDOM()
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "DocumentsNamespace"
	End Sub
	''' <summary>
	''' Inits a new DOM into memory
	''' </summary>
	Private Sub InitDOM()
		mvarXMLDOM = New System.Xml.XmlDocument
	End Sub
	''' <summary>
	''' Generates the XML DOM node from class
	''' </summary>
	Private Sub GenerateXML()
		InitElement()

		'Clear XML DOM node
		Dim listNodes As System.Xml.XmlNodeList = mvarXMLElement.SelectNodes("./*")
		Dim currentNode As System.Xml.XmlNode
		Dim currentAttribute As System.Xml.XmlAttribute
		For Each currentNode In listNodes
			mvarXMLElement.RemoveChild(currentNode)
		Next
		listNodes = Nothing
		currentNode = Nothing
		currentAttribute = Nothing
	End Sub
	''' <summary>
	''' Load root node
	''' </summary>
	Private Sub LoadNodes()

		mvarXMLElement = mvarXMLDOM.DocumentElement

	End Sub
	#Region "Properties"
	''' <summary>
	''' Read/Write. Reads or writes to ID attribute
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
	''' <summary>
	''' Read/Write. Reads or writes to Class attribute
	''' </summary>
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
	''' <summary>
	''' Read/Write. Reads or writes to Alias attribute
	''' </summary>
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
	''' Read/Write. Reads or writes to Key attribute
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
	''' Read/Write. Reads or writes to KeyCase attribute
	''' </summary>
	Public Property aKeyCase() As Object
		Get
			InitElement()
			aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
		End Get
		Set(ByVal Value As Object)
			'       Validate when setting value
			InitElement()
			Select Case Value
				Case "Title"
				Case "Lower"
				Case "Upper"
				Case "Mixed"
				Case Else
					' As in xEMRDocuments.aKeyCase, other values raise only when mvarSTValidations
					' is True and are otherwise written unchanged.
					If (mvarSTValidations) Then Call Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRDocumentsNamespace.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
			End Select

			mvarXMLElement.SetAttribute("KeyCase", Value)
		End Set
	End Property
	''' <summary>
	''' Read/Write. Reads or writes to Type attribute
	''' </summary>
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
	''' <summary>
	''' Read/Write. Reads or writes to Subtype attribute
	''' </summary>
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
	''' Read/Write. Reads or writes to href attribute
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
	''' Read/Write. Reads or writes the node's text value
	''' </summary>
	Public Property vString() As String
		Get
			InitElement()
			' InnerText joins the text of all descendants, so markup loaded from elsewhere reads
			' back without its tags.
			vString = mvarXMLElement.InnerText

		End Get
		Set(ByVal Value As String)
			'Checks for empty value
			InitElement()
			' Nothing counts as not empty and takes the InnerText path.
			If Not Value Is Nothing Then
				If (Value.Length = 0) Or (Value = "") Then
					mvarIsEmpty = True

				Else
					mvarIsEmpty = False
				End If
			Else
				mvarIsEmpty = False
			End If

			'sets node value
			If mvarIsEmpty Then
				' An empty string goes through InnerXml, which removes all child nodes. Other text
				' goes through InnerText, which escapes markup, so "a<b" is stored as "a&lt;b".
				mvarXMLElement.InnerXml = Value

			Else
				mvarXMLElement.InnerText = Value
			End If

		End Set
	End Property
	#End Region
End Class
''' <summary>
''' EMR Global XML Node Class
''' </summary>
Public Class xEMRGlobal
	''' <summary>
	''' Each instance keeps its own XmlDocument, and its only root is the element this class reads
	''' and writes.
	''' </summary>
	Private mvarNamespacePrefix As String	'The variable to hold the class namespace prefix
	Private mvarNamespace As String	'The variable to hold the namespace
	Private mvarClsNamespace As String	'The variable to hold the class namespace
	Private mvarClsSchemaName As String	'The variable to hold the class schema name
	Private mvarXMLElement As System.Xml.XmlElement	'The variable to hold node's XML element
	Private mvarXMLDOM As System.Xml.XmlDocument	'The variable to hold node's DOM
	Private mvarIsEmpty As Boolean	'The variable to hold if node value is empty
	Private iStatus As Integer
	''' <summary>
	''' Read only. Returns namespace of this node object
	''' </summary>
	Public ReadOnly Property ClsNamespace() As String
		Get
			ClsNamespace = mvarClsNamespace
		End Get
	End Property
	''' <summary>
	''' Read only. Returns namespace prefix of this node object
	''' </summary>
	Public ReadOnly Property NamespacePrefix() As String
		Get
			NamespacePrefix = mvarNamespacePrefix
		End Get
	End Property
	''' <summary>
	''' Inits a new Element into memory
	''' </summary>
	Private Sub InitElement()
		If mvarXMLElement Is Nothing Then
			If mvarNamespacePrefix = "" Then
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
			Else
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)

			End If
			' There is one root per document, so the element is created only once per instance.
			mvarXMLDOM.AppendChild(mvarXMLElement)
		End If
	End Sub
	''' <summary>
	''' Returns the node's XML DOM element
	''' </summary>
	Public ReadOnly Property xmlNode() As System.Xml.XmlElement
		Get
			' Child elements are removed but text and attributes are kept. The live element from
			' this DOM is returned.
			GenerateXML()
			xmlNode = mvarXMLElement
		End Get
	End Property
	''' <summary>
	''' Loads a node object from a DOM node
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
		Try
			With mvarXMLDOM
				If Not .DocumentElement Is Nothing Then
					.RemoveChild(.DocumentElement)
				End If
				If Not objXMLNode Is Nothing Then
					' The node is deep-copied into this DOM. A Nothing argument leaves the DOM
					' empty until the next property access.
					.AppendChild(.ImportNode(objXMLNode, True))
				End If
				LoadNodes()
			End With
			LoadXMLNode = True
		Catch oError As Exception

			' Any exception is swallowed and reported only as False.
			LoadXMLNode = False
		End Try
	End Function
	''' <summary>
	''' Class instance initialize
	''' </summary>
	Public Sub New()
		InitDOM()
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "Global"
	End Sub
	''' <summary>
	''' Inits a new DOM into memory
	''' </summary>
	Private Sub InitDOM()
		mvarXMLDOM = New System.Xml.XmlDocument
	End Sub
	''' <summary>
	''' Generates the XML DOM node from class
	''' </summary>
	Private Sub GenerateXML()
		InitElement()

		'Clear XML DOM node
		Dim listNodes As System.Xml.XmlNodeList = mvarXMLElement.SelectNodes("./*")
		Dim currentNode As System.Xml.XmlNode
		Dim currentAttribute As System.Xml.XmlAttribute
		For Each currentNode In listNodes
			mvarXMLElement.RemoveChild(currentNode)
		Next
		listNodes = Nothing
		currentNode = Nothing
		currentAttribute = Nothing
	End Sub
	''' <summary>
	''' Load root node
	''' </summary>
	Private Sub LoadNodes()

		mvarXMLElement = mvarXMLDOM.DocumentElement

	End Sub
	#Region "Properties"
	''' <summary>
	''' Read/Write. Reads or writes to ID attribute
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
	''' <summary>
	''' Read/Write. Reads or writes to Class attribute
	''' </summary>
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
	''' <summary>
	''' Read/Write. Reads or writes to Alias attribute
	''' </summary>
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
	''' Read/Write. Reads or writes to Key attribute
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
	''' Read/Write. Reads or writes to KeyCase attribute
	''' </summary>
	Public Property aKeyCase() As Object
		Get
			InitElement()
			aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
		End Get
		Set(ByVal Value As Object)
			'       Validate when setting value
			InitElement()
			Select Case Value
				Case "Title"
				Case "Lower"
				Case "Upper"
				Case "Mixed"
				Case Else
					' As in xEMRDocuments.aKeyCase, other values raise only when mvarSTValidations
					' is True and are otherwise written unchanged.
					If (mvarSTValidations) Then Call Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGlobal.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
			End Select

			mvarXMLElement.SetAttribute("KeyCase", Value)
		End Set
	End Property
	''' <summary>
	''' Read/Write. Reads or writes to Type attribute
	''' </summary>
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
	''' <summary>
	''' Read/Write. Reads or writes to Subtype attribute
	''' </summary>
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
	''' Read/Write. Reads or writes to href attribute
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
	''' Read/Write. Reads or writes the node's boolean value
	''' </summary>
	Public Property vBoolean() As System.Nullable(Of Boolean)
		Get
			InitElement()
			If mvarXMLElement.InnerText <> "" Then
				' XmlConvert.ToBoolean accepts "true", "false", "1" or "0" (lowercased first, so any
				' letter case reads), with surrounding whitespace. Other text, such as "yes", throws a
				' FormatException.
				vBoolean = System.Xml.XmlConvert.ToBoolean(LCase(mvarXMLElement.InnerText))

			Else
				' An element with no text reads as Nothing, not False.
				vBoolean = Nothing
			End If
		End Get
		Set(ByVal Value As System.Nullable(Of Boolean))
			InitElement()
			' mvarIsEmpty is never assigned in this class, so it stays False and the InnerText
			' branch runs.
			If Not Value.HasValue Then
				mvarXMLElement.InnerXml = ""
			ElseIf mvarIsEmpty Then
				' CStr gives "True" or "False", and LCase turns that into "true" or "false", which
				' the getter reads back. Value.Value is read only when Value has a value, and
				' Nothing clears the element above.
				mvarXMLElement.InnerXml = LCase(CStr(Value.Value))

			Else
				mvarXMLElement.InnerText = LCase(CStr(Value.Value))
			End If
		End Set
	End Property
	#End Region
End Class
