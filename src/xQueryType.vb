' Wraps one Query:Type element in a private XmlDocument and presents its attributes and enumerated
' text content as properties. Attribute and value properties call InitElement, which lazily
' creates the element and appends it as the document element, so state lives only in the DOM.
' LoadXMLNode drops the current element, imports a deep copy of the given node, and LoadNodes
' repoints mvarXMLElement at it. xmlNode returns the live element after GenerateXML strips child
' elements. vEnumeration uses mvarIsEmpty to pick between InnerXml and InnerText when writing.
Imports VB = Microsoft.VisualBasic
Imports System.Xml

Public Class xQueryType

Private mvarNamespacePrefix As String
Private mvarNamespace As String
Private mvarClsNamespace As String
Private mvarClsSchemaName As String
''' <summary>
''' Nothing until InitElement creates it or LoadNodes picks up a loaded root; a load of Nothing
''' resets it, so the next access starts a new empty element.
''' </summary>
Private mvarXMLElement As XmlElement
Private mvarXMLDOM As XmlDocument
''' <summary>
''' Set by vEnumeration just before it writes and read there to choose how the text is stored.
''' </summary>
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
        ' Builds "Query:Type" in the class namespace; an empty prefix would give a plain "Type"
        ' element in that namespace.
        mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
      
      End If
      
      ' As the document element, this node is what LoadXMLNode later removes through
      ' DocumentElement.
      mvarXMLDOM.AppendChild(mvarXMLElement)
        
    End If
    
End Sub

Public ReadOnly Property xmlNode() As XmlElement

    Get

    ' The element handed out is the live one owned by mvarXMLDOM; later property writes show up in
    ' it, and another document must import it before use.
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
    ' Only one document element is allowed, so the old one is removed before the imported copy is
    ' appended.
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

' Any exception during the swap is caught and reported only as False.
LoadXMLNode = False

End Try

End Function


Public Sub New()

    Call InitDOM()
    
    mvarNamespacePrefix = "Query"
    mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/"
    mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/"
    mvarClsSchemaName = "Type"
    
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
  
  ' Matches element children only, so text written by vEnumeration and all attributes are kept.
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
Public Property aDetail() As Object

    Get

    Call InitElement()

    ' An attribute that was never set reads back as an empty string.
    aDetail = mvarXMLElement.GetAttribute("Detail")

    End Get

    Set(ByVal Value As Object)

    Call InitElement()

    mvarXMLElement.SetAttribute("Detail", Value)

    End Set
    
End Property

Public Property aXML() As Object

    Get

    Call InitElement()

    aXML = mvarXMLElement.GetAttribute("XML")

    End Get

    Set(ByVal Value As Object)

    Call InitElement()

    ' Complex, Simple and Minimal pass silently; other values raise only when mvarSTValidations is
    ' true and are written unchanged otherwise.
    Select Case Value
        Case "Complex", "Simple", "Minimal"
        Case Else
          If mvarSTValidations Then
            Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xQueryType.aXML", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
          End If
    End Select
    mvarXMLElement.SetAttribute("XML", Value)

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

    ' Same KeyCase rule as the other query elements: Title, Lower, Upper and Mixed, with anything
    ' else raising only under mvarSTValidations.
    Select Case Value
        Case "Title", "Lower", "Upper", "Mixed"
        Case Else
          If mvarSTValidations Then
            Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xQueryType.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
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

Public Property vEnumeration() As String

    Get

    Call InitElement()
    
    ' InnerText joins all descendant text, so an empty element reads as "" rather than Nothing.
    vEnumeration = mvarXMLElement.InnerText

    End Get

    Set(ByVal Value As String)

    Call InitElement()

    ' An empty string sets mvarIsEmpty, while Nothing counts as not empty. The Length test runs
    ' only after the Nothing check, so it cannot fail on Nothing.
    If Not (Value) Is Nothing Then
        If Value.Length = 0 Or Value = "" Then
            mvarIsEmpty = True
        Else
            mvarIsEmpty = False
        End If
    Else
        mvarIsEmpty = False
    End If
    
    ' Allowed values are Investigate, InvestigateVerbose, Execute and ExecuteVerbose. "" is not
    ' among them, so with mvarSTValidations true clearing the text raises, and with it false the
    ' value is written anyway.
    Select Case Value
        Case "Investigate", "InvestigateVerbose", "Execute", "ExecuteVerbose"
        Case Else
            If mvarSTValidations Then
                Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xQueryType.eText", "Invalid enumeration value '" & Value & "' for element " & mvarXMLElement.LocalName)
            End If
    End Select
    
    ' An empty string goes through InnerXml and removes every child. Any other value goes through
    ' InnerText, so "<a/>" is stored as escaped text rather than parsed as markup.
    If mvarIsEmpty Then
        mvarXMLElement.InnerXml = Value
    Else
        mvarXMLElement.InnerText = Value
    End If

    End Set

End Property

End Class
