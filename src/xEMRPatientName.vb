''' <summary>
''' Each instance owns a private XmlDocument whose document element is the one PatientName element;
''' the properties read and write that element directly.
''' </summary>
Public Class xEMRPatientName
    '---Class Members---
    Private mvarNamespacePrefix, mvarNamespace, mvarClsNamespace, mvarClsSchemaName As String
    Private mvarXMLElement As System.Xml.XmlElement
    Private mvarXMLDOM As System.Xml.XmlDocument
    Private mvarIsEmpty As Boolean 'Set TRUE if ExStr("")
    Private iStatus As Integer '0 - empty, 1 - contains data
    '--XML Schema Reference Methods--
    Public ReadOnly Property ClsNamespace() As String
        '---Returns actual namespace associated with this element.---

        Get
            Return mvarClsNamespace
        End Get
    End Property
    Public ReadOnly Property NamespacePrefix() As String
        '---Returns the actual prefix associated with essence of this class.---

        Get
            Return mvarNamespacePrefix
        End Get
    End Property
    Private Sub InitElement()
        '---Provides reliable initialization of the mvarXMLElement member.---

        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
            mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            ' A document holds only one document element; the Nothing check above keeps a second
            ' one from being appended.
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            '---Generates elements(if any), instantiates mvarXMLElement (if necessary) and 
            ' returns reliable XML representation with all related information.
            ' This method should be executed by the NodeBuilder class(es).---

            GenerateXML()
            ' Returns the live element of this wrapper's document, not a copy; another document
            ' must import it before use.
            Return mvarXMLElement
        End Get
    End Property
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
        '---Reads all data out of the the specified node so only relevant---
        '---XML nodes are reliably linked to their respective deserialized---
        '---objects and their properties.---

        Try
            With mvarXMLDOM
                If .DocumentElement IsNot Nothing Then
                    ' The old root goes first because the document cannot hold two document
                    ' elements.
                    .RemoveChild(.DocumentElement)
                End If
                ' A Nothing node leaves the document empty, so LoadNodes clears mvarXMLElement and
                ' the next access builds a blank element.
                If objXMLNode IsNot Nothing Then
                    ' ImportNode with True copies the node and its descendants, so later edits
                    ' here do not change the caller's node.
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If

                LoadNodes()
            End With
            Return True
        Catch ex As Exception
            ' Any failure, such as a node that cannot be a document child, comes back as False
            ' instead of an exception.
            Return False
        End Try
    End Function

    Sub New()
        ' InitDOM must run first; every other member assumes mvarXMLDOM exists.
        InitDOM()
        mvarNamespacePrefix = "EMR"

        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"

        mvarClsSchemaName = "PatientName"
    End Sub
    Private Sub InitDOM()
        '---Provides a new instance of mvarXMLDOM for loading of node/element data, if any
        'or for XSLT transformation.---

        mvarXMLDOM = New System.Xml.XmlDocument
    End Sub
    Private Sub GenerateXML()
        '---Infuses properties of this objcet into the mvaXMLElement.---

        InitElement()

        '**OPERATIONS: PropertyAssign - Generate
        '---Delete any nodes and their linked values---
        Dim objChildren As System.Xml.XmlNodeList
        objChildren = mvarXMLElement.SelectNodes("./*")
        Dim objNode As System.Xml.XmlNode
        For Each objNode In objChildren
            mvarXMLElement.RemoveChild(objNode)
        Next
        objNode = Nothing
        objChildren = Nothing

        '---Generate Nodes---
        Dim objXMLElement As System.Xml.XmlElement
        Dim objXMLAttrib As System.Xml.XmlAttribute
    End Sub
    Private Sub LoadNodes()
        '--Loads nodes into their respective members.---

        mvarXMLElement = mvarXMLDOM.DocumentElement
    End Sub




    '--Begin property group ID--
#Region " ID "
    Public Property aID()
        Get
            InitElement()
            ' Reading also creates the element if needed; an absent attribute reads as "".
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value)
            InitElement()
            mvarXMLElement.SetAttribute("ID", Value)
        End Set
    End Property
#End Region

    '--Begin property group Class--
#Region " Class "
    Public Property aClass()
        Get
            InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal Value)
            InitElement()
            mvarXMLElement.SetAttribute("Class", Value)
        End Set
    End Property
#End Region

    '--Begin property group Alias--
#Region " Alias "
    Public Property aAlias()
        Get
            InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal Value)
            InitElement()
            mvarXMLElement.SetAttribute("Alias", Value)
        End Set
    End Property
#End Region

    '--Begin property group Key--
#Region " Key "
    Public Property aKey()
        Get
            InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal Value)
            InitElement()
            mvarXMLElement.SetAttribute("Key", Value)
        End Set
    End Property
#End Region

    '--Begin property group KeyCase--
#Region " KeyCase "
    Public Property aKeyCase()
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value)
            InitElement()
            Select Case Value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    ' When mvarSTValidations is False an unknown value is stored as given; when
                    ' True the error comes before SetAttribute, so the old value stays.
                    If mvarSTValidations Then
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRPatientName.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select
            mvarXMLElement.SetAttribute("KeyCase", Value)
        End Set
    End Property
#End Region

    '--Begin property group Type--
#Region " Type "
    Public Property aType()
        Get
            InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal Value)
            InitElement()
            mvarXMLElement.SetAttribute("Type", Value)
        End Set
    End Property
#End Region

    '--Begin property group Subtype--
#Region " Subtype "
    Public Property aSubtype()
        Get
            InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal Value)
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", Value)
        End Set
    End Property
#End Region

    '--Begin property group href--
#Region " href "
    Public Property ahref()
        Get
            InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal Value)
            InitElement()
            mvarXMLElement.SetAttribute("href", Value)
        End Set
    End Property
#End Region

    '---Begin property group vString---
#Region " vString "
    Public Property vString() As String
        '---This property provides primary access to the value of this property---

        Get
            InitElement()
            vString = mvarXMLElement.InnerText

        End Get
        Set(ByVal Value As String)
            InitElement()
            If Not Value Is Nothing Then
                ' Both tests mean the empty string; Nothing falls through to InnerText.
                If Value.Length = 0 Or Value = "" Then
                    mvarIsEmpty = True
                Else
                    mvarIsEmpty = False
                End If
                Else
                   mvarIsEmpty = False
            End If
            If mvarIsEmpty = True Then
                ' Assigning "" to InnerXml removes all children, leaving an empty element.
                mvarXMLElement.InnerXml = Value
            Else
                ' InnerText replaces all children with one text node whose markup is escaped, so
                ' "A & B" serializes as "A &amp; B".
                mvarXMLElement.InnerText = Value
            End If
        End Set
    End Property
#End Region

End Class
