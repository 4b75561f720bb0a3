' Four wrapper classes each keep a private XmlDocument that holds one root element in a fixed
' namespace with the "EMR" prefix, named DocumentProcedures, Document, Extension or HasAudio.
' Every property accessor first calls InitElement, which creates and appends that root only when
' none is cached, so a new instance can have its properties set in any order. LoadXMLNode swaps
' the root for an imported deep copy of a caller's node, and LoadNodes repoints the cached element
' at it, so later reads and writes act on the copy. The xmlNode getter strips child elements from
' the root before returning it, and attributes and text survive. Three classes carry text content
' through vString, while xEMRHasAudio carries an optional Boolean through vBoolean.
Option Explicit

''' <summary>
''' All state lives in mvarXMLDOM and the cached root mvarXMLElement. The string fields only decide
''' how that root is named.
''' </summary>
Public Class xEMRDocumentProcedures

	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	''' <summary>
	''' Cached root of mvarXMLDOM. It is Nothing until InitElement or LoadXMLNode sets it, and it
	''' becomes Nothing again if LoadXMLNode is given Nothing.
	''' </summary>
	Private mvarXMLElement As System.Xml.XmlElement
	Private mvarXMLDOM As System.Xml.XmlDocument
	''' <summary>
	''' Only vString's setter assigns this, and it is True just after an empty string was written.
	''' It picks InnerXml or InnerText in that setter.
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
	''' Lazily builds the root. With prefix "EMR" and schema name "DocumentProcedures" the qualified
	''' name is EMR:DocumentProcedures in mvarClsNamespace, and an empty prefix gives an unprefixed
	''' name. It acts only when nothing is cached, so it never tries to append a second root, which
	''' XmlDocument would reject.
	''' </summary>
	Private Sub InitElement()
		If mvarXMLElement Is Nothing Then
			If mvarNamespacePrefix = "" Then
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
			Else
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
			End If
			' Appending makes the element the DocumentElement, which is what LoadXMLNode removes
			' before loading.
			mvarXMLDOM.AppendChild(mvarXMLElement)
		End If
	End Sub

	''' <summary>
	''' Each read runs GenerateXML first, so the element handed out has no child elements. It is the
	''' live root, not a copy, so edits by the caller change this object's state.
	''' </summary>
	Public ReadOnly Property xmlNode() As System.Xml.XmlElement
		Get
			GenerateXML()
			xmlNode = mvarXMLElement
		End Get
	End Property

	''' <summary>
	''' Returns True when the swap completes and False if any step throws, so callers see no
	''' exception. The incoming node's name and namespace are not compared with this class's schema
	''' name.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
		Try

			With mvarXMLDOM

				If Not .DocumentElement Is Nothing Then
					' The old root has to go first because a document accepts only one element
					' child, and appending a second would throw.
					.RemoveChild(.DocumentElement)
				End If
				If Not (objXMLNode Is Nothing) Then
					' ImportNode with deep set to True copies the node and all its descendants
					' into this document. The caller's node stays in its own document, untouched.
					.AppendChild(.ImportNode(objXMLNode, True))
				End If

				' Repoints the cache at the new root. When objXMLNode was Nothing this yields
				' Nothing, so the next accessor's InitElement creates a fresh, empty root.
				LoadNodes()

			End With

			LoadXMLNode = True
		Catch ex As Exception
			LoadXMLNode = False
		End Try
	End Function

	''' <summary>
	''' InitDOM must come first because InitElement creates nodes through mvarXMLDOM. The root
	''' itself is not built here but on first property access.
	''' </summary>
	Public Sub New()
		InitDOM()
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "DocumentProcedures"
	End Sub

	Private Sub InitDOM()
		mvarXMLDOM = New System.Xml.XmlDocument
	End Sub

	Private Sub GenerateXML()

		Dim xnlChildren As System.Xml.XmlNodeList

		Dim xnToDelete As System.Xml.XmlNode
		Dim xnReplacement As System.Xml.XmlNode
		Dim xaDeleteChildren As System.Xml.XmlAttribute

		InitElement()

		xnlChildren = mvarXMLElement.SelectNodes("./*")
		For Each xnToDelete In xnlChildren
			mvarXMLElement.RemoveChild(xnToDelete)
		Next
		xnlChildren = Nothing
		xnReplacement = Nothing
		xaDeleteChildren = Nothing

	End Sub

	Private Sub LoadNodes()
		mvarXMLElement = mvarXMLDOM.DocumentElement
	End Sub

	''' <summary>
	''' The attribute accessors share one pattern. The setter converts with CStr, so 42 is stored as
	''' "42", and the getter returns a String, which is empty when the attribute is absent.
	''' </summary>
	Public Property aID() As Object
		Get
			InitElement()
			aID = mvarXMLElement.GetAttribute(CStr("ID"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("ID"), CStr(Value))
		End Set
	End Property

	Public Property aClass() As Object
		Get
			InitElement()
			aClass = mvarXMLElement.GetAttribute(CStr("Class"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("Class"), CStr(Value))
		End Set
	End Property

	Public Property aAlias() As Object
		Get
			InitElement()
			aAlias = mvarXMLElement.GetAttribute(CStr("Alias"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("Alias"), CStr(Value))
		End Set
	End Property

	Public Property aKey() As Object
		Get
			InitElement()
			aKey = mvarXMLElement.GetAttribute(CStr("Key"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("Key"), CStr(Value))
		End Set
	End Property

	Public Property aKeyCase() As Object
		Get
			InitElement()
			aKeyCase = mvarXMLElement.GetAttribute(CStr("KeyCase"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			' Title, Lower, Upper and Mixed pass without action. Any other value raises an error
			' only when mvarSTValidations is true, and otherwise it is stored as given.
			Select Case Value
				Case "Title" 'Do nothing
				Case "Lower" 'Do nothing
				Case "Upper" 'Do nothing
				Case "Mixed" 'Do nothing
				Case Else
					If mvarSTValidations Then
						Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRDocumentProcedures.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
					End If
			End Select
			' Reached for accepted values, and for unlisted ones whenever no error was raised
			' above.
			mvarXMLElement.SetAttribute(CStr("KeyCase"), CStr(Value))
		End Set
	End Property

	Public Property aType() As Object
		Get
			InitElement()
			aType = mvarXMLElement.GetAttribute(CStr("Type"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("Type"), CStr(Value))
		End Set
	End Property

	Public Property aSubtype() As Object
		Get
			InitElement()
			aSubtype = mvarXMLElement.GetAttribute(CStr("Subtype"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("Subtype"), CStr(Value))
		End Set
	End Property

	Public Property ahref() As Object
		Get
			InitElement()
			ahref = mvarXMLElement.GetAttribute(CStr("href"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("href"), CStr(Value))
		End Set
	End Property


	Public Property vString() As String
		Get
			InitElement()
			' InnerText joins all descendant text, so text inside any loaded child elements is
			' included in the result.
			vString = mvarXMLElement.InnerText
		End Get
		Set(ByVal Value As String)
			InitElement()
			If Not Value Is Nothing Then
				' Only a non-null empty string sets the flag. Nothing and non-empty strings both
				' leave it False and take the InnerText branch.
				If Value.Length = 0 Or Value = "" Then
					mvarIsEmpty = True
				Else
					mvarIsEmpty = False
				End If
			Else
				mvarIsEmpty = False
			End If
			If mvarIsEmpty Then
				' Value is the empty string here, and assigning it to InnerXml removes every child
				' node of the root.
				mvarXMLElement.InnerXml = Value
			Else
				' InnerText stores the value as one text node with markup escaped, so "a<b" is
				' kept as literal text rather than parsed, and it replaces any existing children.
				mvarXMLElement.InnerText = Value
			End If
		End Set
	End Property

End Class

''' <summary>
''' Same layout and behaviour as xEMRDocumentProcedures. Only the root name Document and the error
''' source text differ.
''' </summary>
Public Class xEMRDocument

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
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
			Else
				' With the "EMR" prefix this yields EMR:Document in mvarClsNamespace.
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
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

				If Not .DocumentElement Is Nothing Then
					' Removing the existing root before appending keeps the document to a single
					' element child.
					.RemoveChild(.DocumentElement)
				End If
				If Not (objXMLNode Is Nothing) Then
					.AppendChild(.ImportNode(objXMLNode, True))
				End If

				' After a load, InitElement sees a cached element and does not create another,
				' unless the load left the cache Nothing.
				LoadNodes()

			End With

			LoadXMLNode = True
		Catch ex As Exception
			LoadXMLNode = False
		End Try
	End Function

	Public Sub New()
		InitDOM()
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		' This name becomes the local part of the root created on first access.
		mvarClsSchemaName = "Document"
	End Sub

	Private Sub InitDOM()
		mvarXMLDOM = New System.Xml.XmlDocument
	End Sub

	Private Sub GenerateXML()

		Dim xnlChildren As System.Xml.XmlNodeList

		Dim xnToDelete As System.Xml.XmlNode
		Dim xnReplacement As System.Xml.XmlNode
		Dim xaDeleteChildren As System.Xml.XmlAttribute

		InitElement()

		' Clears element children only, so the returned node keeps its attributes and any text
		' written through vString.
		xnlChildren = mvarXMLElement.SelectNodes("./*")
		For Each xnToDelete In xnlChildren
			mvarXMLElement.RemoveChild(xnToDelete)
		Next
		xnlChildren = Nothing
		xnReplacement = Nothing
		xaDeleteChildren = Nothing

	End Sub

	Private Sub LoadNodes()
		mvarXMLElement = mvarXMLDOM.DocumentElement
	End Sub

	Public Property aID() As Object
		Get
			InitElement()
			aID = mvarXMLElement.GetAttribute(CStr("ID"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			' CStr(Value) throws if Value cannot be converted to a string, and the attribute is
			' then left unchanged.
			mvarXMLElement.SetAttribute(CStr("ID"), CStr(Value))
		End Set
	End Property

	Public Property aClass() As Object
		Get
			InitElement()
			aClass = mvarXMLElement.GetAttribute(CStr("Class"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("Class"), CStr(Value))
		End Set
	End Property

	Public Property aAlias() As Object
		Get
			InitElement()
			aAlias = mvarXMLElement.GetAttribute(CStr("Alias"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("Alias"), CStr(Value))
		End Set
	End Property

	Public Property aKey() As Object
		Get
			InitElement()
			aKey = mvarXMLElement.GetAttribute(CStr("Key"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("Key"), CStr(Value))
		End Set
	End Property

	Public Property aKeyCase() As Object
		Get
			InitElement()
			aKeyCase = mvarXMLElement.GetAttribute(CStr("KeyCase"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			Select Case Value
				Case "Title" 'Do nothing
				Case "Lower" 'Do nothing
				Case "Upper" 'Do nothing
				Case "Mixed" 'Do nothing
				Case Else
					If mvarSTValidations Then
						' The source argument names this class, so a raised error shows which
						' wrapper rejected the KeyCase value.
						Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRDocument.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
					End If
			End Select
			mvarXMLElement.SetAttribute(CStr("KeyCase"), CStr(Value))
		End Set
	End Property

	Public Property aType() As Object
		Get
			InitElement()
			aType = mvarXMLElement.GetAttribute(CStr("Type"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("Type"), CStr(Value))
		End Set
	End Property

	Public Property aSubtype() As Object
		Get
			InitElement()
			aSubtype = mvarXMLElement.GetAttribute(CStr("Subtype"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("Subtype"), CStr(Value))
		End Set
	End Property

	Public Property ahref() As Object
		Get
			InitElement()
			ahref = mvarXMLElement.GetAttribute(CStr("href"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("href"), CStr(Value))
		End Set
	End Property


	Public Property vString() As String
		Get
			InitElement()
			vString = mvarXMLElement.InnerText
		End Get
		Set(ByVal Value As String)
			InitElement()
			If Not Value Is Nothing Then
				' For a non-null string the two tests agree, so either one alone marks the empty
				' case.
				If Value.Length = 0 Or Value = "" Then
					mvarIsEmpty = True
				Else
					mvarIsEmpty = False
				End If
			Else
				mvarIsEmpty = False
			End If
			If mvarIsEmpty Then
				' Clearing through InnerXml empties the root, and vString then reads back as an
				' empty string.
				mvarXMLElement.InnerXml = Value
			Else
				mvarXMLElement.InnerText = Value
			End If
		End Set
	End Property

End Class

''' <summary>
''' A third wrapper built the same way, whose root is Extension in the same namespace.
''' </summary>
Public Class xEMRExtension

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
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
			Else
				' For this class the qualified name is EMR:Extension.
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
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

				If Not .DocumentElement Is Nothing Then
					.RemoveChild(.DocumentElement)
				End If
				If Not (objXMLNode Is Nothing) Then
					' The imported copy becomes the document element, and LoadNodes caches it for
					' the accessors below.
					.AppendChild(.ImportNode(objXMLNode, True))
				End If

				LoadNodes()

			End With

			LoadXMLNode = True
		Catch ex As Exception
			' Any exception, including one from ImportNode on a node type it cannot import, ends
			' up as False here.
			LoadXMLNode = False
		End Try
	End Function

	Public Sub New()
		InitDOM()
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		' The schema name is used only when InitElement builds a root, and never to check a loaded
		' one.
		mvarClsSchemaName = "Extension"
	End Sub

	Private Sub InitDOM()
		mvarXMLDOM = New System.Xml.XmlDocument
	End Sub

	Private Sub GenerateXML()

		Dim xnlChildren As System.Xml.XmlNodeList

		Dim xnToDelete As System.Xml.XmlNode
		Dim xnReplacement As System.Xml.XmlNode
		Dim xaDeleteChildren As System.Xml.XmlAttribute

		InitElement()

		xnlChildren = mvarXMLElement.SelectNodes("./*")
		' Each listed child is removed from the root, so a later SelectNodes on the returned
		' element finds no child elements.
		For Each xnToDelete In xnlChildren
			mvarXMLElement.RemoveChild(xnToDelete)
		Next
		xnlChildren = Nothing
		xnReplacement = Nothing
		xaDeleteChildren = Nothing

	End Sub

	Private Sub LoadNodes()
		mvarXMLElement = mvarXMLDOM.DocumentElement
	End Sub

	Public Property aID() As Object
		Get
			InitElement()
			aID = mvarXMLElement.GetAttribute(CStr("ID"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("ID"), CStr(Value))
		End Set
	End Property

	Public Property aClass() As Object
		Get
			InitElement()
			aClass = mvarXMLElement.GetAttribute(CStr("Class"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("Class"), CStr(Value))
		End Set
	End Property

	Public Property aAlias() As Object
		Get
			InitElement()
			aAlias = mvarXMLElement.GetAttribute(CStr("Alias"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("Alias"), CStr(Value))
		End Set
	End Property

	Public Property aKey() As Object
		Get
			InitElement()
			aKey = mvarXMLElement.GetAttribute(CStr("Key"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("Key"), CStr(Value))
		End Set
	End Property

	Public Property aKeyCase() As Object
		Get
			InitElement()
			aKeyCase = mvarXMLElement.GetAttribute(CStr("KeyCase"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			Select Case Value
				Case "Title" 'Do nothing
				Case "Lower" 'Do nothing
				Case "Upper" 'Do nothing
				Case "Mixed" 'Do nothing
				Case Else
					If mvarSTValidations Then
						' The source text names xEMRExtension to tell its errors apart from the
						' matching property in the other wrappers.
						Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRExtension.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
					End If
			End Select
			mvarXMLElement.SetAttribute(CStr("KeyCase"), CStr(Value))
		End Set
	End Property

	Public Property aType() As Object
		Get
			InitElement()
			aType = mvarXMLElement.GetAttribute(CStr("Type"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("Type"), CStr(Value))
		End Set
	End Property

	Public Property aSubtype() As Object
		Get
			InitElement()
			aSubtype = mvarXMLElement.GetAttribute(CStr("Subtype"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("Subtype"), CStr(Value))
		End Set
	End Property

	Public Property ahref() As Object
		Get
			InitElement()
			ahref = mvarXMLElement.GetAttribute(CStr("href"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("href"), CStr(Value))
		End Set
	End Property


	Public Property vString() As String
		Get
			InitElement()
			vString = mvarXMLElement.InnerText
		End Get
		Set(ByVal Value As String)
			InitElement()
			If Not Value Is Nothing Then
				' An empty string clears the element, and a non-empty string replaces its content
				' with escaped text.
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

End Class

''' <summary>
''' Same lazy root and load behaviour as the classes above, but the content is an optional Boolean
''' exposed by vBoolean instead of a string.
''' </summary>
Public Class xEMRHasAudio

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
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
			Else
				' The qualified name is EMR:HasAudio in the shared namespace.
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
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

				If Not .DocumentElement Is Nothing Then
					.RemoveChild(.DocumentElement)
				End If
				If Not (objXMLNode Is Nothing) Then
					.AppendChild(.ImportNode(objXMLNode, True))
				End If

				LoadNodes()

			End With

			LoadXMLNode = True
		Catch ex As Exception
			LoadXMLNode = False
		End Try
	End Function

	Public Sub New()
		InitDOM()
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		' The root local name is HasAudio, the element whose text holds the Boolean.
		mvarClsSchemaName = "HasAudio"
	End Sub

	Private Sub InitDOM()
		mvarXMLDOM = New System.Xml.XmlDocument
	End Sub

	Private Sub GenerateXML()

		Dim xnlChildren As System.Xml.XmlNodeList

		Dim xnToDelete As System.Xml.XmlNode
		Dim xnReplacement As System.Xml.XmlNode
		Dim xaDeleteChildren As System.Xml.XmlAttribute

		InitElement()

		xnlChildren = mvarXMLElement.SelectNodes("./*")
		' Removing child elements leaves the Boolean text node in place, so xmlNode still carries
		' the value.
		For Each xnToDelete In xnlChildren
			mvarXMLElement.RemoveChild(xnToDelete)
		Next
		xnlChildren = Nothing
		xnReplacement = Nothing
		xaDeleteChildren = Nothing

	End Sub

	Private Sub LoadNodes()
		mvarXMLElement = mvarXMLDOM.DocumentElement
	End Sub

	Public Property aID() As Object
		Get
			InitElement()
			aID = mvarXMLElement.GetAttribute(CStr("ID"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("ID"), CStr(Value))
		End Set
	End Property

	Public Property aClass() As Object
		Get
			InitElement()
			aClass = mvarXMLElement.GetAttribute(CStr("Class"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("Class"), CStr(Value))
		End Set
	End Property

	Public Property aAlias() As Object
		Get
			InitElement()
			aAlias = mvarXMLElement.GetAttribute(CStr("Alias"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("Alias"), CStr(Value))
		End Set
	End Property

	Public Property aKey() As Object
		Get
			InitElement()
			aKey = mvarXMLElement.GetAttribute(CStr("Key"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("Key"), CStr(Value))
		End Set
	End Property

	Public Property aKeyCase() As Object
		Get
			InitElement()
			aKeyCase = mvarXMLElement.GetAttribute(CStr("KeyCase"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			Select Case Value
				Case "Title" 'Do nothing
				Case "Lower" 'Do nothing
				Case "Upper" 'Do nothing
				Case "Mixed" 'Do nothing
				Case Else
					If mvarSTValidations Then
						' The error source names xEMRHasAudio and the message includes the root's
						' local name, HasAudio.
						Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRHasAudio.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
					End If
			End Select
			mvarXMLElement.SetAttribute(CStr("KeyCase"), CStr(Value))
		End Set
	End Property

	Public Property aType() As Object
		Get
			InitElement()
			aType = mvarXMLElement.GetAttribute(CStr("Type"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("Type"), CStr(Value))
		End Set
	End Property

	Public Property aSubtype() As Object
		Get
			InitElement()
			aSubtype = mvarXMLElement.GetAttribute(CStr("Subtype"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("Subtype"), CStr(Value))
		End Set
	End Property

	Public Property ahref() As Object
		Get
			InitElement()
			ahref = mvarXMLElement.GetAttribute(CStr("href"))
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute(CStr("href"), CStr(Value))
		End Set
	End Property


	''' <summary>
	''' Maps the root's text to a nullable Boolean, where empty content is Nothing and anything else
	''' is parsed.
	''' </summary>
	Public Property vBoolean() As Boolean?
		Get
			InitElement()
			' Empty text, including that of a freshly created root, reads as Nothing rather than
			' False.
			If mvarXMLElement.InnerText <> "" Then
				' XmlConvert.ToBoolean accepts "true", "false", "1" or "0" (lowercased first, so
				' any letter case reads) and throws FormatException on anything else, such as "yes".
				vBoolean = System.Xml.XmlConvert.ToBoolean(LCase(mvarXMLElement.InnerText))
			Else
				vBoolean = Nothing
			End If
		End Get
		Set(value As Boolean?)
			InitElement()
			' Nothing clears all children, so the next read sees empty text and returns Nothing.
			If Not value.HasValue Then
				mvarXMLElement.InnerXml = ""
			ElseIf mvarIsEmpty Then
				mvarXMLElement.InnerXml = LCase(CStr(value.Value))
			Else
				' CStr(True) gives "True", which is lowercased to "true", and the getter reads
				' that back as True. False round-trips the same way through "false".
				mvarXMLElement.InnerText = LCase(CStr(value.Value))
			End If
		End Set
	End Property

End Class
