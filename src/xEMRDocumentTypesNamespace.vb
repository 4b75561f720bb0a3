' Wraps a single DocumentTypesNamespace element, qualified with the EMR prefix and the class
' namespace, which lives as the document element of a private XmlDocument. InitElement creates
' that element lazily on first access, and LoadXMLNode replaces it with an imported copy of a
' caller's node and repoints the cached element there. The attribute properties and vString read
' and write the element directly. xmlNode strips its child elements and hands out the live
' element, so callers get the same object this wrapper keeps editing.
Imports System.Xml

Public Class xEMRDocumentTypesNamespace

	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	
	''' <summary>
	''' Cached root element. It is Nothing until InitElement runs, and Nothing again after
	''' LoadXMLNode is given Nothing; every property calls InitElement first, so it is not read
	''' while Nothing.
	''' </summary>
	Private mvarXMLElement As System.Xml.XmlElement
	Private mvarXMLDOM As XmlDocument
	
	'DocumentTypesNamespace Document Element value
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
  ''' Builds the root only when none is cached, because the private XmlDocument accepts one document
  ''' element and a second AppendChild would throw. With prefix EMR the qualified name is
  ''' EMR:DocumentTypesNamespace; an empty prefix gives an unprefixed element in the same namespace.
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
	''' The returned element is still owned by the private document: a caller must ImportNode it
	''' before appending it to another document, and later property sets on this object also change
	''' the returned node.
	''' </summary>
	Public ReadOnly Property xmlNode() As System.Xml.XmlElement
		Get
			GenerateXML()
			Return mvarXMLElement
		End Get
	End Property
	
	''' <summary>
	''' The old root is removed first so the import can become the new document element, ImportNode
	''' deep-copies the node into this document, and LoadNodes repoints the cache. Any exception
	''' gives False instead of propagating. Passing Nothing only clears the root, so the next
	''' property access builds a fresh empty element.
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
		' The document exists from construction, but no element is created until the first
		' property access or xmlNode call.
		InitDOM()
		
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "DocumentTypesNamespace"
	End Sub
	
  Private Sub InitDOM()
    mvarXMLDOM = New XmlDocument
  End Sub

Private Sub GenerateXML()
		InitElement()

    'Remove all existing child nodes of DocumentTypesNamespace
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
  ''' As with the other attribute properties, the getter returns an empty string when the attribute
  ''' is absent, and the setter hands Value to SetAttribute's string parameter, creating or
  ''' overwriting the attribute.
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
      ' Only Title, Lower, Upper and Mixed pass silently; any other value raises an error when
      ' mvarSTValidations is true.
      Select Case Value
        Case "Title"
        Case "Lower"
        Case "Upper"
        Case "Mixed"
        Case Else
          If mvarSTValidations Then
            'Invalid xEMRDocumentTypesNamespace aKeyCase enumeration value '  Value  ' for element  mvarXMLElement.LocalName
            Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRDocumentTypesNamespace.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
          End If
      End Select
      ' Accepted values reach this line, and so do rejected ones when mvarSTValidations is off.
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
	
	' Document Type Attribute href Read Write Property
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
	
	' Document Type Vstring
	Public Property vString() As String
		Get
			InitElement()
			' InnerText concatenates the text of all descendants, so text inside any remaining
			' child elements is included.
			Return mvarXMLElement.InnerText
		End Get
		Set(ByVal Value As String)
			InitElement()
			' Only an empty string sets mvarIsEmpty; both Nothing and non-empty text clear it, and
			' the flag only chooses the branch below.
			If Not Value Is Nothing Then
				If Value.Length = 0 Or Value = vbNullString Then
					mvarIsEmpty = True
				Else
					mvarIsEmpty = False
				End If
			Else
				mvarIsEmpty = False
			End If
			' InnerXml = "" removes all children. InnerText replaces all children with one escaped
			' text node, so setting "a<b" is stored as escaped text and the getter returns "a<b"
			' again.
			If mvarIsEmpty Then
				mvarXMLElement.InnerXml = Value
			Else
				mvarXMLElement.InnerText = Value
			End If
		End Set
	End Property

End Class
