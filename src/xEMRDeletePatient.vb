' Wraps one DeletePatient XML element held in a private XmlDocument. Its attributes are read and
' written directly on that element, and its Instance, RunMode, ErrorStatus and ErrorMessage
' children are kept as separate part objects. Each read of xmlNode rebuilds the element's children
' from whichever part fields are set. LoadXMLNode goes the other way: it imports a node and hands
' each recognised child to a part object, so the part fields are the state the two paths share.
' InitElement creates the root lazily, and every property calls it first so the element exists
' before it is touched.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports System
Public Class xEMRDeletePatient

    ''' <summary>
    ''' Prefix put before the root's local name when InitElement builds it; an empty value gives an
    ''' unprefixed name. GenerateXML and LoadNodes do not use this field and write the EMR prefix
    ''' literally for child elements.
    ''' </summary>
    Dim mvarNamespacePrefix As String
    Dim mvarNamespace As String
    ''' <summary>
    ''' Namespace URI and local name of the root element, set in New and used by InitElement; the
    ''' URI is also what ClsNamespace returns.
    ''' </summary>
    Dim mvarClsNamespace As String
    Dim mvarClsSchemaName As String

    ''' <summary>
    ''' The root element this object wraps. It is Nothing until InitElement or LoadNodes sets it,
    ''' and a load of Nothing leaves it Nothing again, so the next InitElement builds a fresh empty
    ''' root.
    ''' </summary>
    Dim mvarXMLElement As XmlElement
    ''' <summary>
    ''' Owns the root and every node built here; nodes coming from part objects are imported into it
    ''' before they are attached.
    ''' </summary>
    Dim mvarXMLDOM As XmlDocument

    Dim mvarIsEmpty As Boolean
    Dim iStatus As Integer

    ''' <summary>
    ''' Part objects for the child elements. A field left as Nothing means that child is omitted
    ''' when GenerateXML rebuilds the XML.
    ''' </summary>
    Dim mvareInstance As solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRInstance
    Dim mvareRunMode As solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRRunMode
    Dim mvareErrorStatus As solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRErrorStatus
    Dim mvareErrorMessage As solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRErrorMessage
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
    ''' Builds and attaches the root only once. It must run while the document has no root, because
    ''' XmlDocument allows a single document element and a second AppendChild would throw;
    ''' mvarXMLElement being Nothing marks that state. Example: prefix EMR and schema name
    ''' DeletePatient give the qualified name EMR:DeletePatient in mvarClsNamespace.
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
    ''' <summary>
    ''' Each read regenerates the child elements, so element references taken from an earlier read
    ''' are detached and no longer current; attributes on the root are kept.
    ''' </summary>
    Public ReadOnly Property xmlNode() As XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property
    ''' <summary>
    ''' Replaces the document's content with a deep copy of objXMLNode, removing the old root first
    ''' since the document holds only one. Passing Nothing empties the document; LoadNodes then
    ''' fails on the missing root, the exception is caught, False is returned with the parts
    ''' unchanged, and the next property access builds a new empty root. The root's name is not
    ''' checked, so whatever element is loaded becomes what aID and the other attribute properties
    ''' read.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Try
            With mvarXMLDOM
                If .DocumentElement IsNot Nothing Then .RemoveChild(.DocumentElement)
                If Not objXMLNode Is Nothing Then .AppendChild(.ImportNode(objXMLNode, True))
                ' Parts already held are loaded in place. One missing from the new XML drops
                ' its earlier object and is not written again.
                Call LoadNodes()
            End With
            ' True only means no exception escaped; the Boolean results of the part objects' own
            ' LoadXMLNode calls are discarded.
            LoadXMLNode = True
        Catch ex As System.Exception
            LoadXMLNode = False
        End Try
    End Function
    ''' <summary>
    ''' Sets the fixed prefix, namespace and local name; no element exists until a property or an
    ''' xmlNode read calls InitElement.
    ''' </summary>
    Public Sub New()
        Call InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "DeletePatient"
    End Sub
    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument
    End Sub
    ''' <summary>
    ''' Rebuilds the root's child elements from the part fields in the fixed order Instance,
    ''' RunMode, ErrorStatus, ErrorMessage, whatever order the children had in XML loaded earlier.
    ''' </summary>
    Private Sub GenerateXML()
        Call InitElement()
        Dim objNodeList As XmlNodeList
        objNodeList = mvarXMLElement.SelectNodes("./*")
        Dim oNode As XmlNode
        For Each oNode In objNodeList.Cast(Of XmlNode)().ToList()
            mvarXMLElement.RemoveChild(oNode)
        Next
        objNodeList = Nothing
        Dim objNode As XmlNode
        Dim objNewNode As XmlNode
        Dim objAttribute As XmlAttribute

        Dim objinstanceNode As XmlNode
        Dim objinstanceNewNode As XmlNode
        Dim objinstanceAttribute As XmlAttribute

        ' Each part is copied, not attached: a new EMR:Instance element in the part's namespace
        ' gets clones of the part element's attributes and imported deep copies of its children.
        ' Later changes to the part object reach this XML only on the next xmlNode read.
        If Not mvareInstance Is Nothing Then

            objinstanceNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
            For Each objinstanceAttribute In mvareInstance.xmlNode.Attributes
                Call objinstanceNode.Attributes.SetNamedItem(objinstanceAttribute.Clone())
            Next
            For Each objinstanceNewNode In mvareInstance.xmlNode.ChildNodes
                ' ImportNode yields a copy owned by mvarXMLDOM, which AppendChild requires when
                ' the source node belongs to another document.
                Call objinstanceNode.AppendChild(mvarXMLDOM.ImportNode(objinstanceNewNode.CloneNode(True), True))
            Next
            objinstanceNode = Nothing
        End If
        Dim objRunMode As XmlNode
        Dim objNewRunMode As XmlNode
        Dim objRunModeAttribute As XmlAttribute
        If Not mvareRunMode Is Nothing Then
            objRunMode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
            For Each objRunModeAttribute In mvareRunMode.xmlNode.Attributes
                Call objRunMode.Attributes.SetNamedItem(objRunModeAttribute.Clone())
            Next
            For Each objNewRunMode In mvareRunMode.xmlNode.ChildNodes
                Call objRunMode.AppendChild(mvarXMLDOM.ImportNode(objNewRunMode.CloneNode(True), True))
            Next
            objRunMode = Nothing
        End If
        Dim objErrorStatus As XmlNode
        Dim objErrorStatusNewNode As XmlNode
        Dim objErrorStatusAttribute As XmlAttribute
        If Not mvareErrorStatus Is Nothing Then
            objErrorStatus = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
            For Each objErrorStatusAttribute In mvareErrorStatus.xmlNode.Attributes
                Call objErrorStatus.Attributes.SetNamedItem(objErrorStatusAttribute.Clone())
            Next
            For Each objErrorStatusNewNode In mvareErrorStatus.xmlNode.ChildNodes
                Call objErrorStatus.AppendChild(mvarXMLDOM.ImportNode(objErrorStatusNewNode.CloneNode(True), True))
            Next
            objErrorStatus = Nothing
        End If
        Dim objErrorMessage As XmlNode
        Dim objErrorMessageNewNode As XmlNode
        Dim objErrorMessageAttribute As XmlAttribute
        If Not mvareErrorMessage Is Nothing Then
            objErrorMessage = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
            For Each objErrorMessageAttribute In mvareErrorMessage.xmlNode.Attributes
                Call objErrorMessage.Attributes.SetNamedItem(objErrorMessageAttribute.Clone())
            Next
            For Each objErrorMessageNewNode In mvareErrorMessage.xmlNode.ChildNodes
                Call objErrorMessage.AppendChild(mvarXMLDOM.ImportNode(objErrorMessageNewNode.CloneNode(True), True))
            Next
            objErrorMessage = Nothing
        End If
        objNewNode = Nothing
        objAttribute = Nothing
    End Sub
    ''' <summary>
    ''' Points mvarXMLElement at the loaded root and syncs each part field with the first child of
    ''' that name; any further children with the same name are ignored. The EMR: paths rely on
    ''' NSManager defining the EMR prefix; if it does not, SelectSingleNode throws and LoadXMLNode
    ''' returns False.
    ''' </summary>
    Private Sub LoadNodes()
        mvarXMLElement = mvarXMLDOM.DocumentElement
        Dim objNode As XmlNode
        Dim objNodeList As XmlNodeList
        With mvarXMLElement
            objNode = .SelectSingleNode("EMR:Instance", NSManager)
            If Not objNode Is Nothing Then
                ' Because the object is kept, references callers got earlier from eInstance point
                ' to the object that has just been reloaded.
                If mvareInstance Is Nothing Then mvareInstance = New solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRInstance
                Call mvareInstance.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareInstance = Nothing
            End If
            ' If an exception stops this sequence partway, the parts handled before it hold the
            ' new XML while the later ones keep their previous values.
            objNode = .SelectSingleNode("EMR:RunMode", NSManager)
            If Not objNode Is Nothing Then
                If mvareRunMode Is Nothing Then mvareRunMode = New solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRRunMode
                Call mvareRunMode.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareRunMode = Nothing
            End If
            objNode = .SelectSingleNode("EMR:ErrorStatus", NSManager)
            If Not objNode Is Nothing Then
                If mvareErrorStatus Is Nothing Then mvareErrorStatus = New solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRErrorStatus
                Call mvareErrorStatus.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareErrorStatus = Nothing
            End If
            objNode = .SelectSingleNode("EMR:ErrorMessage", NSManager)
            If Not objNode Is Nothing Then
                If mvareErrorMessage Is Nothing Then mvareErrorMessage = New solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRErrorMessage
                Call mvareErrorMessage.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareErrorMessage = Nothing
            End If
        End With
        objNodeList = Nothing
        objNode = Nothing
    End Sub
    ''' <summary>
    ''' Attribute properties work on the root directly, so their values survive GenerateXML, which
    ''' removes only child elements. GetAttribute returns an empty string when the attribute is
    ''' absent.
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
            Call InitElement()
            ' Title, Lower, Upper and Mixed pass without a check. Any other value raises an error
            ' only when mvarSTValidations is true, and otherwise it is written just like a listed
            ' one.
            Select Case Value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRDeletePatient.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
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
    ''' Reading creates an empty part when none is set, so a mere read makes an Instance child
    ''' appear in the next xmlNode output; assigning Nothing drops it from that output.
    ''' </summary>
    Public Property eInstance() As solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRInstance
        Get
            InitElement()
            If mvareInstance Is Nothing Then mvareInstance = New solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRInstance
            Return mvareInstance
        End Get
        Set(ByVal Value As solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRInstance)
            Call InitElement()
            mvareInstance = Value
        End Set
    End Property
    ''' <summary>
    ''' Same lazy creation as eInstance, and the same holds for eErrorStatus and eErrorMessage
    ''' below.
    ''' </summary>
    Public Property eRunMode() As solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRRunMode
        Get
            InitElement()
            If mvareRunMode Is Nothing Then mvareRunMode = New solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRRunMode
            Return mvareRunMode
        End Get
        Set(ByVal Value As solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRRunMode)
            Call InitElement()
            mvareRunMode = Value
        End Set
    End Property
    Public Property eErrorStatus() As solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRErrorStatus
        Get
            InitElement()
            If mvareErrorStatus Is Nothing Then mvareErrorStatus = New solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRErrorStatus
            Return mvareErrorStatus
        End Get
        Set(ByVal Value As solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRErrorStatus)
            Call InitElement()
            mvareErrorStatus = Value
        End Set
    End Property
    Public Property eErrorMessage() As solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRErrorMessage
        Get
            InitElement()
            If mvareErrorMessage Is Nothing Then mvareErrorMessage = New solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRErrorMessage
            Return mvareErrorMessage
        End Get
        Set(ByVal Value As solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRErrorMessage)
            Call InitElement()
            mvareErrorMessage = Value
        End Set
    End Property
End Class
