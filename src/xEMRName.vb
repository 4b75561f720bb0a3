' Holds one Name element, prefixed EMR in the class namespace, as the document element of a
' private XmlDocument. InitElement builds the element on first use, and LoadXMLNode swaps in an
' imported copy of another node and recaches it. The attribute properties and vString edit that
' element in place. xmlNode first removes its child elements and then returns the live element
' rather than a copy.
Imports System.Xml

Public Class xEMRName

	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	
	''' <summary>
	''' Cached root. It stays Nothing until InitElement creates it, or after LoadXMLNode receives
	''' Nothing; each property calls InitElement before touching it.
	''' </summary>
	Private mvarXMLElement As System.Xml.XmlElement
	Private mvarXMLDOM As XmlDocument
	
	'Name Document Element value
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
  ''' The Nothing check keeps this from appending a second document element, which XmlDocument would
  ''' refuse. With the EMR prefix the element is named EMR:Name, and an empty prefix leaves it
  ''' unprefixed but still in the class namespace.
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
	''' The element comes back owned by the private document, so callers import it before inserting
	''' it elsewhere, and further property changes on this object show up in it.
	''' </summary>
	Public ReadOnly Property xmlNode() As System.Xml.XmlElement
		Get
			GenerateXML()
			Return mvarXMLElement
		End Get
	End Property
	
	''' <summary>
	''' The existing root is dropped before the import so the new node can take its place as
	''' document element, and LoadNodes then updates the cached reference. Exceptions are swallowed
	''' and reported as False. A Nothing argument leaves the document empty, so the next access
	''' creates a new blank Name element.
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
		' The document is created here, but the element itself waits for the first property access
		' or xmlNode call.
		InitDOM()
		
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "Name"
	End Sub
	
  Private Sub InitDOM()
    mvarXMLDOM = New XmlDocument
  End Sub

Private Sub GenerateXML()
		InitElement()

    'Remove all existing child nodes of Name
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
  ''' Getters here and below return an empty string for a missing attribute; setters pass Value to
  ''' SetAttribute's string parameter, adding or replacing the attribute.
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
      ' The four names Title, Lower, Upper and Mixed are accepted without action; anything else
      ' raises an error only if mvarSTValidations is true.
      Select Case Value
        Case "Title"
        Case "Lower"
        Case "Upper"
        Case "Mixed"
        Case Else
          If mvarSTValidations Then
            'Invalid xEMRName aKeyCase enumeration value '  Value  ' for element  mvarXMLElement.LocalName
            Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRName.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
          End If
      End Select
      ' This write happens for accepted values, and also for rejected values when
      ' mvarSTValidations is false.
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
	
	' Name Attribute href Read Write Property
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
	
	' Name Vstring
	Public Property vString() As String
		Get
			InitElement()
			' InnerText joins the text of every descendant, including text still inside child
			' elements.
			Return mvarXMLElement.InnerText
		End Get
		Set(ByVal Value As String)
			InitElement()
			' An empty string sets mvarIsEmpty; Nothing and non-empty strings clear it, and the
			' flag only selects the branch below.
			If Not Value Is Nothing Then
				If Value.Length = 0 Or Value = vbNullString Then
					mvarIsEmpty = True
				Else
					mvarIsEmpty = False
				End If
			Else
				mvarIsEmpty = False
			End If
			' Setting InnerXml to "" empties the element. InnerText stores one escaped text node
			' instead, so "a<b" round-trips as "a<b" rather than being parsed as markup.
			If mvarIsEmpty Then
				mvarXMLElement.InnerXml = Value
			Else
				mvarXMLElement.InnerText = Value
			End If
		End Set
	End Property

End Class
