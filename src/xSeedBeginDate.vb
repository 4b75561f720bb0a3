' Wraps one Seed:BeginDate element, kept as the root of a private XmlDocument, and exposes its
' attributes as properties and its text as vDate. InitElement creates the element the first time
' any accessor needs it. LoadXMLNode can instead replace it with an imported copy of a caller's
' node and rebind mvarXMLElement to that copy. Reading xmlNode removes child elements and then
' returns the live element.
Option Explicit On

Imports System.Xml

Public Class xSeedBeginDate
' constructor
Public Sub New()
 MyBase.New()
 InitDOM
 ' InitElement joins this prefix to mvarClsSchemaName, so the element is created as Seed:BeginDate
 ' in mvarClsNamespace.
 mvarNamespacePrefix = "Seed"
 mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/Seed/01/"
 mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/Seed/01/"
 mvarClsSchemaName = "BeginDate"
End Sub

'declarations
Private mvarNamespacePrefix As String
Private mvarNamespace As String
Private mvarClsNamespace As String
Private mvarClsSchemaName As String
''' <summary>
''' Stays Nothing until InitElement runs. LoadXMLNode sets it to Nothing when it is given a Nothing
''' node.
''' </summary>
Private mvarXMLElement As XmlElement
Private mvarXMLDOM As XmlDocument
''' <summary>
''' Only the vDate setter sets this flag, to choose between InnerXml and InnerText.
''' </summary>
Private mvarIsEmpty As Boolean
Private iStatus As Integer

' properties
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
 ' This guard keeps a loaded or earlier-built element in place. A new root is built and appended
 ' only when none is bound.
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
   ' GenerateXML runs on every read, so any child elements added to the returned element are gone
   ' after the next read.
   Me.GenerateXML
   xmlNode = mvarXMLElement
 End Get
End Property
Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
 Try
  With mvarXMLDOM
   ' A document holds only one root, so the old root must be removed before the import is
   ' appended.
   If Not (.DocumentElement Is Nothing) Then
    .RemoveChild(.DocumentElement)
   End If
   ' With a Nothing argument the document is left empty, and LoadNodes then sets mvarXMLElement to
   ' Nothing. The next accessor builds a fresh, empty element.
   If Not (objXMLNode Is Nothing) Then
     ' ImportNode with True copies the whole subtree, so later property writes change this copy,
     ' not the caller's node.
     .AppendChild(.ImportNode(objXMLNode, True))
   End If
   LoadNodes
  End With
 LoadXMLNode = True
 Catch ex As Exception
  LoadXMLNode = False
 End Try
End Function
Private Sub InitDOM()
 mvarXMLDOM = New XmlDocument
End Sub
Private Sub GenerateXML()
Dim oChild As XmlNode
Dim oList As XmlNodeList
Dim cChild As XmlNode
Dim aAttr As XmlAttribute
 InitElement
 oList = mvarXMLElement.SelectNodes("./*")
 For Each oChild In oList
   mvarXMLElement.RemoveChild(oChild)
 Next
 oList = Nothing
 cChild = Nothing
 aAttr = Nothing
End Sub
Private Sub LoadNodes()
 mvarXMLElement = mvarXMLDOM.DocumentElement
End Sub


''' <summary>
''' These attribute properties read with GetAttribute, which returns an empty string when the
''' attribute is absent. They write with SetAttribute, which adds the attribute or overwrites it.
''' </summary>
Public Property aID() As Object
 Get
  InitElement
  aID = mvarXMLElement.GetAttribute("ID")
 End Get
 Set(ByVal Value As Object)
  InitElement
  mvarXMLElement.SetAttribute("ID",Value)
 End Set
End Property

Public Property aClass() As Object
 Get
  InitElement
  aClass = mvarXMLElement.GetAttribute("Class")
 End Get
 Set(ByVal Value As Object)
  InitElement
  mvarXMLElement.SetAttribute("Class",Value)
 End Set
End Property

Public Property aAlias() As Object
 Get
  InitElement
  aAlias = mvarXMLElement.GetAttribute("Alias")
 End Get
 Set(ByVal Value As Object)
  InitElement
  mvarXMLElement.SetAttribute("Alias",Value)
 End Set
End Property

Public Property aKey() As Object
 Get
  InitElement
  aKey = mvarXMLElement.GetAttribute("Key")
 End Get
 Set(ByVal Value As Object)
  InitElement
  mvarXMLElement.SetAttribute("Key",Value)
 End Set
End Property

Public Property aKeyCase() As Object
 Get
  InitElement
  aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
 End Get
 Set(ByVal Value As Object)
  InitElement
  ' Title, Lower, Upper and Mixed pass without a check. Any other value raises an error only when
  ' mvarSTValidations is True; otherwise it is stored as given, so setting Camel writes
  ' KeyCase="Camel".
  Select Case Value

   Case "Title", "Lower", "Upper", "Mixed"

   Case Else
    If mvarSTValidations = True Then
     Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xSeedBeginDate.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
    End If
  End Select
  mvarXMLElement.SetAttribute("KeyCase",Value)
 End Set
End Property

Public Property aType() As Object
 Get
  InitElement
  aType = mvarXMLElement.GetAttribute("Type")
 End Get
 Set(ByVal Value As Object)
  InitElement
  mvarXMLElement.SetAttribute("Type",Value)
 End Set
End Property

Public Property aSubtype() As Object
 Get
  InitElement
  aSubtype = mvarXMLElement.GetAttribute("Subtype")
 End Get
 Set(ByVal Value As Object)
  InitElement
  mvarXMLElement.SetAttribute("Subtype",Value)
 End Set
End Property

Public Property ahref() As Object
 Get
  InitElement
  ahref = mvarXMLElement.GetAttribute("href")
 End Get
 Set(ByVal Value As Object)
  InitElement
  mvarXMLElement.SetAttribute("href",Value)
 End Set
End Property

Public Property vDate() As String
 Get
  InitElement
  vDate = mvarXMLElement.InnerText
 End Get
 Set(ByVal RHS As String)
  'Check that the data is correct
  InitElement
  If RHS Is Nothing Then
   mvarIsEmpty = False
  Else
   ' An empty string marks the element empty and goes through InnerXml, which removes all
   ' children. Other text goes through InnerText, which escapes markup, so a<b is stored as text
   ' and not parsed.
   If Len(RHS) = 0 Or RHS = vbNullString Then
    mvarIsEmpty = True
   Else
    mvarIsEmpty = False
   End If
  End If
  If mvarIsEmpty Then
   mvarXMLElement.InnerXml = RHS
  Else
   mvarXMLElement.InnerText = RHS
  End If

 End Set
End Property

End Class
