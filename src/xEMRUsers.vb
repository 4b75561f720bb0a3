' Holds one EMR-prefixed Users element in a private XmlDocument, with the same attribute
' properties as the Password class, plus two properties that keep an arbitrary XML fragment as
' Base64 text inside the element. AnyXMLNode and AnyXMLString write the same InnerText, so a value
' set through one can be read through the other. Each accessor creates the root on first use
' through InitElement, and LoadXMLNode replaces it with a copy of a given node. xmlNode returns
' the live root after removing its child elements; the fragment is text, so it survives that step.
Imports System.Text
Imports System.Xml
Imports solraTra.Utilities.xString
Imports solraTra.Utilities.xEnumeration

Public Class xEMRUsers
	
	Private mvarNamespacePrefix As String
	Private mvarNamespace       As String
	Private mvarClsNamespace    As String
	Private mvarClsSchemaName   As String
	''' <summary>
	''' The root element; Nothing until first access or after LoadXMLNode is given Nothing.
	''' </summary>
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
	''' Deep-copies the node into this document. Nothing leaves no root, so the next accessor builds
	''' a new empty Users element. Failures return False instead of throwing.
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
		mvarClsSchemaName = "Users"
	End Sub
	
	Private Sub InitDOM()
		mvarXMLDOM = New XmlDocument
	End Sub
	
	''' <summary>
	''' Only child elements are removed; the Base64 text written by AnyXMLNode or AnyXMLString is a
	''' text node and stays.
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
			' The four listed values pass; any other raises only when mvarSTValidations is on,
			' before the attribute is written.
			Select Case value
				Case Is = "Title", "Lower", "Upper", "Mixed"
				Case Else
					If mvarSTValidations Then
						Call Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRUsers.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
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
	''' <summary>
	''' Returns a deep clone of the decoded root, owned by a throwaway document, so edits to it
	''' leave the stored Base64 text unchanged.
	''' </summary>
	Public Property AnyXMLNode() As XmlNode
		Get
			Call InitElement()
			Dim oAnyXMLDOM As New XmlDocument
			' Both sides use UTF-8, so every character round-trips. Non-Base64 content throws
			' FormatException. Empty content throws XmlException, because an empty string has no
			' root.
			oAnyXMLDOM.LoadXml(Encoding.UTF8.GetString(Convert.FromBase64String(mvarXMLElement.InnerText)))
			Dim oAnyXMLEle As XmlNode
			oAnyXMLEle = oAnyXMLDOM.DocumentElement.CloneNode(True)
			AnyXMLNode = oAnyXMLEle
		End Get
		Set(value As XmlNode)
			Call InitElement()
			If value IsNot Nothing Then
				If (TypeOf value Is XmlNode) Or (TypeOf value Is XmlElement) Then
					' OuterXml is turned into UTF-8 bytes and then Base64, so "<a/>" is stored as
					' "PGEvPg==" and no markup characters reach the element text.
					mvarXMLElement.InnerText = Convert.ToBase64String(Encoding.UTF8.GetBytes(value.OuterXml))
				Else
					Throw New Exception("Object value is not type of either XmlNode or XmlElement")
				End If
			Else
				' Nothing is refused here; it does not clear the content.
				Throw New Exception("Object value is Nothing")
			End If
		End Set
	End Property
	
	Public Property AnyXMLString() As String
		Get
			Call InitElement()
			' Text that starts with "Mixed:" yields Nothing. Otherwise the Base64 is decoded to a
			' string without parsing, so the exact stored text comes back, including any XML
			' declaration.
			If Not mvarXMLElement.InnerText.StartsWith("Mixed:") Then
				Dim sAnyXMLString As String
				sAnyXMLString = Encoding.UTF8.GetString(Convert.FromBase64String(mvarXMLElement.InnerText))
				AnyXMLString = sAnyXMLString
			Else
				AnyXMLString = Nothing
			End If
		End Get
		Set(value As String)
			Call InitElement()
			Dim oAnyXMLDOM As New XmlDocument
			Try
				' Nothing, or an empty or whitespace-only string, leaves the stored content unchanged.
				If value IsNot Nothing AndAlso value.Trim.Length > 0 Then
					' Parsing serves only to check that the text is well formed. The original
					' string, not a re-serialised form, is what gets encoded, so its spacing and
					' declaration are kept.
					oAnyXMLDOM.LoadXml(value)
					If oAnyXMLDOM.InnerXml<> "" Then
						mvarXMLElement.InnerText = Convert.ToBase64String(Encoding.UTF8.GetBytes(value))
					Else
						Throw New Exception("XmlString is not WelFormed")	
					End If
				End If
			Catch XmlExcept As XmlException
				' The XmlException's position details are dropped; callers see only this message.
				Throw New Exception("XmlString is not WelFormed")
			End Try
		End Set	
	End Property
End Class
