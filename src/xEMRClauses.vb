' Wraps a single EMR:Clauses element in the response namespace, kept as the root of a private
' XmlDocument, and exposes its attributes and an embedded XML payload through properties. Every
' accessor calls InitElement first, so the root is built on demand and attributes can be set with
' or without a prior load. LoadXMLNode swaps in an imported copy of an existing node. xmlNode
' hands back the live root after GenerateXML has stripped its child elements. AnyXMLNode and
' AnyXMLString share the element's text as UTF-8 base64, so a payload written through one can be
' read back through the other.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.modxResponseEMR0011VBn40

Public Class xEMRClauses
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    ''' <summary>
    ''' The root that every property reads and writes. It is Nothing until InitElement or
    ''' LoadXMLNode sets it, and Nothing again after LoadXMLNode is given Nothing.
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
    ''' Builds the root only when none is held, so repeated calls never add a second document
    ''' element. With the default prefix the qualified name is "EMR:Clauses"; an empty prefix gives
    ''' an unprefixed "Clauses" in the same namespace.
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
            ' The caller receives the same element this object keeps, not a copy. Edits made
            ' through the returned reference show up in later property reads.
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property
    
    ''' <summary>
    ''' Removes the current root before importing a deep copy of objXMLNode, so later edits here
    ''' leave the caller's node alone. If the import throws, the old root is already gone and the
    ''' result is False. The loaded node's name and namespace are not checked against Clauses.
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
                ' Repoints mvarXMLElement at the new root. With a Nothing argument it becomes
                ' Nothing, and the next accessor builds a fresh, empty element.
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
        mvarClsSchemaName = "Clauses"
    End Sub
    
    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument
    End Sub
    
    Private Sub GenerateXML()
        
        InitElement()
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
            ' Title, Lower, Upper and Mixed pass without a check. Any other value raises only
            ' while mvarSTValidations is True, and the attribute is then left unchanged. With that
            ' flag off, the value is stored as given.
            Select Case Value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If mvarSTValidations = True Then
                        Call Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRClauses.aKeyCase", "Invalid enumeration value '" + Value + "' for element " + mvarXMLElement.LocalName)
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
    
    Public Property AnyXMLNode() As XmlNode
        Get
            Call InitElement()
            Dim objXML As XmlDocument = New XmlDocument
            ' Decodes with the same UTF-8 used by the setter. Empty or non-base64 text
            ' throws before parsing. The returned clone is owned by the temporary document.
            objXML.LoadXml(System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(mvarXMLElement.InnerText)))
            Dim obj As XmlNode = objXML.DocumentElement.CloneNode(True)
            AnyXMLNode = obj
        End Get
        Set(ByVal value As XmlNode)
            Call InitElement()
            If Not (value Is Nothing) Then
                If (TypeOf value Is XmlNode Or TypeOf value Is XmlElement) Then
                    ' Overwrites any text or children with one base64 string of the node's markup.
                    ' For example, a node whose OuterXml is "<a/>" is stored as "PGEvPg==".
                    mvarXMLElement.InnerText = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(value.OuterXml))
                Else
                    Throw New System.Exception("Object value is not type of either XmlNode or XmlElement")
                End If
            Else
                Throw New System.Exception("Object value is Nothing")
            End If
        End Set
    End Property
    
    Public Property AnyXMLString() As String
        Get
            Call InitElement()
            ' Text that starts with "Mixed:" is not decoded and yields Nothing. An element with no
            ' text decodes to an empty string rather than throwing.
            If Not mvarXMLElement.InnerText.StartsWith("Mixed:") Then
                ' Returns exactly the string that was encoded, not a reparsed form, so whitespace
                ' and any XML declaration come back unchanged.
                AnyXMLString = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(mvarXMLElement.InnerText))
            Else
                AnyXMLString = Nothing
            End If
            
        End Get
        Set(ByVal value As String)
            Call InitElement()
            Dim objXML As New XmlDocument
            Try
                ' Nothing or whitespace-only input returns without touching the element, so the
                ' existing payload is kept.
                If value IsNot Nothing AndAlso value.Trim.Length > 0 Then
                    ' Parsing serves only as a well-formedness check. The caller's original
                    ' string, not objXML's serialization, is what gets encoded.
                    objXML.LoadXml(value)
                    If Not objXML.InnerXml = "" Then
                        mvarXMLElement.InnerText = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(value))
                    Else
                        Throw New System.Exception("XmlString is not WelFormed")
                    End If
                End If
            Catch e As System.Xml.XmlException
                ' The XmlException is replaced by a plain Exception carrying only this message, so
                ' the parser's position details do not reach the caller.
                Throw New System.Exception("XmlString is not WelFormed")
            End Try
        End Set
    End Property
    
End Class
