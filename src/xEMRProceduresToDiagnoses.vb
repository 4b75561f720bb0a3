' Wraps one XML element, the ProceduresToDiagnoses element in the class namespace with the EMR
' prefix, held as the sole root of a private XmlDocument. Callers either let InitElement create it
' on first use or load an existing node with LoadXMLNode, after which LoadNodes points
' mvarXMLElement at the imported root. Attributes are read and written in place, and AnyXMLNode
' and AnyXMLString carry an arbitrary XML fragment as Base64-encoded UTF-8 in the element's text.
' Calling the xmlNode getter deletes child elements and returns the element itself rather than a
' copy.
Option Strict Off
Option Explicit On

Imports System.Xml

Public Class xEMRProceduresToDiagnoses
    '''EMRProceduresToDiagnoses Defined in Schema
	'relates each procedure to one or more diagnosis.
	Private mvarNamespacePrefix As String 'local copy
	Private mvarNamespace As String 'local copy
	Private mvarClsNamespace As String 'local copy
	Private mvarClsSchemaName As String	'Schema Name
	''' <summary>
	''' Current root; Nothing until InitElement or a successful load sets it, and Nothing again
	''' after loading Nothing.
	''' </summary>
	Private mvarXMLElement As XmlElement
	''' <summary>
	''' Owns mvarXMLElement; being a document, it can hold only one root, which is why loading
	''' removes before appending.
	''' </summary>
	Private mvarXMLDOM As XmlDocument
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer
	''PROCEDURESTODIAGNOSES properties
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
	''' Skipped when a root is already held, so attributes and content survive repeated calls.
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
	Public ReadOnly Property xmlNode() As XmlElement
		Get
			
			' GenerateXML does not touch text content, so a stored Base64 payload is still in the
			' returned element.
			GenerateXML()
			xmlNode = mvarXMLElement
			
		End Get
	End Property
	Public Function LoadXMLNode(ByRef objXMLNode As Xml.XmlNode) As Boolean
		Try
			' Works on a deep imported copy, so the caller's node stays in its own document. A
			' node that cannot be a document element, such as an attribute, makes AppendChild
			' throw, and the method returns False.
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
        MyBase.New()
        ' Only the document is created here; the element waits for first access, when the fields
        ' below name it.
        InitDOM()
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "ProceduresToDiagnoses"
	End Sub
	Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument
    End Sub
	Private Sub GenerateXML()
		InitElement()
		Dim lstChildNodes As XmlNodeList
		Dim lNode, lAttributeNode As XmlNode
		Dim lNewAttr As XmlAttribute
		'Initialize to Fetch All The child Nodes
		lstChildNodes = mvarXMLElement.SelectNodes("./*")
		'Clear all Nodes
		For Each lNode In lstChildNodes
			mvarXMLElement.RemoveChild(lNode)
		Next
		lstChildNodes = Nothing
		lAttributeNode = Nothing
		lNewAttr = Nothing
	End Sub
	Private Sub LoadNodes()
		mvarXMLElement = mvarXMLDOM.DocumentElement
	End Sub
	''' <summary>
	''' Accessors like this call InitElement first; an attribute never set reads back as an empty
	''' string.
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
			' Unless mvarSTValidations is set, the four-name check has no effect and any value is
			' written.
			Select Case Value
				Case "Title", "Lower", "Upper", "Mixed"
					'ok
				Case Else
					If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRProceduresToDiagnoses.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
			End Select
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
			ahref = mvarXMLElement.GetAttribute("href")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("href", Value)
		End Set
	End Property
	Public Property AnyXMLNode() As XmlNode
		Get
			InitElement()
			Dim lXMLDOM As XmlDocument
			lXMLDOM = New XmlDocument
			' Decodes Base64 into UTF-8 bytes and parses them. Empty text or text that
			' is not Base64 throws.
			lXMLDOM.LoadXml(System.Text.Encoding.UTF8.GetString(Convert.FromBase64String((mvarXMLElement.InnerText))))
			' The returned clone is still owned by the temporary document; use ImportNode before
			' adding it to another.
			AnyXMLNode = lXMLDOM.DocumentElement.CloneNode(True)
			
		End Get
		Set(ByVal Value As XmlNode)
			InitElement()
			
			' Nothing is rejected; otherwise the element's whole content, child elements included,
			' becomes a single Base64 text node.
			If Not (Value Is Nothing) Then
				If TypeOf Value Is XmlNode Or TypeOf Value Is XmlElement Then
					' For example "<a/>" becomes "PGEvPg==".
					mvarXMLElement.InnerText = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Value.OuterXml))
				Else
					Throw New System.Exception("Object value is not type of either XmlNode or XmlElement")
				End If
			Else
				Throw New System.Exception("Object value is Nothing")
			End If
			
		End Set
	End Property
	Public Property AnyXMLString() As String
		Get
			InitElement()
			' A "Mixed:" prefix marks content with no payload and yields Nothing; other text is
			' decoded back to the stored string.
			If Not mvarXMLElement.InnerText.StartsWith("Mixed:") Then
				AnyXMLString = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String((mvarXMLElement.InnerText)))
			Else
				AnyXMLString = Nothing
			End If
			
		End Get
		Set(ByVal Value As String)
			InitElement()
			
			Dim lXMLDOM As XmlDocument
			lXMLDOM = New XmlDocument
			Try
				' An empty or whitespace-only value is ignored, leaving any earlier payload.
				' Parsing only proves the text is well formed; the unparsed original is what is
				' encoded.
				If Value IsNot Nothing AndAlso Value.Trim.Length > 0 Then
					lXMLDOM.LoadXml(Value)
					If lXMLDOM.InnerXml <> "" Then
						mvarXMLElement.InnerText = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Value))
					Else
						Throw New System.Exception("XmlString is not WelFormed")
					End If
				End If
			Catch ex As System.Xml.XmlException
				' The specific parser error is discarded in favour of a fixed message.
				Throw New System.Exception("XmlString is not WelFormed")
			End Try
		End Set
	End Property
End Class
