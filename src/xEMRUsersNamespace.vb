' Follows the same pattern as xEMRPassword, for an element named UsersNamespace: one EMR-prefixed
' element lives in a private XmlDocument, and its attributes and text are exposed as properties.
' InitElement creates the element on first use and makes it the document root. LoadXMLNode instead
' installs a deep copy of a caller's node as the root. xmlNode removes the root's child elements
' before handing back the live element, so only attributes and text reach the caller. aKeyCase is
' the only setter that checks its value.
Imports System.Xml
Imports solraTra.Utilities.xString
Imports solraTra.Utilities.xEnumeration

Public Class xEMRUsersNamespace
	
	Private mvarNamespacePrefix As String
	Private mvarNamespace       As String
	Private mvarClsNamespace    As String
	Private mvarClsSchemaName   As String
	Private mvarXMLElement      As XmlElement
	Private mvarXMLDOM          As XmlDocument
	Private mvarIsEmpty         As Boolean
	Private iStatus             As Integer
	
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
	''' Builds the root only once: "EMR:UsersNamespace" with the prefix, or plain "UsersNamespace"
	''' when the prefix is empty.
	''' </summary>
	Private Sub InitElement()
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
			GenerateXML()
			xmlNode = mvarXMLElement
		End Get
	End Property
	''' <summary>
	''' The loaded root need not be named UsersNamespace; the properties act on whatever element was
	''' imported. Passing Nothing clears the root and still returns True.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
		Try
			With mvarXMLDOM
				If Not .DocumentElement Is Nothing Then
					.RemoveChild(.DocumentElement)
				End If
				If Not objXMLNode Is Nothing Then
					.AppendChild(.ImportNode(objXMLNode, True))
				End If
				Call LoadNodes()
			End With
			LoadXMLNode = True
		Catch ex As Exception
			LoadXMLNode = False
		End Try
	End Function
	
	
	Public Sub New() 
		Call InitDOM()
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "UsersNamespace"
	End Sub
	
	Private Sub InitDOM()
		mvarXMLDOM = New XmlDocument
	End Sub
	
	''' <summary>
	''' The list holds only element children, so the text written by vString is kept.
	''' </summary>
	Private Sub GenerateXML()
		Call InitElement()
		Dim mvarChildNodes 			As XmlNodeList
		Dim mvarChildNode 			As XmlNode
		Dim mvarChildNode1 			As XmlNode
		Dim mvarAttrib				As XmlAttribute
		mvarChildNodes = mvarXMLElement.SelectNodes("./*")
		For Each mvarChildNode In mvarChildNodes
			mvarXMLElement.RemoveChild(mvarChildNode)
		Next
		mvarChildNodes = Nothing
		mvarChildNode1 = Nothing
		mvarAttrib = Nothing
	End Sub
	
	Private Sub LoadNodes()
		mvarXMLElement = mvarXMLDOM.DocumentElement
	End Sub
	
	Public Property aID() As Object 
		Get
			Call InitElement()
			aID = mvarXMLElement.GetAttribute("ID")
		End Get
		Set(value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("ID", value)
		End Set
	End Property
	Public Property aClass() As Object 
		Get
			Call InitElement()
			aClass = mvarXMLElement.GetAttribute("Class")
		End Get
		Set(value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Class", value)
		End Set
	End Property
	Public Property aAlias() As Object 
		Get
			Call InitElement()
			aAlias = mvarXMLElement.GetAttribute("Alias")
		End Get
		Set(value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Alias", value)
		End Set
	End Property
	Public Property aKey() As Object 
		Get
			Call InitElement()
			aKey = mvarXMLElement.GetAttribute("Key")
		End Get
		Set(value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Key", value)
		End Set
	End Property
	Public Property aKeyCase() As Object 
		Get
			Call InitElement()
			aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
		End Get
		Set(value As Object)
			Call InitElement()
			' Values outside the four listed raise only while mvarSTValidations is set; otherwise
			' they are stored as given.
			Select Case value
				Case Is = "Title", "Lower", "Upper", "Mixed"
				Case Else
					If mvarSTValidations Then
						Call Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRUsersNamespace.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
					End If
			End Select
			mvarXMLElement.SetAttribute("KeyCase", value)
		End Set
	End Property
	Public Property aType() As Object 
		Get
			Call InitElement()
			aType = mvarXMLElement.GetAttribute("Type")
		End Get
		Set(value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Type", value)
		End Set
	End Property
	Public Property aSubtype() As Object 
		Get
			Call InitElement()
			aSubtype = mvarXMLElement.GetAttribute("Subtype")
		End Get
		Set(value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("Subtype", value)
		End Set
	End Property
	Public Property ahref() As Object 
		Get
			Call InitElement()
			ahref = mvarXMLElement.GetAttribute("href")
		End Get
		Set(value As Object)
			Call InitElement()
			mvarXMLElement.SetAttribute("href", value)
		End Set
	End Property
	Public Property vString() As String
		Get
			Call InitElement()
			vString = mvarXMLElement.InnerText
		End Get
		Set(value As String)
			' Nothing counts as not empty and goes through InnerText. Only "" takes the InnerXml
			' path, which drops every child node.
			Call InitElement()
			If value IsNot Nothing Then
				If value.Length = 0 Or value = "" Then
					mvarIsEmpty = True
				Else
					mvarIsEmpty = False
				End If
			Else
				mvarIsEmpty = False
			End If
			If mvarIsEmpty Then
				mvarXMLElement.InnerXml = value
			Else
				' Replaces all content with one text node, so markup in the value is escaped
				' rather than parsed, and "a&b" is written out as "a&amp;b".
				mvarXMLElement.InnerText = value
			End If
		End Set
	End Property
End Class
