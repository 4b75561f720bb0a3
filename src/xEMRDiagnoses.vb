' Wraps one XML element, the Diagnoses element in the class namespace with the EMR prefix, held as
' the root of a private XmlDocument, and exposes its attributes plus an XML payload stored as
' Base64 text. InitElement builds the element lazily on first access, while LoadXMLNode swaps in
' an imported copy and LoadNodes repoints mvarXMLElement at it. Attribute properties read and
' write the element directly, and AnyXMLNode and AnyXMLString encode arbitrary XML as Base64 UTF-8
' in its content. The xmlNode getter strips child elements through GenerateXML and returns the
' live element.
Option Strict Off
Option Explicit On

Imports System.Xml

Public Class xEMRDiagnoses
    '''EMRDiagnoses Defined in Schema
	'diagnostic information for this procedure.
	Private mvarNamespacePrefix As String 'local copy
	Private mvarNamespace As String 'local copy
	Private mvarClsNamespace As String 'local copy
	Private mvarClsSchemaName As String	'Schema Name
	Private mvarXMLElement As XmlElement
	Private mvarXMLDOM As XmlDocument
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer
	''DIAGNOSES properties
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
	''' Builds the root only when none is held, so repeated calls keep attributes already set. With
	''' the values from New, the qualified name is "EMR:Diagnoses".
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
			
			' Child elements are dropped, but attributes and text, including a Base64 payload,
			' stay. The element itself is returned, so edits made through it change this object.
			GenerateXML()
			xmlNode = mvarXMLElement
			
		End Get
	End Property
	''' <summary>
	''' Imports a deep copy, leaving the caller's node where it was. Passing Nothing empties the
	''' document and leaves mvarXMLElement Nothing, so the next access builds a fresh root. Any
	''' exception is swallowed and reported as False.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As Xml.XmlNode) As Boolean
		Try
			With mvarXMLDOM
				If Not .DocumentElement Is Nothing Then
					' This must come first, because an XmlDocument accepts only one document
					' element.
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
        ' The document must exist before InitElement can create the element from the prefix,
        ' namespace and schema name set below.
        InitDOM()
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "Diagnoses"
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
	Public Property aID() As Object
		Get
			' Each attribute accessor calls InitElement so it works on a new object; GetAttribute
			' yields an empty string for an absent attribute.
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
			' A value outside these four names raises, and is not written, only when
			' mvarSTValidations is set; otherwise it is stored as given.
			Select Case Value
				Case "Title", "Lower", "Upper", "Mixed"
					'ok
				Case Else
					If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRDiagnoses.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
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
			' The text must be Base64 of UTF-8 bytes. Empty or
			' non-Base64 text throws.
			lXMLDOM.LoadXml(System.Text.Encoding.UTF8.GetString(Convert.FromBase64String((mvarXMLElement.InnerText))))
			' The clone's owner is the temporary document, so inserting it elsewhere needs
			' ImportNode.
			AnyXMLNode = lXMLDOM.DocumentElement.CloneNode(True)
			
		End Get
		Set(ByVal Value As XmlNode)
			InitElement()
			
			' Setting replaces all content of the element, child elements included, with one
			' Base64 text node.
			If Not (Value Is Nothing) Then
				If TypeOf Value Is XmlNode Or TypeOf Value Is XmlElement Then
					' "<a/>" is stored as "PGEvPg==".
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
			' Content starting with "Mixed:" yields Nothing; anything else is decoded and returned
			' as the stored text, without reparsing.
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
				' Nothing or whitespace-only input is ignored and keeps the old content. Otherwise
				' the string is parsed only as a well-formedness check, and the original text is
				' what gets encoded.
				If Value IsNot Nothing AndAlso Value.Trim.Length > 0 Then
					lXMLDOM.LoadXml(Value)
					If lXMLDOM.InnerXml <> "" Then
						mvarXMLElement.InnerText = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Value))
					Else
						Throw New System.Exception("XmlString is not WelFormed")
					End If
				End If
			Catch ex As System.Xml.XmlException
				' The parser's XmlException, with its position details, is replaced by a plain
				' Exception.
				Throw New System.Exception("XmlString is not WelFormed")
			End Try
		End Set
	End Property
End Class
