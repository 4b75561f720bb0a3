' Wraps one XML element, the DiagnosesNamespace element in the class namespace with the EMR
' prefix, as the root of a private XmlDocument, and exposes its attributes and a plain text value
' through vString. InitElement builds the element on first access, and LoadXMLNode replaces it
' with an imported copy that LoadNodes makes current. The xmlNode getter removes child elements
' via GenerateXML before returning the live element, so attributes and the vString text survive
' it.
Option Strict Off
Option Explicit On

Imports System.Xml

Public Class xEMRDiagnosesNamespace
    'Defines the namespace by which to obtain the interfaces
    'defined in the Medical/Surgery/OperativeNote/EMR/01
	'diagnostic information for this procedure.
	Private mvarNamespacePrefix As String 'local copy
	Private mvarNamespace As String 'local copy
	Private mvarClsNamespace As String 'local copy
	Private mvarClsSchemaName As String	'Schema Name
	Private mvarXMLElement As XmlElement
	Private mvarXMLDOM As XmlDocument
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer
	''DiagnosisNamespace properties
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
	''' Creates the element only if none is held; after LoadXMLNode with Nothing it is Nothing
	''' again, so a new one is built here.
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
			
			' GenerateXML removes element children only, so text written by vString is still
			' present in the returned element.
			GenerateXML()
			xmlNode = mvarXMLElement
			
		End Get
	End Property
	''' <summary>
	''' The old root is removed before appending because a document holds a single document element;
	''' a deep imported copy is appended, and any failure returns False.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As Xml.XmlNode) As Boolean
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
        MyBase.New()
        ' InitDOM runs first since every accessor reaches the document through InitElement.
        InitDOM()
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "DiagnosesNamespace"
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
			' Attribute accessors use unqualified names; reading an attribute that was never set
			' gives an empty string.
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
			' Invalid names raise only when mvarSTValidations is set, and in that case the
			' attribute is left unchanged.
			Select Case Value
				Case "Title", "Lower", "Upper", "Mixed"
					'ok
				Case Else
					If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRDiagnosesNamespace.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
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
	Public Property vString() As String
		Get
			InitElement()
			' InnerText concatenates the text of all descendants, so loaded content with child
			' elements reads back as their joined text.
			vString = mvarXMLElement.InnerText
		End Get
		Set(ByVal Value As String)
			' Either branch below replaces every existing child of the element, including child
			' elements from a loaded node.
			InitElement()
			' Nothing counts as not empty and goes through InnerText; only a zero-length string
			' takes the InnerXml path.
			If Not (Value Is Nothing) Then
				If (Value.Length = 0) Or (Value = "") Then
					mvarIsEmpty = True
				Else
					mvarIsEmpty = False
				End If
			Else
				mvarIsEmpty = False
			End If
			
			' An empty string goes through InnerXml and clears the content. Other text goes
			' through InnerText, which escapes markup, so "a<b" is written out as "a&lt;b".
			If mvarIsEmpty Then
				mvarXMLElement.InnerXml = Value
			Else
				mvarXMLElement.InnerText = Value
			End If
			
		End Set
	End Property
End Class
