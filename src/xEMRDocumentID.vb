''' <summary>
''' Wraps one XML element, EMR:DocumentID, inside a private XmlDocument so callers can read and
''' write its attributes and text through properties. InitElement creates the element lazily on
''' first access and makes it the document root. LoadXMLNode can instead replace that root with an
''' imported copy of a caller's node and repoint the element field at it. Every accessor calls
''' InitElement first, so properties work in any order after construction. Reading xmlNode strips
''' child elements before handing out the live element, leaving its attributes and text. The three
''' classes that follow repeat this pattern for the element names DocumentTitle, DocumentCategory
''' and MedicalRecordNumber.
''' </summary>
Public Class xEMRDocumentID

	'Published properties
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	''' <summary>
	''' Namespace URI passed to CreateNode, so the element, and the EMR prefix on it, are bound to
	''' this URI.
	''' </summary>
	Private mvarClsNamespace As String
	''' <summary>
	''' Local name of the element, combined with the prefix as EMR:DocumentID whenever the prefix is
	''' not empty.
	''' </summary>
	Private mvarClsSchemaName As String
	''' <summary>
	''' The element every property acts on. It is Nothing until InitElement runs, and LoadXMLNode
	''' resets it to whatever root it loaded, which is Nothing when it is given Nothing.
	''' </summary>
	Private mvarXMLElement As System.Xml.XmlElement
	''' <summary>
	''' Private document that owns mvarXMLElement as its root, so it holds at most one wrapped
	''' element at a time.
	''' </summary>
	Private mvarXMLDOM As System.Xml.XmlDocument
	''' <summary>
	''' Set by the vString setter to choose between InnerXml and InnerText; it is true only for a
	''' zero-length string.
	''' </summary>
	Private mvarIsEmpty As Boolean

	'Local variables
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
	''' Creates the element only when none exists, so the repeated calls from every accessor keep
	''' reusing the same element. An empty prefix gives an unprefixed name, still in
	''' mvarClsNamespace.
	''' </summary>
	Private Sub InitElement()
		If mvarXMLElement Is Nothing Then
			If mvarNamespacePrefix = "" Then
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
			Else
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
			End If
			' Making the element the document root keeps it owned by mvarXMLDOM and lets
			' LoadXMLNode find and remove it through DocumentElement.
			mvarXMLDOM.AppendChild(mvarXMLElement)
		End If
	End Sub

	''' <summary>
	''' Returns the live element, not a copy, after GenerateXML has removed its child elements, so
	''' changes made through it show up in later property reads. It belongs to mvarXMLDOM, so a
	''' caller must import it before placing it in another XmlDocument.
	''' </summary>
	Public ReadOnly Property xmlNode() As System.Xml.XmlElement
		Get
			Call GenerateXML()
			xmlNode = mvarXMLElement
		End Get
	End Property

	''' <summary>
	''' Replaces the wrapped element with a deep copy of objXMLNode and leaves the caller's node
	''' unaltered. Passing Nothing only clears the root: mvarXMLElement becomes Nothing, and the
	''' next access builds a fresh empty element. Any exception from removing, importing or
	''' appending is swallowed and reported as False.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
		Try
			With mvarXMLDOM
				If Not (.DocumentElement Is Nothing) Then
					' A document can hold only one root element, so the old root must be removed
					' before the imported copy is appended.
					Call .RemoveChild(.DocumentElement)
				End If

				If Not (objXMLNode Is Nothing) Then
					Call .AppendChild(.ImportNode(objXMLNode, True))
				End If

				'load attributes and nodes
				Call LoadNodes()
			End With
			LoadXMLNode = True
		Catch objException As System.Exception
			LoadXMLNode = False
		End Try

	End Function

	''' <summary>
	''' Creates the empty document but not the element. The element appears on first property
	''' access, after the prefix and names set below are in place.
	''' </summary>
	Public Sub New()
		Call InitDOM()
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "DocumentID"
	End Sub

	Private Sub InitDOM()
		mvarXMLDOM = New System.Xml.XmlDocument
	End Sub

	Private Sub GenerateXML()
		Dim objNodeList As System.Xml.XmlNodeList 'BeginM3PSpace1
		Dim objChildNode As System.Xml.XmlNode
		Dim objAttribute As System.Xml.XmlAttribute

		'make sure we have a node to generate from
		Call InitElement()

		'clear out any previously loaded xml
		objNodeList = mvarXMLElement.SelectNodes("./*")
		For Each objChildNode In objNodeList
			Call mvarXMLElement.RemoveChild(objChildNode)
		Next objChildNode
		objNodeList = Nothing
		objChildNode = Nothing
		objAttribute = Nothing 'EndM3PSpace1
	End Sub

	''' <summary>
	''' Repoints mvarXMLElement at the document's current root, which is the imported copy or
	''' Nothing. Nothing is copied out, because every property reads the element directly.
	''' </summary>
	Private Sub LoadNodes()
		mvarXMLElement = mvarXMLDOM.DocumentElement

	End Sub

	''' <summary>
	''' Like the other attribute properties, the getter returns an empty string when the attribute
	''' is absent, and the setter converts the Object value to a String for SetAttribute.
	''' </summary>
	Public Property aID() As Object
		Get
			Call InitElement()
			aID = mvarXMLElement.GetAttribute("ID")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("ID", value)
		End Set
	End Property

	Public Property aClass() As Object
		Get
			Call InitElement()
			aClass = mvarXMLElement.GetAttribute("Class")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Class", value)
		End Set
	End Property

	Public Property aAlias() As Object
		Get
			Call InitElement()
			aAlias = mvarXMLElement.GetAttribute("Alias")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Alias", value)
		End Set
	End Property

	Public Property aKey() As Object
		Get
			Call InitElement()
			aKey = mvarXMLElement.GetAttribute("Key")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Key", value)
		End Set
	End Property

	Public Property aKeyCase() As Object
		Get
			Call InitElement()
			aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
		End Get
		Set(ByVal value As Object)
			Call InitElement()

			' Only the four listed values pass without a check. Any other value raises an error
			' when mvarSTValidations is true, and is otherwise stored anyway. Example: "Sentence"
			' with validation off is written as KeyCase="Sentence".
			Select Case value
				Case "Title", "Lower", "Upper", "Mixed"

				Case Else
					If mvarSTValidations Then
						Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRDocumentID.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
					End If
			End Select
			' Reached for listed values and, with validation off, for unlisted ones too. When
			' Err.Raise fires, the attribute keeps its previous value.
			mvarXMLElement.SetAttribute("KeyCase", value)
		End Set
	End Property

	Public Property aType() As Object 'BeginM3PProperty
		Get
			Call InitElement()
			aType = mvarXMLElement.GetAttribute("Type")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Type", value)
		End Set
	End Property

	Public Property aSubtype() As Object
		Get
			Call InitElement()
			aSubtype = mvarXMLElement.GetAttribute("Subtype")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Subtype", value)
		End Set
	End Property

	Public Property ahref() As Object
		Get
			Call InitElement()
			ahref = mvarXMLElement.GetAttribute("href")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("href", value)
		End Set
	End Property

	''' <summary>
	''' The getter returns InnerText, which joins the text of all descendants, so loaded child
	''' elements not yet stripped by xmlNode still add their text.
	''' </summary>
	Public Property vString() As String
		Get
			Call InitElement()
			vString = mvarXMLElement.InnerText
		End Get
		Set(ByVal Value As String)
			Call InitElement()

			'check for nothing or empty
			If Not Value Is Nothing Then
				If Value.Length = 0 Or Value = "" Then
					mvarIsEmpty = True
				Else
					mvarIsEmpty = False
				End If
			Else
				mvarIsEmpty = False
			End If

			' A zero-length value goes through InnerXml, which removes all children and leaves an
			' empty element. Any other value, including Nothing, goes through InnerText, which
			' replaces the children with one text node and escapes markup, so "a<b" serialises as
			' a&lt;b.
			If mvarIsEmpty Then
				mvarXMLElement.InnerXml = Value
			Else
				mvarXMLElement.InnerText = Value
			End If
		End Set
	End Property


End Class 'EndM3PClass


''' <summary>
''' Same wrapper as xEMRDocumentID for an element named DocumentTitle. Its members behave
''' identically apart from that name and the source string in the KeyCase error.
''' </summary>
Public Class xEMRDocumentTitle

	'Published properties
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	Private mvarXMLElement As System.Xml.XmlElement
	Private mvarXMLDOM As System.Xml.XmlDocument
	Private mvarIsEmpty As Boolean

	'Local variables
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
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
			Else
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
			End If
			' Appending a second root to the document would throw, which is why LoadXMLNode
			' removes the old root before importing.
			mvarXMLDOM.AppendChild(mvarXMLElement)
		End If
	End Sub

	Public ReadOnly Property xmlNode() As System.Xml.XmlElement
		Get
			Call GenerateXML()
			xmlNode = mvarXMLElement
		End Get
	End Property

	Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
		Try
			With mvarXMLDOM
				If Not (.DocumentElement Is Nothing) Then
					Call .RemoveChild(.DocumentElement)
				End If

				If Not (objXMLNode Is Nothing) Then
					' ImportNode with deep set to True copies attributes and all descendants into
					' mvarXMLDOM. Appending a node that cannot be a document root can throw here,
					' and the Catch turns that into False.
					Call .AppendChild(.ImportNode(objXMLNode, True))
				End If

				'load attributes and nodes
				Call LoadNodes()
			End With
			LoadXMLNode = True
		Catch objException As System.Exception
			LoadXMLNode = False
		End Try

	End Function

	Public Sub New()
		Call InitDOM()
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "DocumentTitle"
	End Sub

	Private Sub InitDOM()
		mvarXMLDOM = New System.Xml.XmlDocument
	End Sub

	Private Sub GenerateXML()
		Dim objNodeList As System.Xml.XmlNodeList 'BeginM3PSpace1
		Dim objChildNode As System.Xml.XmlNode
		Dim objAttribute As System.Xml.XmlAttribute

		'make sure we have a node to generate from
		Call InitElement()

		'clear out any previously loaded xml
		objNodeList = mvarXMLElement.SelectNodes("./*")
		For Each objChildNode In objNodeList
			Call mvarXMLElement.RemoveChild(objChildNode)
		Next objChildNode
		objNodeList = Nothing
		objChildNode = Nothing
		objAttribute = Nothing 'EndM3PSpace1
	End Sub

	Private Sub LoadNodes()
		mvarXMLElement = mvarXMLDOM.DocumentElement

	End Sub

	Public Property aID() As Object
		Get
			Call InitElement()
			aID = mvarXMLElement.GetAttribute("ID")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("ID", value)
		End Set
	End Property

	Public Property aClass() As Object
		Get
			Call InitElement()
			aClass = mvarXMLElement.GetAttribute("Class")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Class", value)
		End Set
	End Property

	Public Property aAlias() As Object
		Get
			Call InitElement()
			aAlias = mvarXMLElement.GetAttribute("Alias")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Alias", value)
		End Set
	End Property

	Public Property aKey() As Object
		Get
			Call InitElement()
			aKey = mvarXMLElement.GetAttribute("Key")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Key", value)
		End Set
	End Property

	Public Property aKeyCase() As Object
		Get
			Call InitElement()
			aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
		End Get
		Set(ByVal value As Object)
			Call InitElement()

			Select Case value
				Case "Title", "Lower", "Upper", "Mixed"

				Case Else
					If mvarSTValidations Then
						' The error names the property as .xEMRDocumentTitle.aKeyCase, and the
						' message uses LocalName, so it reads DocumentTitle without the EMR
						' prefix.
						Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRDocumentTitle.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
					End If
			End Select
			mvarXMLElement.SetAttribute("KeyCase", value)
		End Set
	End Property

	Public Property aType() As Object 'BeginM3PProperty
		Get
			Call InitElement()
			aType = mvarXMLElement.GetAttribute("Type")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Type", value)
		End Set
	End Property

	Public Property aSubtype() As Object
		Get
			Call InitElement()
			aSubtype = mvarXMLElement.GetAttribute("Subtype")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Subtype", value)
		End Set
	End Property

	Public Property ahref() As Object
		Get
			Call InitElement()
			ahref = mvarXMLElement.GetAttribute("href")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("href", value)
		End Set
	End Property

	Public Property vString() As String
		Get
			Call InitElement()
			' For a new instance given only vString "Note", this returns "Note". After loading a
			' node with nested elements, it returns their text joined together.
			vString = mvarXMLElement.InnerText
		End Get
		Set(ByVal Value As String)
			Call InitElement()

			'check for nothing or empty
			If Not Value Is Nothing Then
				If Value.Length = 0 Or Value = "" Then
					mvarIsEmpty = True
				Else
					mvarIsEmpty = False
				End If
			Else
				mvarIsEmpty = False
			End If

			If mvarIsEmpty Then
				mvarXMLElement.InnerXml = Value
			Else
				mvarXMLElement.InnerText = Value
			End If
		End Set
	End Property


End Class 'EndM3PClass


''' <summary>
''' Same wrapper for an element named DocumentCategory, with the same lazy creation, loading and
''' attribute handling as the classes above.
''' </summary>
Public Class xEMRDocumentCategory

	'Published properties
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	Private mvarXMLElement As System.Xml.XmlElement
	Private mvarXMLDOM As System.Xml.XmlDocument
	Private mvarIsEmpty As Boolean

	'Local variables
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
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
			Else
				' The prefix only forms the qualified name, while the URI comes from
				' mvarClsNamespace, so serialising the element declares xmlns:EMR with that URI.
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
			End If
			mvarXMLDOM.AppendChild(mvarXMLElement)
		End If
	End Sub

	Public ReadOnly Property xmlNode() As System.Xml.XmlElement
		Get
			' Reading xmlNode twice has no further effect, because the second GenerateXML finds no
			' child elements left to remove.
			Call GenerateXML()
			xmlNode = mvarXMLElement
		End Get
	End Property

	Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
		Try
			With mvarXMLDOM
				If Not (.DocumentElement Is Nothing) Then
					Call .RemoveChild(.DocumentElement)
				End If

				If Not (objXMLNode Is Nothing) Then
					Call .AppendChild(.ImportNode(objXMLNode, True))
				End If

				'load attributes and nodes
				Call LoadNodes()
			End With
			' True means the document was replaced, even when objXMLNode was Nothing and the
			' wrapper is now empty.
			LoadXMLNode = True
		Catch objException As System.Exception
			LoadXMLNode = False
		End Try

	End Function

	Public Sub New()
		Call InitDOM()
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "DocumentCategory"
	End Sub

	Private Sub InitDOM()
		mvarXMLDOM = New System.Xml.XmlDocument
	End Sub

	Private Sub GenerateXML()
		Dim objNodeList As System.Xml.XmlNodeList 'BeginM3PSpace1
		Dim objChildNode As System.Xml.XmlNode
		Dim objAttribute As System.Xml.XmlAttribute

		'make sure we have a node to generate from
		Call InitElement()

		'clear out any previously loaded xml
		objNodeList = mvarXMLElement.SelectNodes("./*")
		For Each objChildNode In objNodeList
			Call mvarXMLElement.RemoveChild(objChildNode)
		Next objChildNode
		objNodeList = Nothing
		objChildNode = Nothing
		objAttribute = Nothing 'EndM3PSpace1
	End Sub

	Private Sub LoadNodes()
		mvarXMLElement = mvarXMLDOM.DocumentElement

	End Sub

	''' <summary>
	''' Setting an attribute creates the element first if needed, so a new instance can be filled in
	''' without calling LoadXMLNode.
	''' </summary>
	Public Property aID() As Object
		Get
			Call InitElement()
			aID = mvarXMLElement.GetAttribute("ID")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("ID", value)
		End Set
	End Property

	Public Property aClass() As Object
		Get
			Call InitElement()
			aClass = mvarXMLElement.GetAttribute("Class")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Class", value)
		End Set
	End Property

	Public Property aAlias() As Object
		Get
			Call InitElement()
			aAlias = mvarXMLElement.GetAttribute("Alias")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Alias", value)
		End Set
	End Property

	Public Property aKey() As Object
		Get
			Call InitElement()
			aKey = mvarXMLElement.GetAttribute("Key")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Key", value)
		End Set
	End Property

	Public Property aKeyCase() As Object
		Get
			Call InitElement()
			aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
		End Get
		Set(ByVal value As Object)
			Call InitElement()

			Select Case value
				Case "Title", "Lower", "Upper", "Mixed"

				Case Else
					If mvarSTValidations Then
						Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRDocumentCategory.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
					End If
			End Select
			mvarXMLElement.SetAttribute("KeyCase", value)
		End Set
	End Property

	Public Property aType() As Object 'BeginM3PProperty
		Get
			Call InitElement()
			aType = mvarXMLElement.GetAttribute("Type")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Type", value)
		End Set
	End Property

	Public Property aSubtype() As Object
		Get
			Call InitElement()
			aSubtype = mvarXMLElement.GetAttribute("Subtype")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Subtype", value)
		End Set
	End Property

	Public Property ahref() As Object
		Get
			Call InitElement()
			ahref = mvarXMLElement.GetAttribute("href")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("href", value)
		End Set
	End Property

	Public Property vString() As String
		Get
			Call InitElement()
			vString = mvarXMLElement.InnerText
		End Get
		Set(ByVal Value As String)
			Call InitElement()

			'check for nothing or empty
			If Not Value Is Nothing Then
				' The branch is chosen by length alone, so a single space counts as non-empty and
				' is stored as a text node.
				If Value.Length = 0 Or Value = "" Then
					mvarIsEmpty = True
				Else
					mvarIsEmpty = False
				End If
			Else
				mvarIsEmpty = False
			End If

			If mvarIsEmpty Then
				mvarXMLElement.InnerXml = Value
			Else
				mvarXMLElement.InnerText = Value
			End If
		End Set
	End Property


End Class 'EndM3PClass

''' <summary>
''' Same wrapper for an element named MedicalRecordNumber. Text goes through vString and attributes
''' through the a-prefixed properties, as in the classes above.
''' </summary>
Public Class xEMRMedicalRecordNumber

	'Published properties
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	Private mvarXMLElement As System.Xml.XmlElement
	Private mvarXMLDOM As System.Xml.XmlDocument
	Private mvarIsEmpty As Boolean

	'Local variables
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
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
			Else
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
			End If
			mvarXMLDOM.AppendChild(mvarXMLElement)
		End If
	End Sub

	Public ReadOnly Property xmlNode() As System.Xml.XmlElement
		Get
			Call GenerateXML()
			xmlNode = mvarXMLElement
		End Get
	End Property

	''' <summary>
	''' Any root node is accepted: nothing checks that the imported element is a MedicalRecordNumber
	''' in mvarClsNamespace, so later reads and writes act on whatever was loaded.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
		Try
			With mvarXMLDOM
				If Not (.DocumentElement Is Nothing) Then
					Call .RemoveChild(.DocumentElement)
				End If

				If Not (objXMLNode Is Nothing) Then
					Call .AppendChild(.ImportNode(objXMLNode, True))
				End If

				'load attributes and nodes
				Call LoadNodes()
			End With
			LoadXMLNode = True
		Catch objException As System.Exception
			LoadXMLNode = False
		End Try

	End Function

	Public Sub New()
		Call InitDOM()
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "MedicalRecordNumber"
	End Sub

	Private Sub InitDOM()
		mvarXMLDOM = New System.Xml.XmlDocument
	End Sub

	Private Sub GenerateXML()
		Dim objNodeList As System.Xml.XmlNodeList 'BeginM3PSpace1
		Dim objChildNode As System.Xml.XmlNode
		Dim objAttribute As System.Xml.XmlAttribute

		'make sure we have a node to generate from
		Call InitElement()

		'clear out any previously loaded xml
		objNodeList = mvarXMLElement.SelectNodes("./*")
		For Each objChildNode In objNodeList
			Call mvarXMLElement.RemoveChild(objChildNode)
		Next objChildNode
		objNodeList = Nothing
		objChildNode = Nothing
		objAttribute = Nothing 'EndM3PSpace1
	End Sub

	Private Sub LoadNodes()
		' Once this is not Nothing, InitElement skips creation, so the properties act on the
		' loaded copy rather than on a new element.
		mvarXMLElement = mvarXMLDOM.DocumentElement

	End Sub

	Public Property aID() As Object
		Get
			Call InitElement()
			aID = mvarXMLElement.GetAttribute("ID")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("ID", value)
		End Set
	End Property

	Public Property aClass() As Object
		Get
			Call InitElement()
			aClass = mvarXMLElement.GetAttribute("Class")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Class", value)
		End Set
	End Property

	Public Property aAlias() As Object
		Get
			Call InitElement()
			aAlias = mvarXMLElement.GetAttribute("Alias")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Alias", value)
		End Set
	End Property

	Public Property aKey() As Object
		Get
			Call InitElement()
			aKey = mvarXMLElement.GetAttribute("Key")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Key", value)
		End Set
	End Property

	Public Property aKeyCase() As Object
		Get
			Call InitElement()
			aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
		End Get
		Set(ByVal value As Object)
			Call InitElement()

			Select Case value
				Case "Title", "Lower", "Upper", "Mixed"

				Case Else
					If mvarSTValidations Then
						' The error names the property as .xEMRMedicalRecordNumber.aKeyCase,
						' letting a handler tell which wrapper rejected the value.
						Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRMedicalRecordNumber.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
					End If
			End Select
			mvarXMLElement.SetAttribute("KeyCase", value)
		End Set
	End Property

	Public Property aType() As Object 'BeginM3PProperty
		Get
			Call InitElement()
			aType = mvarXMLElement.GetAttribute("Type")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Type", value)
		End Set
	End Property

	Public Property aSubtype() As Object
		Get
			Call InitElement()
			aSubtype = mvarXMLElement.GetAttribute("Subtype")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Subtype", value)
		End Set
	End Property

	Public Property ahref() As Object
		Get
			Call InitElement()
			ahref = mvarXMLElement.GetAttribute("href")
		End Get
		Set(ByVal value As Object)
			Call InitElement()
			' The href value is stored verbatim as a string; nothing here checks or resolves it.
			mvarXMLElement.SetAttribute("href", value)
		End Set
	End Property

	Public Property vString() As String
		Get
			Call InitElement()
			vString = mvarXMLElement.InnerText
		End Get
		Set(ByVal Value As String)
			Call InitElement()

			'check for nothing or empty
			If Not Value Is Nothing Then
				If Value.Length = 0 Or Value = "" Then
					mvarIsEmpty = True
				Else
					mvarIsEmpty = False
				End If
			Else
				mvarIsEmpty = False
			End If

			' mvarIsEmpty keeps the result of the last assignment, but only this setter reads it.
			If mvarIsEmpty Then
				mvarXMLElement.InnerXml = Value
			Else
				mvarXMLElement.InnerText = Value
			End If
		End Set
	End Property


End Class 'EndM3PClass
