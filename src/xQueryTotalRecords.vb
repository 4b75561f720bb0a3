' Wraps one Query:TotalRecords element kept in its own XmlDocument and maps its attributes and
' whole-number text onto properties. Attribute and value properties call InitElement first, which
' builds the element lazily as the document element, so every read and write acts on the DOM
' directly. LoadXMLNode replaces the element with a deep imported copy and LoadNodes repoints
' mvarXMLElement at it. xmlNode returns that same live element after GenerateXML removes its child
' elements.
Imports VB = Microsoft.VisualBasic
Imports System.Xml

Public Class xQueryTotalRecords

Private mvarNamespacePrefix As String
Private mvarNamespace As String
Private mvarClsNamespace As String
Private mvarClsSchemaName As String
''' <summary>
''' Nothing until first use or a load; after LoadXMLNode(Nothing) it returns to Nothing, so the next
''' property access creates a fresh, empty element.
''' </summary>
Private mvarXMLElement As XmlElement
''' <summary>
''' Holds at most one document element, the one mvarXMLElement refers to.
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
    
      If mvarNamespacePrefix = "" Then
        
        mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
    
      Else
        ' Gives "Query:TotalRecords" bound to the class namespace; the unprefixed branch above
        ' applies only when the prefix is empty.
        mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
      
      End If
      
      ' Becoming the document element is what lets LoadXMLNode find and remove this element later.
      mvarXMLDOM.AppendChild(mvarXMLElement)
        
    End If
    
End Sub

Public ReadOnly Property xmlNode() As XmlElement

    Get

    ' The returned element belongs to mvarXMLDOM; another document has to import it before
    ' appending it.
    Call GenerateXML()
    
    xmlNode = mvarXMLElement

    End Get
    
End Property

Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean

Try

'-- Dump whatever DOM we had.
With mvarXMLDOM
  If .DocumentElement Is Nothing Then
  Else
    ' Removing first keeps the document to a single root, since a second AppendChild of an element
    ' would throw.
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

' Failures from RemoveChild, ImportNode or AppendChild are swallowed and reported only through
' this False.
LoadXMLNode = False

End Try

End Function


Public Sub New()

    Call InitDOM()
    
    mvarNamespacePrefix = "Query"
    mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/"
    mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/"
    mvarClsSchemaName = "TotalRecords"
    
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
Public Property aID() As Object

    Get

    Call InitElement()

    ' An absent attribute reads back as an empty string rather than Nothing.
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

    ' Values outside Title, Lower, Upper and Mixed raise only when mvarSTValidations is true; with
    ' it false they are stored unchanged.
    Select Case Value
        Case "Title", "Lower", "Upper", "Mixed"
        Case Else
          If mvarSTValidations Then
            Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xQueryTotalRecords.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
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

Public Property vInteger() As Nullable(Of Long)

    Get

    Call InitElement()
    
    ' Blank text reads as Nothing. Otherwise the joined descendant text goes through
    ' Convert.ToInt64, so "-7" gives -7 and non-numeric text throws FormatException.
    If mvarXMLElement.InnerText <> "" Then
        vInteger = Convert.ToInt64(mvarXMLElement.InnerText)
    Else
        vInteger = Nothing
    End If

    End Get

    Set(ByVal Value As Nullable(Of Long))

    Call InitElement()

    ' Setting InnerText to "" removes all children. A value such as 15 is written as the text
    ' "15", again replacing any existing children.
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
