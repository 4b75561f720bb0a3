' Wraps one Query:GetRecords element held in a private XmlDocument and exposes its attributes and
' numeric text as properties. Every attribute and value property first calls InitElement, which
' creates the element on first use and makes it the document element. Reads and writes therefore
' go straight to the DOM, with no separate cached values. LoadXMLNode swaps that element for an
' imported deep copy of a caller's node, and LoadNodes points mvarXMLElement at it. xmlNode
' returns the live element after GenerateXML strips its child elements.
Imports VB = Microsoft.VisualBasic
Imports System.Xml

Public Class xQueryGetRecords

''' <summary>
''' Prefix, namespace URI and local name that InitElement joins into the element's qualified name;
''' they are set once in New.
''' </summary>
Private mvarNamespacePrefix As String
Private mvarNamespace As String
Private mvarClsNamespace As String
Private mvarClsSchemaName As String
''' <summary>
''' The element every property reads and writes. It is Nothing until InitElement creates it or
''' LoadNodes takes the loaded document element, and Nothing again after a load of Nothing.
''' </summary>
Private mvarXMLElement As XmlElement
''' <summary>
''' Owns mvarXMLElement. An XmlDocument can hold only one document element, which is why LoadXMLNode
''' removes the old one before appending.
''' </summary>
Private mvarXMLDOM As XmlDocument
Private mvarIsEmpty As Boolean

Private iStatus As Integer

'---------------------------------------------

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


'-- Private Procedures --'
Private Sub InitElement()

    '-- Code executed before any property
      '-- is retrieved or set --'
    
    
    If mvarXMLElement Is Nothing Then
    
      ' With prefix "Query" and schema name "GetRecords" this builds "Query:GetRecords" in the
      ' class namespace; an empty prefix gives an unprefixed element in the same namespace.
      If mvarNamespacePrefix = "" Then
        
        mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
    
      Else
        mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
      
      End If
      
      ' Appending makes the new element the document element, so DocumentElement returns it and
      ' LoadXMLNode removes it later.
      mvarXMLDOM.AppendChild(mvarXMLElement)
        
    End If
    
End Sub

Public ReadOnly Property xmlNode() As XmlElement

    Get

    ' Callers receive the element itself, still owned by mvarXMLDOM, not a copy; to put it into
    ' another document they must import it there first.
    Call GenerateXML()
    
    xmlNode = mvarXMLElement

    End Get
    
End Property

Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean

Try

'-- Dump whatever DOM we had.
With mvarXMLDOM
  ' The old root must go first, because appending a second document element to an XmlDocument
  ' throws.
  If .DocumentElement Is Nothing Then
  Else
    .RemoveChild(.DocumentElement)
  End If
  
  '-- If we're passed nothing, then
  '-- we just want to clear the DOM.
  If objXMLNode Is Nothing Then
  Else
    '-- Copy the node WITH all its children.
    .AppendChild(.ImportNode(objXMLNode, True))
  End If
  '-- Load those nodes into the internal variables
  LoadNodes()
End With

LoadXMLNode = True

Catch ex As Exception

' Any exception while removing, importing or appending ends here as False instead of propagating,
' so callers have to check the result.
LoadXMLNode = False

End Try

End Function


Public Sub New()

    Call InitDOM()
    
    mvarNamespacePrefix = "Query"
    mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/"
    mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/"
    mvarClsSchemaName = "GetRecords"
    
End Sub

Private Sub InitDOM()

    mvarXMLDOM = New XmlDocument
    
End Sub

Private Sub GenerateXML()

  Call InitElement()
  
  Dim objXMLChild As XmlNode
  
  '-- Remove all children nodes, because we'll rebuild
  '-- the DOM from the internal variables stored
  '-- in the class.
  Dim objXMLNodeList As XmlNodeList
  
  Dim objXMLAttr As XmlAttribute
  
  objXMLNodeList = mvarXMLElement.SelectNodes("./*")

  
  For Each objXMLChild In objXMLNodeList
    mvarXMLElement.RemoveChild(objXMLChild)
  Next
  
  objXMLNodeList = Nothing
  objXMLChild = Nothing
  objXMLAttr = Nothing

End Sub

Private Sub LoadNodes()

  '-- Refresh internal variables
  mvarXMLElement = mvarXMLDOM.DocumentElement

End Sub

'-- Properties --'
Public Property aAll() As Object

    Get

    Call InitElement()

    ' GetAttribute returns an empty string, not Nothing, when the attribute is absent; every
    ' attribute getter below behaves the same way.
    aAll = mvarXMLElement.GetAttribute("All")

    End Get

    Set(ByVal Value As Object)

    Call InitElement()

    mvarXMLElement.SetAttribute("All", Value)

    End Set
    
End Property

Public Property aID() As Object

    Get

    Call InitElement()

    aID = mvarXMLElement.GetAttribute("ID")

    End Get

    Set(ByVal Value As Object)

    Call InitElement()

    mvarXMLElement.SetAttribute("ID", Value)

    End Set
    
End Property

Public Property aClass() As Object

    Get

    Call InitElement()

    aClass = mvarXMLElement.GetAttribute("Class")

    End Get

    Set(ByVal Value As Object)

    Call InitElement()

    mvarXMLElement.SetAttribute("Class", Value)

    End Set
    
End Property

Public Property aAlias() As Object

    Get

    Call InitElement()

    aAlias = mvarXMLElement.GetAttribute("Alias")

    End Get

    Set(ByVal Value As Object)

    Call InitElement()

    mvarXMLElement.SetAttribute("Alias", Value)

    End Set
    
End Property

Public Property aKey() As Object

    Get

    Call InitElement()

    aKey = mvarXMLElement.GetAttribute("Key")

    End Get

    Set(ByVal Value As Object)

    Call InitElement()

    mvarXMLElement.SetAttribute("Key", Value)

    End Set
    
End Property

Public Property aKeyCase() As Object

    Get

    Call InitElement()

    aKeyCase = mvarXMLElement.GetAttribute("KeyCase")

    End Get

    Set(ByVal Value As Object)

    Call InitElement()

    ' Title, Lower, Upper and Mixed pass silently. Any other value raises only when
    ' mvarSTValidations is true; otherwise it is still written, so "Sideways" with validations off
    ' ends up in KeyCase.
    Select Case Value
        Case "Title", "Lower", "Upper", "Mixed"
        Case Else
          If mvarSTValidations Then
            Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xQueryGetRecords.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
          End If
    End Select
    mvarXMLElement.SetAttribute("KeyCase", Value)

    End Set
    
End Property

Public Property aType() As Object

    Get

    Call InitElement()

    aType = mvarXMLElement.GetAttribute("Type")

    End Get

    Set(ByVal Value As Object)

    Call InitElement()

    mvarXMLElement.SetAttribute("Type", Value)

    End Set
    
End Property

Public Property aSubtype() As Object

    Get

    Call InitElement()

    aSubtype = mvarXMLElement.GetAttribute("Subtype")

    End Get

    Set(ByVal Value As Object)

    Call InitElement()

    mvarXMLElement.SetAttribute("Subtype", Value)

    End Set
    
End Property

Public Property ahref() As Object

    Get

    Call InitElement()

    ahref = mvarXMLElement.GetAttribute("href")

    End Get

    Set(ByVal Value As Object)

    Call InitElement()

    mvarXMLElement.SetAttribute("href", Value)

    End Set
    
End Property

Public Property vPositiveInteger() As Nullable(Of Long)

    Get

    Call InitElement()
    
    ' Empty text maps to Nothing. Otherwise InnerText, which joins all descendant text, is parsed:
    ' "42" gives 42, "4a" throws FormatException and a value beyond Int64 throws
    ' OverflowException.
    If mvarXMLElement.InnerText <> "" Then
        vPositiveInteger = Convert.ToInt64(mvarXMLElement.InnerText)
    Else
        vPositiveInteger = Nothing
    End If

    End Get

    Set(ByVal Value As Nullable(Of Long))

    Call InitElement()

    ' Assigning InnerText replaces every child of the element, so both clearing with Nothing and
    ' writing 42 as "42" also discard any child elements.
    If Not Value.HasValue Then
        mvarXMLElement.InnerText = ""
    ElseIf mvarIsEmpty Then
        mvarXMLElement.InnerXml = Value.Value
    Else
        mvarXMLElement.InnerText = Value.Value
    End If

    End Set

End Property

End Class
