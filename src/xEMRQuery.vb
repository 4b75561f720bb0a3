' Wraps one Query element in a private XmlDocument and maps its optional Request and Response
' child elements to xQueryRequest and xQueryResponse objects. LoadXMLNode imports a node as the
' root and LoadNodes loads the matching children into those objects, while xmlNode rebuilds the
' children from the objects through GenerateXML. Attributes are read and written directly on the
' root, which InitElement creates on first use. The structure matches xEMRGetProcedures, differing
' in element names and in the Query prefix used for children.
Option Strict Off
Option Explicit On

Imports System.Linq
Imports System.Xml

Public Class xEMRQuery

    Dim mvarNamespacePrefix As String
    Dim mvarNamespace As String
    Dim mvarClsNamespace As String
    Dim mvarClsSchemaName As String
    Dim mvarXMLElement As System.Xml.XmlElement
    Dim mvarXMLDOM As System.Xml.XmlDocument
    Dim mvarIsEmpty As Boolean

    Dim iStatus As Integer
    ''' <summary>
    ''' Nothing means the element is left out of generated XML; the e-properties create them on
    ''' first read and LoadNodes fills or clears them.
    ''' </summary>
    Dim mvareRequest As xQueryRequest
    Dim mvareResponse As xQueryResponse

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
    ''' Builds the EMR:Query root only when none exists, so a loaded root is kept.
    ''' </summary>
    Private Sub InitElement()

        If (mvarXMLElement Is Nothing) Then

            If (mvarNamespacePrefix = "") Then
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If

            mvarXMLDOM.AppendChild(mvarXMLElement)

        End If

    End Sub

    ''' <summary>
    ''' Returns the live root after GenerateXML has replaced its child elements, not a copy.
    ''' </summary>
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement

        Get

            GenerateXML()

            xmlNode = mvarXMLElement

        End Get

    End Property

    ''' <summary>
    ''' Any exception, including the null root left by passing Nothing, gives False; the existing
    ''' child objects are then left as they were.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean

        Try

            With mvarXMLDOM
                ' The old root goes first because a document accepts only one document element.
                If (Not .DocumentElement Is Nothing) Then
                    .RemoveChild(.DocumentElement)
                End If
                If (Not objXMLNode Is Nothing) Then
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If
                LoadNodes()
            End With

            LoadXMLNode = True

        Catch ex As Exception

            LoadXMLNode = False

        End Try

    End Function

    ''' <summary>
    ''' GenerateXML in xEMRGetProcedures wraps this object's content in an EMR:Query element placed
    ''' in the namespace reported here by ClsNamespace.
    ''' </summary>
    Public Sub New()

        'Initialize DOM
        InitDOM()

        Me.mvarNamespacePrefix = "EMR"
        Me.mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/"
        Me.mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        Me.mvarClsSchemaName = "Query"

    End Sub

    Private Sub InitDOM()

        mvarXMLDOM = New System.Xml.XmlDocument

    End Sub

    ''' <summary>
    ''' Rebuilds Request then Response from the child objects, keeping root attributes. Wrappers
    ''' carry the Query prefix with each child's ClsNamespace, and LoadNodes finds children by the
    ''' same prefix through NSManager, so generated XML loads back only when NSManager maps Query to
    ''' that namespace.
    ''' </summary>
    Private Sub GenerateXML()

        'FIX 062511 - Initialize last XML element in case object was created through NEW
        InitElement()

        'Remove existing children from XML
        Dim xmlChildren As System.Xml.XmlNodeList = mvarXMLElement.SelectNodes("./*")
        For Each xmlChildNode As System.Xml.XmlNode In xmlChildren
            mvarXMLElement.RemoveChild(xmlChildNode)
        Next
        xmlChildren = Nothing

        'Generate and append XML for child objects
        Dim xmlChildEl As System.Xml.XmlNode
        Dim xmlChildElNode As System.Xml.XmlNode
        Dim xmlAttr As System.Xml.XmlAttribute

        If (Not mvareRequest Is Nothing) Then
            ' Each read of mvareRequest.xmlNode regenerates that object's XML, here once for
            ' attributes and once for children.
            xmlChildEl = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "Query:Request", mvareRequest.ClsNamespace))
            For Each xmlAttr In mvareRequest.xmlNode.Attributes
                xmlChildEl.Attributes.SetNamedItem(xmlAttr.Clone)
            Next
            For Each xmlChildElNode In mvareRequest.xmlNode.ChildNodes
                ' The deep clone is imported, so the child's own document is not changed.
                xmlChildEl.AppendChild(mvarXMLDOM.ImportNode(xmlChildElNode.CloneNode(True), True))
            Next
            xmlChildEl = Nothing
        End If
        If (Not mvareResponse Is Nothing) Then
            xmlChildEl = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "Query:Response", mvareResponse.ClsNamespace))
            For Each xmlAttr In mvareResponse.xmlNode.Attributes
                xmlChildEl.Attributes.SetNamedItem(xmlAttr.Clone)
            Next
            For Each xmlChildElNode In mvareResponse.xmlNode.ChildNodes
                xmlChildEl.AppendChild(mvarXMLDOM.ImportNode(xmlChildElNode.CloneNode(True), True))
            Next
            xmlChildEl = Nothing
        End If

        'Release object refs
        xmlChildElNode = Nothing
        xmlAttr = Nothing

    End Sub

    Private Sub LoadNodes()

        ' With no root this is Nothing and the next lookup throws, which LoadXMLNode reports as
        ' False.
        mvarXMLElement = mvarXMLDOM.DocumentElement

        Dim xmlParentEl As System.Xml.XmlElement
        Dim xmlNode As System.Xml.XmlNode
        Dim xmlNodeList As System.Xml.XmlNodeList
        Dim bIsEmpty As Boolean
        xmlParentEl = mvarXMLElement

        ' Only the first Query:Request child is used; any repeat is ignored.
        xmlNode = xmlParentEl.SelectSingleNode("Query:Request", NSManager)
        If (Not xmlNode Is Nothing) Then
            If (mvareRequest Is Nothing) Then
                mvareRequest = New xQueryRequest()
            End If
            ' The child's result is ignored, so a failing Request or Response load does not fail
            ' this one. Objects for elements not present are dropped.
            mvareRequest.LoadXMLNode(xmlNode)
            xmlNode = Nothing
        Else
            ' An instance a caller got earlier from eRequest no longer affects output once dropped
            ' here.
            mvareRequest = Nothing
        End If
        xmlNode = xmlParentEl.SelectSingleNode("Query:Response", NSManager)
        If (Not xmlNode Is Nothing) Then
            If (mvareResponse Is Nothing) Then
                mvareResponse = New xQueryResponse()
            End If
            mvareResponse.LoadXMLNode(xmlNode)
            xmlNode = Nothing
        Else
            mvareResponse = Nothing
        End If


        'Release object references
        xmlParentEl = Nothing
        xmlNodeList = Nothing
        xmlNode = Nothing

    End Sub

    ''' <summary>
    ''' Attributes sit on the root itself, so they survive every xmlNode rebuild.
    ''' </summary>
    Public Property aID() As Object
        Get
            InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("ID", Value)
        End Set
    End Property

    Public Property aClass() As Object
        Get
            InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Class", Value)
        End Set
    End Property

    Public Property aAlias() As Object
        Get
            InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Alias", Value)
        End Set
    End Property

    Public Property aKey() As Object
        Get
            InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Key", Value)
        End Set
    End Property

    Public Property aKeyCase() As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            ' Values outside Title, Lower, Upper and Mixed raise only when mvarSTValidations is
            ' set; otherwise they are stored unchanged.
            Select Case Value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    If mvarSTValidations Then
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRQuery.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select
            mvarXMLElement.SetAttribute("KeyCase", Value)
        End Set
    End Property


    Public Property aType() As Object
        Get
            InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Type", Value)
        End Set
    End Property

    Public Property aSubtype() As Object
        Get
            InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", Value)
        End Set
    End Property

    Public Property ahref() As Object
        Get
            InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("href", Value)
        End Set
    End Property

    ''' <summary>
    ''' A read creates an empty xQueryRequest if none exists, which adds an empty Query:Request
    ''' element on the next xmlNode read.
    ''' </summary>
    Public Property eRequest() As xQueryRequest

        Get

            InitElement()

            If (mvareRequest Is Nothing) Then
                mvareRequest = New xQueryRequest()
            End If

            eRequest = mvareRequest

        End Get

        Set(ByVal Value As xQueryRequest)

            ' Stored by reference; Nothing removes Request from later output.
            InitElement()
            mvareRequest = Value

        End Set

    End Property

    Public Property eResponse() As xQueryResponse

        Get

            InitElement()

            If (mvareResponse Is Nothing) Then
                mvareResponse = New xQueryResponse()
            End If

            eResponse = mvareResponse

        End Get

        Set(ByVal Value As xQueryResponse)

            InitElement()
            mvareResponse = Value

        End Set

    End Property

End Class
