' Represents a Template element, prefixed EMR in the class namespace, kept as the document element
' of a private XmlDocument. It has the same lazy creation, loading, attribute and xmlNode
' behaviour as the sibling wrappers. Instead of plain text it carries an arbitrary XML fragment:
' AnyXMLNode and AnyXMLString turn markup into UTF-8 bytes, Base64-encode them and store the
' result as the element's text, and their getters reverse the steps. Because the payload is text
' rather than child elements, GenerateXML's removal of child elements does not erase it.
Imports System.Xml
Imports System.Xml.XPath

Public Class xEMRTemplate

	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	
	''' <summary>
	''' Cached root. It is Nothing until InitElement runs or after LoadXMLNode gets Nothing, and
	''' each property calls InitElement before using it.
	''' </summary>
	Private mvarXMLElement As System.Xml.XmlElement
	Private mvarXMLDOM As XmlDocument
	
	'Template Document Element value
	Private mvarIsEmpty As Boolean
	
	
  Dim iStatus As Integer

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
  ''' The element is created once only, because the document accepts a single document element. It
  ''' is named EMR:Template with the EMR prefix, or unprefixed in the same namespace when the prefix
  ''' is empty.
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
	
	''' <summary>
	''' The live element is returned and still owned by the private document; callers import it
	''' before inserting it elsewhere, and the Base64 payload travels inside it as text.
	''' </summary>
	Public ReadOnly Property xmlNode() As System.Xml.XmlElement
		Get
			GenerateXML()
			Return mvarXMLElement
		End Get
	End Property
	
	''' <summary>
	''' The old root is removed so the deep-copied import can become the document element, and
	''' LoadNodes re-caches it. An exception returns False. Passing Nothing empties the document, so
	''' the next access creates a blank Template element.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
		Try
      With mvarXMLDOM
        If Not .DocumentElement Is Nothing Then
          .RemoveChild(.DocumentElement)
        End If
        If Not objXMLNode Is Nothing Then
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
		mvarClsSchemaName = "Template"
	End Sub
	
  Private Sub InitDOM()
    mvarXMLDOM = New XmlDocument
  End Sub

''' <summary>
''' Only child elements are removed; attributes and the Base64 text payload survive.
''' </summary>
Private Sub GenerateXML()
		InitElement()

    'Remove all existing child nodes of Template
    Dim nlChildNodes As XmlNodeList
    nlChildNodes = mvarXMLElement.SelectNodes("./*")
    Dim itmCNode As XmlNode
    Dim objCNode As XmlNode
    Dim objAttr As XmlAttribute
    For Each itmCNode In nlChildNodes
        mvarXMLElement.RemoveChild(itmCNode)
    Next

    nlChildNodes = Nothing
    objCNode = Nothing
    objAttr = Nothing
  End Sub
	
  Private Sub LoadNodes()
    mvarXMLElement = mvarXMLDOM.DocumentElement

  End Sub
	
  ''' <summary>
  ''' Getters here and below return an empty string for an absent attribute; setters pass Value to
  ''' SetAttribute's string parameter, creating or overwriting the attribute.
  ''' </summary>
  Public Property aID() As Object
    Get
      InitElement()
      Return mvarXMLElement.GetAttribute("ID")
    End Get
    Set(ByVal Value As Object)
      InitElement()
      mvarXMLElement.SetAttribute("ID", Value)
    End Set
  End Property
	
	Public Property aClass() As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Class")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Class", Value)
		End Set
	End Property
	
	Public Property aAlias() As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Alias")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Alias", Value)
		End Set
	End Property
	
	Public Property aKey() As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Key")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Key", Value)
		End Set
	End Property
	
	Public Property aKeyCase() As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("KeyCase")
		End Get
		Set(ByVal Value As Object)
			InitElement()
      ' Title, Lower, Upper and Mixed are accepted; any other value raises an error when
      ' mvarSTValidations is true, and is written unchanged otherwise.
      Select Case Value
        Case "Title"
        Case "Lower"
        Case "Upper"
        Case "Mixed"
        Case Else
          If mvarSTValidations Then
            'Invalid xEMRTemplate aKeyCase enumeration value '  Value  ' for element  mvarXMLElement.LocalName
            Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRTemplate.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
          End If
      End Select
      mvarXMLElement.SetAttribute("KeyCase", Value)
		End Set
	End Property
	
	Public Property aType() As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Type")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Type", Value)
		End Set
	End Property 
	
	Public Property aSubtype() As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Subtype")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Subtype", Value)
		End Set
	End Property
	
	' Template Attribute href Read Write Property
	Public Property ahref() As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("href")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("href", Value)
		End Set
	End Property
	
	' Template ChildNode XMLNode Read Write Property
	Public Property AnyXMLNode As XMLNode
		Get
			' The getter decodes the Base64 text to bytes and then to a string, parses it into a
			' throwaway document and returns a deep clone of that document's root. The clone
			' belongs to the throwaway document, so callers must ImportNode it. With no payload
			' stored the text is empty, and LoadXml raises XmlException.
			InitElement()
			Dim objRetXMLDOM As xmlDocument
			objRetXMLDOM = new xmlDocument
			' Decoding uses UTF-8, as both setters do.
			objRetXMLDOM.LoadXml( System.Text.Encoding.UTF8.GetString( Convert.FromBase64String(mvarXMLElement.InnerText)))
			Dim objRetNode As XMLNode
			objRetNode = objRetXMLDOM.documentElement.CloneNode(true)
			Return objRetNode
		
		End Get
		Set(ByVal Value As XMLNode)
			InitElement()
			If Not value Is Nothing then
				If TypeOf value is XMLNode Or TypeOf value is XMLElement Then
					' OuterXml includes the node's own tag, not just its content. For example,
					' <a/> becomes the bytes 3C 61 2F 3E and is stored as PGEvPg==.
					mvarXMLElement.InnerText = System.Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes( value.OuterXml))		
				Else
					Throw new Exception("Object value is not type of either XmlNode or XmlElement")
				End If
			Else
				' Nothing is rejected with an exception rather than clearing the stored payload.
				Throw new Exception("Object value is Nothing")
			End If
		End Set
	End Property
	
	' Template ChildNode XMLString Read Write Property
	Public Property AnyXMLString As string
		Get
			InitElement()
			' Text that begins with "Mixed:" is not decoded, and the getter returns Nothing for
			' it. Empty text decodes to an empty string.
			If Not mvarXMLElement.InnerText.StartsWith("Mixed:") Then
				Return System.Text.Encoding.UTF8.GetString( Convert.FromBase64String(mvarXMLElement.InnerText))
			Else
	      	Return vbNullString
	    End If
		End Get
		Set(ByVal Value As string)
			InitElement()
			Dim sTmp As xmlDocument
			
			sTmp = New XmlDocument	
			Try
				' Nothing, or a blank or whitespace-only value, leaves the stored payload unchanged.
				If Value IsNot Nothing AndAlso Value.Trim.Length > 0 Then
					' LoadXml only checks that Value is well formed. The bytes stored come from
					' Value exactly as given, so its formatting is kept, and the AnyXMLNode getter
					' can parse the same payload later.
					sTmp.LoadXml(Value)
					If Not sTmp.InnerXml = vbNullString Then
						mvarXMLElement.InnerText = System.Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Value))	
					Else
						Throw New Exception("XmlString is not WelFormed")
					End If
				End if
			Catch ex As XmlException
			
					' An XmlException from LoadXml is rethrown as a plain Exception that drops the
					' parser's details. The stored payload stays unchanged because the assignment
					' was never reached.
					Throw New Exception("XmlString is not WelFormed")
			
			End Try
		End Set
		
	End Property

End Class
