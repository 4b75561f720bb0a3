' Keeps one XML element, EMR:CreatedDateTime, inside a private XmlDocument and exposes its
' attributes and text as properties. Every accessor first calls InitElement, which builds the
' element as the document element only when none is held yet. LoadXMLNode, which the xmlNode
' setter also uses, swaps in an imported copy of an outside node. LoadNodes then points the held
' reference at the new document element, so the reference and the document element stay the same
' node.
Option Strict Off
Option Explicit On

Public Class xEMRCreatedDateTime

    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    Private mvarXMLElement As Xml.XmlElement
    Private mvarXMLDOM As Xml.XmlDocument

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
    ''' With the prefix set in New, the qualified name is EMR:CreatedDateTime in mvarClsNamespace;
    ''' an empty prefix would give plain CreatedDateTime. AppendChild makes it the document element,
    ''' which works only while the document has none, hence the Nothing check.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    ''' <summary>
    ''' Imports a deep copy into this object's document, so later edits here do not reach the
    ''' caller's tree. Passing Nothing leaves the document empty, and the next accessor then builds
    ''' a blank element. Any exception is caught and reported as False rather than thrown.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As Xml.XmlNode) As Boolean
        Try
            With mvarXMLDOM
                If Not .DocumentElement Is Nothing Then .RemoveChild(.DocumentElement)
                If Not objXMLNode Is Nothing Then .AppendChild(.ImportNode(objXMLNode, True))
                ' Has to follow the append so that mvarXMLElement stops referring to the removed
                ' element and picks up the imported one, or Nothing.
                Call LoadNodes()
            End With
            LoadXMLNode = True
        Catch ex As Exception
            LoadXMLNode = False
        End Try
    End Function
    ''' <summary>
    ''' InitDOM must run first because every other member uses mvarXMLDOM; the element itself is
    ''' built on first access, not here.
    ''' </summary>
    Public Sub New()
        Call InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "CreatedDateTime"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New Xml.XmlDocument
    End Sub
    Private Sub GenerateXML()
        Call InitElement()
        Dim mvarTmpNodeList As Xml.XmlNodeList
        Dim mvarTmpNode As Xml.XmlNode
        Dim mvarTmpXMLNode As Xml.XmlNode
        Dim mvarAttribute As Xml.XmlAttribute
        mvarTmpNodeList = mvarXMLElement.SelectNodes("./*")
        For Each mvarTmpNode In mvarTmpNodeList
            mvarXMLElement.RemoveChild(mvarTmpNode)
        Next
        mvarTmpNodeList = Nothing
        mvarTmpXMLNode = Nothing
        mvarAttribute = Nothing
    End Sub
    Private Sub LoadNodes()
        mvarXMLElement = mvarXMLDOM.DocumentElement
    End Sub

#Region " Attributes "

    ''' <summary>
    ''' Each attribute getter returns an empty string when the attribute is absent, as
    ''' XmlElement.GetAttribute does. Reading any of them on a fresh object creates the element as a
    ''' side effect.
    ''' </summary>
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

    ''' <summary>
    ''' The setter accepts Title, Lower, Upper or Mixed; any other value raises an error only when
    ''' mvarSTValidations is true, and is otherwise written as given. Err.Raise throws, so a
    ''' rejected value never reaches SetAttribute.
    ''' </summary>
    Public Property aKeyCase() As Object
        Get
            Call InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            Select Case Value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else : If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRCreatedDateTime.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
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

#End Region

    ''' <summary>
    ''' The getter returns the held element itself, not a copy, after GenerateXML has removed its
    ''' child elements, so a caller's edits change this object. The setter ignores the Boolean from
    ''' LoadXMLNode, so a failed load passes silently.
    ''' </summary>
    Public Property xmlNode() As Xml.XmlElement
        Get
            Call GenerateXML()
            xmlNode = mvarXMLElement
        End Get
        Set(ByVal Value As Xml.XmlElement)
            Call LoadXMLNode(Value)
        End Set
    End Property

    Public Property vString() As String
        Get
            Call InitElement()
            vString = mvarXMLElement.InnerText
        End Get
        Set(ByVal Value As String)
            Call InitElement()
            ' An empty string goes through InnerXml, which clears all children. Other text goes
            ' through InnerText, which escapes markup, so "a<b" is stored as a&lt;b.
            If Not Value Is Nothing Then
                If Value.Length = 0 Or Value = "" Then
                    mvarIsEmpty = True
                Else
                    mvarIsEmpty = False
                End If
            Else
                mvarIsEmpty = False
            End If
            If mvarIsEmpty = True Then
                mvarXMLElement.InnerXml = Value
            Else
                mvarXMLElement.InnerText = Value
            End If
        End Set
    End Property


End Class
