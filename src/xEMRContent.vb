' Wraps a single EMR:Content element in the response namespace, held as the root of a private
' XmlDocument, with attribute properties and an XML payload stored as base64 text. InitElement
' builds the root the first time any accessor runs. LoadXMLNode instead adopts a copy of an
' existing node as the root, and xmlNode returns the live root once GenerateXML has removed its
' child elements. AnyXMLNode writes a node's markup, and AnyXMLString writes a checked XML string.
' Both store it in the same element text, so the last one set wins and either getter can decode
' it.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.modxResponseEMR0011VBn40

Public Class xEMRContent
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    ''' <summary>
    ''' The one element all properties use. It is Nothing until created or loaded, and after
    ''' LoadXMLNode(Nothing) it is Nothing again until the next accessor rebuilds it.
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
    ''' Lazy creation guarded by the Nothing check, so the document never gets a second root. The
    ''' default prefix yields the qualified name "EMR:Content".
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
            ' The returned element is the object's own live root, so changes through it affect
            ' this instance; only its child elements were dropped first.
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property
    
    ''' <summary>
    ''' Old root out, deep imported copy in, then LoadNodes. An exception at any step yields False,
    ''' possibly after the previous root has already been removed. The incoming node's name is not
    ''' compared with Content.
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
                ' Makes the properties act on the newly imported root rather than on the element
                ' built earlier.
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
        mvarClsSchemaName = "Content"
    End Sub
    
    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument
    End Sub
    
    Private Sub GenerateXML()
        
        InitElement()
        ' Selects element children only, so the base64 text written by AnyXMLNode or AnyXMLString
        ' is kept in the output.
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
            ' Reads back an empty string when the attribute has never been set.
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
            ' Values other than Title, Lower, Upper and Mixed raise only while mvarSTValidations
            ' is True, and a raise skips the SetAttribute below. When the flag is False, any value
            ' is stored.
            Select Case Value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If mvarSTValidations = True Then
                        Call Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRContent.aKeyCase", "Invalid enumeration value '" + Value + "' for element " + mvarXMLElement.LocalName)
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
            ' Reverses the setter: the base64 text is decoded with UTF-8, then parsed.
            ' Empty or non-base64 content throws here. The clone still belongs to the temporary
            ' document.
            objXML.LoadXml(System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(mvarXMLElement.InnerText)))
            ' A deep clone, so the caller receives the payload's full subtree rather than just its
            ' top element.
            Dim obj As XmlNode = objXML.DocumentElement.CloneNode(True)
            AnyXMLNode = obj
        End Get
        Set(ByVal value As XmlNode)
            Call InitElement()
            If Not (value Is Nothing) Then
                If (TypeOf value Is XmlNode Or TypeOf value Is XmlElement) Then
                    ' Replaces all content with one text node. The setter and getter must use the
                    ' same encoding, here UTF-8.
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
            ' The "Mixed:" prefix marks text that is not a base64 payload, and the getter returns
            ' Nothing for it instead of trying to decode it.
            If Not mvarXMLElement.InnerText.StartsWith("Mixed:") Then
                ' Empty text decodes to an empty string. Text that is neither empty nor valid
                ' base64 throws from FromBase64String.
                AnyXMLString = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(mvarXMLElement.InnerText))
            Else
                AnyXMLString = Nothing
            End If
            
        End Get
        Set(ByVal value As String)
            Call InitElement()
            Dim objXML As New XmlDocument
            Try
                ' A Nothing, empty or whitespace-only value is ignored silently and leaves the
                ' current payload in place.
                If value IsNot Nothing AndAlso value.Trim.Length > 0 Then
                    ' LoadXml only checks that the value is well formed. The original string, not
                    ' objXML's serialization, is what gets stored.
                    objXML.LoadXml(value)
                    If Not objXML.InnerXml = "" Then
                        mvarXMLElement.InnerText = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(value))
                    Else
                        Throw New System.Exception("XmlString is not WelFormed")
                    End If
                End If
            Catch e As System.Xml.XmlException
                ' The parser's XmlException is swapped for a plain Exception with a fixed message,
                ' so its line and position details are lost to the caller.
                Throw New System.Exception("XmlString is not WelFormed")
            End Try
        End Set
    End Property
    
End Class
