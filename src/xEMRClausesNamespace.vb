' Wraps a single EMR:ClausesNamespace element in the response namespace as the root of a private
' XmlDocument, exposing its attributes and a plain text value through properties. InitElement
' creates the root on first use from any accessor. LoadXMLNode replaces the root with an imported
' copy, and xmlNode returns the live root after GenerateXML removes its child elements. vString
' and the attribute properties all act on that one element, so values set here are already present
' in what xmlNode returns.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.modxResponseEMR0011VBn40

Public Class xEMRClausesNamespace
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    ''' <summary>
    ''' Root element shared by all properties. It is created lazily by InitElement, or repointed by
    ''' LoadNodes to whatever LoadXMLNode imported, which may be Nothing.
    ''' </summary>
    Private mvarXMLElement As XmlElement
    Private mvarXMLDOM As XmlDocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer
    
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
    ''' Appends the new element as the document element only when none exists. A document holds one
    ''' root at most, and this check keeps a second one from being appended.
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
            ' Child elements are discarded on every read, but text and attributes stay, so the
            ' vString value and all attribute values appear in the returned element.
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property
    
    ''' <summary>
    ''' The old root is removed before the import, so a failing import leaves this object with no
    ''' root while still returning False. Because ImportNode makes a copy, the caller's node is
    ''' never attached here.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Try
            With mvarXMLDOM
                If Not (.DocumentElement Is Nothing) Then
                    Call .RemoveChild(.DocumentElement)
                End If
                If Not (objXMLNode Is Nothing) Then
                    Call .AppendChild(.ImportNode(objXMLNode, True))
                End If
                ' After a Nothing argument mvarXMLElement becomes Nothing, and the next property
                ' call creates an empty ClausesNamespace element.
                Call LoadNodes()
            End With
            LoadXMLNode = True
        Catch e As System.Exception
            LoadXMLNode = False
        End Try
    End Function
    Public Sub New()
        Call InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "ClausesNamespace"
    End Sub
    
    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument
    End Sub
    
    Private Sub GenerateXML()
        
        InitElement()
        ' Only element children are selected. Text nodes such as the vString value are not
        ' removed.
        Dim objSelectNodes As XmlNodeList = mvarXMLElement.SelectNodes("./*")
        For Each objChild As XmlNode In objSelectNodes
            mvarXMLElement.RemoveChild(objChild)
        Next
        objSelectNodes = Nothing
        Dim ChildNode As XmlNode
        ChildNode = Nothing
        Dim AttributeNode As XmlAttribute
        AttributeNode = Nothing
        
    End Sub
    
    Private Sub LoadNodes()
        mvarXMLElement = mvarXMLDOM.DocumentElement
    End Sub
    
    Public Property aID() As Object
        Get
            Call InitElement()
            ' An absent attribute reads as an empty string, not Nothing.
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            Call mvarXMLElement.SetAttribute("ID", Value)
        End Set
    End Property
    
    Public Property aClass() As Object
        Get
            Call InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            Call mvarXMLElement.SetAttribute("Class", Value)
        End Set
    End Property
    
    Public Property aAlias() As Object
        Get
            Call InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            Call mvarXMLElement.SetAttribute("Alias", Value)
        End Set
    End Property
    
    Public Property aKey() As Object
        Get
            Call InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            Call mvarXMLElement.SetAttribute("Key", Value)
        End Set
    End Property
    
    Public Property aKeyCase() As Object
        Get
            Call InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            ' The four listed values are accepted as they are. An unlisted one raises only when
            ' mvarSTValidations is True; otherwise it is written anyway.
            Select Case Value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If mvarSTValidations = True Then
                        Call Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRClausesNamespace.aKeyCase", "Invalid enumeration value '" + Value + "' for element " + mvarXMLElement.LocalName)
                    End If
            End Select
            Call mvarXMLElement.SetAttribute("KeyCase", Value)
        End Set
    End Property
    
    Public Property aType() As Object
        Get
            Call InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            Call mvarXMLElement.SetAttribute("Type", Value)
        End Set
    End Property
    
    Public Property aSubtype() As Object
        Get
            Call InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            Call mvarXMLElement.SetAttribute("Subtype", Value)
        End Set
    End Property
    
    Public Property ahref() As Object
        Get
            Call InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            Call mvarXMLElement.SetAttribute("href", Value)
        End Set
    End Property
    
    Public Property vString() As String
        Get
            Call InitElement()
            ' InnerText joins the text of all descendants. For a loaded element with nested
            ' markup, the value is that combined text, and a fresh element gives an empty string.
            vString = mvarXMLElement.InnerText
        End Get
        Set(ByVal Value As String)
            Call InitElement()
            If Not Value Is Nothing Then
                ' mvarIsEmpty is True only for a zero-length string. Nothing is treated as not
                ' empty and goes through the InnerText branch.
                If Value.Length = 0 Or Value = vbNullString Then
                    mvarIsEmpty = True
                Else
                    mvarIsEmpty = False
                End If
            Else
                mvarIsEmpty = False
            End If
            If mvarIsEmpty Then
                ' Assigning an empty string to InnerXml removes every child node, which clears the
                ' value.
                mvarXMLElement.InnerXml = Value
            Else
                ' InnerText replaces all children with one text node and escapes markup. For
                ' example, "a<b" is kept as text and serialized as "a&lt;b".
                mvarXMLElement.InnerText = Value
            End If
            
        End Set
    End Property
    
End Class
