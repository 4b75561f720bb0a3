' Each of the three classes below wraps one XML element held as the single root of its own private
' XmlDocument, exposing its attributes and text content as properties. InitElement creates that
' root lazily, qualified as EMR plus the class's schema name in the class namespace, and every
' property accessor calls it first, so a new object can be used without loading anything.
' LoadXMLNode swaps the root for a deep copy of a caller's node and repoints the cached element at
' it, while xmlNode strips child elements and then hands out the live root. Transcription and
' Signature carry a boolean as text content, Transcriptionist a string.
Option Explicit On
Imports System.Xml


''' <summary>
''' Wrapper whose root element is named Transcription, with string attributes and a nullable boolean
''' held as the element's text.
''' </summary>
Public Class xEMRTranscription
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	''' <summary>
	''' Cached root element that every accessor reads and writes; it stays Nothing until InitElement
	''' creates it or LoadXMLNode points it at an imported node.
	''' </summary>
	Private mvarXMLElement As XmlElement
	''' <summary>
	''' Owner document; the root must be created by it, and it never holds more than that one
	''' element.
	''' </summary>
	Private mvarXMLDOM As XmlDocument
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
	''' <summary>
	''' Does nothing when a root is already cached, so repeated calls from accessors are cheap and
	''' keep the same element. With prefix "EMR" the qualified name is "EMR:Transcription", which
	''' serializes with an xmlns:EMR declaration for the class namespace; an empty prefix would give
	''' an unprefixed name in the same namespace.
	''' </summary>
	Private Sub InitElement()
		' Initialize an internal element as required by most methods
		If mvarXMLElement Is Nothing Then
			If (mvarNamespacePrefix = "") Then
				mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
			Else
				mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
			End If
			' Appending makes the new element the document element. The cache is Nothing only
			' while the document has no element, so this append never meets an existing root.
			mvarXMLDOM.AppendChild(mvarXMLElement)
		End If
	End Sub
	''' <summary>
	''' Returns the live element rather than a copy, so changes the caller makes to it change this
	''' object. Only attributes and text content remain after GenerateXML runs.
	''' </summary>
	Public ReadOnly Property xmlNode() As XmlElement
		Get
			' Generate the XML into the DOM
			GenerateXML()
			' Return the node
			Return mvarXMLElement
		End Get
	End Property
	''' <summary>
	''' ImportNode with deep set to True copies the node and its subtree into this document, leaving
	''' the caller's node in its own tree. Passing Nothing just clears the root, and the next
	''' accessor then builds a fresh empty one. Any exception is swallowed and reported as False.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
		Try
			' Load the XML from an external node
			With mvarXMLDOM
				' The old root has to be removed before the append, because a document accepts
				' only one document element and a second AppendChild would throw.
				If Not .DocumentElement Is Nothing Then .RemoveChild(.DocumentElement)
				If Not objXMLNode Is Nothing Then .AppendChild((.ImportNode(objXMLNode, True)))
				' Reload the XMLDOM
				LoadNodes()
			End With
			LoadXMLNode = True
		Catch objException As Exception
			LoadXMLNode = False
		End Try

	End Function
	''' <summary>
	''' InitDOM runs first and the naming fields are set before any accessor can call InitElement,
	''' which reads the prefix, schema name and class namespace.
	''' </summary>
	Public Sub New()
		MyBase.New()
		InitDOM()
		' Set internal property values
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "Transcription"
	End Sub
	Private Sub InitDOM()
		mvarXMLDOM = New XmlDocument()
	End Sub
	Private Sub GenerateXML()
		InitElement()
		Dim objXMLNodes As XmlNodeList = mvarXMLElement.SelectNodes("./*")
		Dim objXMLNode As XmlNode
		For Each objXMLNode In objXMLNodes
			' Delete it from the parent node
			mvarXMLElement.RemoveChild(objXMLNode)
		Next
		objXMLNodes = Nothing
		' Clean up
		objXMLNode = Nothing

	End Sub
	''' <summary>
	''' After a load this picks up the imported root, or Nothing when LoadXMLNode was given Nothing.
	''' </summary>
	Private Sub LoadNodes()
		
		mvarXMLElement = mvarXMLDOM.DocumentElement
	End Sub
	
	
	''' <summary>
	''' GetAttribute yields an empty string when the attribute is absent, so an unset ID reads as ""
	''' rather than Nothing. The setter stores CStr of the value, so 5 is written as "5".
	''' </summary>
	Public Property aID() As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("ID")
			
		End Get
		Set(ByVal Value As Object)
			InitElement()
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
	
	Public Property aKeyCase() As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("KeyCase")
			
		End Get
		Set(ByVal Value As Object)
			InitElement()
			
			' Only Title, Lower, Upper and Mixed pass silently. Any other value raises an error
			' when mvarSTValidations is set; when it is not set, control falls through and the
			' value is written anyway.
			Select Case Value
				Case "Title", "Lower", "Upper", "Mixed"
					' Continue below
				Case Else
					If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRTranscription.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
			End Select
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
	
	''' <summary>
	''' Returns Nothing when the element has no text. XmlConvert.ToBoolean accepts "true", "false",
	''' "1" or "0" (lowercased first, so in any case) and throws FormatException for other text such as "yes".
	''' </summary>
	Public Property vBoolean() As Nullable(Of Boolean)
		Get
			InitElement()
			If mvarXMLElement.InnerText <> "" Then vBoolean = System.Xml.XmlConvert.ToBoolean(LCase(mvarXMLElement.InnerText))
			
		End Get
		Set(ByVal Value As Nullable(Of Boolean))
			' CStr(True) gives "True", which is lowercased to "true" so the text matches the XML
			' boolean form. Nothing clears the text.
			InitElement()
			' InnerXml set to "" removes every child node, so the element ends up with no text and
			' the getter then returns Nothing.
			If Not Value.HasValue Then
				mvarXMLElement.InnerXml = ""
			ElseIf mvarIsEmpty Then
				mvarXMLElement.InnerXml = LCase(CStr(Value.Value))
			Else
				mvarXMLElement.InnerText = LCase(CStr(Value.Value))
			End If
		End Set
	End Property
End Class
''' <summary>
''' Same structure as xEMRTranscription, except that its root element is named Signature.
''' </summary>
Public Class xEMRSignature
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	Private mvarXMLElement As XmlElement
	Private mvarXMLDOM As XmlDocument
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
	''' <summary>
	''' Builds "EMR:Signature" in the class namespace on first use and makes it the document
	''' element, so attributes can be written on a new object.
	''' </summary>
	Private Sub InitElement()
		' Initialize an internal element as required by most methods
		If mvarXMLElement Is Nothing Then
			If (mvarNamespacePrefix = "") Then
				mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
			Else
				mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
			End If
			mvarXMLDOM.AppendChild(mvarXMLElement)
		End If
	End Sub
	''' <summary>
	''' GenerateXML runs on every read, stripping any child elements that a loaded node brought in
	''' before the root is returned.
	''' </summary>
	Public ReadOnly Property xmlNode() As XmlElement
		Get
			' Generate the XML into the DOM
			GenerateXML()
			' Return the node
			Return mvarXMLElement
		End Get
	End Property
	''' <summary>
	''' For example, loading a Signature node that carries an ID attribute makes aID return that ID,
	''' because LoadNodes repoints the cache at the imported copy.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
		Try
			' Load the XML from an external node
			With mvarXMLDOM
				If Not .DocumentElement Is Nothing Then .RemoveChild(.DocumentElement)
				If Not objXMLNode Is Nothing Then .AppendChild((.ImportNode(objXMLNode, True)))
				' Reload the XMLDOM
				LoadNodes()
			End With
			LoadXMLNode = True
		Catch objException As Exception
			LoadXMLNode = False
		End Try

	End Function
	Public Sub New()
		MyBase.New()
		InitDOM()
		' Set internal property values
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "Signature"
	End Sub
	Private Sub InitDOM()
		mvarXMLDOM = New XmlDocument()
	End Sub
	''' <summary>
	''' The root is created here if needed, so reading xmlNode on a fresh object yields an empty
	''' Signature element rather than Nothing.
	''' </summary>
	Private Sub GenerateXML()
		InitElement()
		Dim objXMLNodes As XmlNodeList = mvarXMLElement.SelectNodes("./*")
		Dim objXMLNode As XmlNode
		For Each objXMLNode In objXMLNodes
			' Delete it from the parent node
			mvarXMLElement.RemoveChild(objXMLNode)
		Next
		objXMLNodes = Nothing
		' Clean up
		objXMLNode = Nothing

	End Sub
	Private Sub LoadNodes()
		
		mvarXMLElement = mvarXMLDOM.DocumentElement
	End Sub
	
	
	Public Property aID() As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("ID")
			
		End Get
		Set(ByVal Value As Object)
			InitElement()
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
	''' Any value outside the four names is still stored when mvarSTValidations is not set, and the
	''' getter returns it unchanged.
	''' </summary>
	Public Property aKeyCase() As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("KeyCase")
			
		End Get
		Set(ByVal Value As Object)
			InitElement()
			
			Select Case Value
				Case "Title", "Lower", "Upper", "Mixed"
					' Continue below
				Case Else
					If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRSignature.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
			End Select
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
	
	''' <summary>
	''' Returns Nothing when the text is empty. Otherwise the text is lowercased and parsed, so
	''' "True" and "1" both give True; other text such as "yes" makes XmlConvert.ToBoolean throw
	''' FormatException.
	''' </summary>
	Public Property vBoolean() As Nullable(Of Boolean)
		Get
			InitElement()
			If mvarXMLElement.InnerText <> "" Then vBoolean = System.Xml.XmlConvert.ToBoolean(LCase(mvarXMLElement.InnerText))
			
		End Get
		Set(ByVal Value As Nullable(Of Boolean))
			' CStr(False) gives "False", which is lowercased to "false" so it matches the XML
			' boolean form the getter parses.
			InitElement()
			If Not Value.HasValue Then
				mvarXMLElement.InnerXml = ""
			ElseIf mvarIsEmpty Then
				mvarXMLElement.InnerXml = LCase(CStr(Value.Value))
			Else
				mvarXMLElement.InnerText = LCase(CStr(Value.Value))
			End If
		End Set
	End Property
End Class
''' <summary>
''' Same structure as the two classes above, with its root named Transcriptionist and its content
''' held as a plain string instead of a boolean.
''' </summary>
Public Class xEMRTranscriptionist
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	Private mvarXMLElement As XmlElement
	Private mvarXMLDOM As XmlDocument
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
	''' <summary>
	''' Creates "EMR:Transcriptionist" on first use. Both vString and the attribute properties rely
	''' on it, so their order of use does not matter.
	''' </summary>
	Private Sub InitElement()
		' Initialize an internal element as required by most methods
		If mvarXMLElement Is Nothing Then
			If (mvarNamespacePrefix = "") Then
				mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
			Else
				mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
			End If
			mvarXMLDOM.AppendChild(mvarXMLElement)
		End If
	End Sub
	Public ReadOnly Property xmlNode() As XmlElement
		Get
			' Generate the XML into the DOM
			GenerateXML()
			' Return the node
			Return mvarXMLElement
		End Get
	End Property
	''' <summary>
	''' On failure the result is False and no exception reaches the caller, so callers must check
	''' the return value to see whether the load worked.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
		Try
			' Load the XML from an external node
			With mvarXMLDOM
				If Not .DocumentElement Is Nothing Then .RemoveChild(.DocumentElement)
				If Not objXMLNode Is Nothing Then .AppendChild((.ImportNode(objXMLNode, True)))
				' Reload the XMLDOM
				LoadNodes()
			End With
			LoadXMLNode = True
		Catch objException As Exception
			LoadXMLNode = False
		End Try

	End Function
	Public Sub New()
		MyBase.New()
		InitDOM()
		' Set internal property values
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "Transcriptionist"
	End Sub
	Private Sub InitDOM()
		mvarXMLDOM = New XmlDocument()
	End Sub
	''' <summary>
	''' Removes element children only; the text written by vString is kept when xmlNode is read.
	''' </summary>
	Private Sub GenerateXML()
		InitElement()
		Dim objXMLNodes As XmlNodeList = mvarXMLElement.SelectNodes("./*")
		Dim objXMLNode As XmlNode
		For Each objXMLNode In objXMLNodes
			' Delete it from the parent node
			mvarXMLElement.RemoveChild(objXMLNode)
		Next
		objXMLNodes = Nothing
		' Clean up
		objXMLNode = Nothing

	End Sub
	''' <summary>
	''' Makes the imported node the target of every later accessor.
	''' </summary>
	Private Sub LoadNodes()
		
		mvarXMLElement = mvarXMLDOM.DocumentElement
	End Sub
	
	
	''' <summary>
	''' Returns "" for a missing attribute; the setter writes the CStr form of whatever object is
	''' passed.
	''' </summary>
	Public Property aID() As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("ID")
			
		End Get
		Set(ByVal Value As Object)
			InitElement()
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
	''' Validation applies only to the setter. The getter returns whatever text is stored, including
	''' values loaded through LoadXMLNode.
	''' </summary>
	Public Property aKeyCase() As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("KeyCase")
			
		End Get
		Set(ByVal Value As Object)
			InitElement()
			
			Select Case Value
				Case "Title", "Lower", "Upper", "Mixed"
					' Continue below
				Case Else
					If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRTranscriptionist.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
			End Select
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
	
	''' <summary>
	''' Returns the concatenated text of the element, which is "" when nothing has been set.
	''' </summary>
	Public Property vString() As String
		Get
			InitElement()
			Return mvarXMLElement.InnerText
		End Get
		Set(ByVal Value As String)
			InitElement()
			' mvarIsEmpty records whether the latest value was an empty string. Nothing counts as
			' not empty and takes the InnerText path.
			If Not (Value Is Nothing) Then
				If Value.Length = 0 Or Value = "" Then
					mvarIsEmpty = True
				Else
					mvarIsEmpty = False
				End If
			Else
				mvarIsEmpty = False
			End If
			' An empty value goes through InnerXml, which clears the content. Other text goes
			' through InnerText and is escaped, so "a<b" is stored as text and serialized as
			' "a&lt;b".
			If mvarIsEmpty Then
				mvarXMLElement.InnerXml = CStr(Value)
			Else
				mvarXMLElement.InnerText = CStr(Value)
			End If
		End Set
	End Property
	
End Class
