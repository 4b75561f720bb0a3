' Wraps one UpdatePatient XML element in a private XmlDocument. Attributes are kept on the element
' itself, and the PatientNamespace, Instance, RunMode, ErrorStatus, ErrorMessage and Query
' children are held as part objects. A read of xmlNode throws away the element's child elements
' and writes them again from the part fields that are set. LoadXMLNode imports a node and fills or
' clears each part field from the matching child. Every property first calls InitElement, which
' creates the root on demand, so the element always exists once any member has been used.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports System
Public Class xEMRUpdatePatient

    ''' <summary>
    ''' Prefix for the root's qualified name when InitElement creates it; empty means no prefix.
    ''' Child elements are written and looked up with a literal EMR prefix whatever this holds.
    ''' </summary>
    Dim mvarNamespacePrefix As String
    Dim mvarNamespace As String
    ''' <summary>
    ''' Namespace URI and local name of the root, fixed in New; InitElement uses both, and
    ''' ClsNamespace exposes the URI.
    ''' </summary>
    Dim mvarClsNamespace As String
    Dim mvarClsSchemaName As String

    ''' <summary>
    ''' The wrapped root. It stays Nothing until InitElement or LoadNodes assigns it; loading
    ''' Nothing sets it back to Nothing, after which InitElement creates a new empty root.
    ''' </summary>
    Dim mvarXMLElement As XmlElement
    ''' <summary>
    ''' Document that owns the root and all nodes built for it; nodes taken from part objects are
    ''' imported before being attached.
    ''' </summary>
    Dim mvarXMLDOM As XmlDocument

    Dim mvarIsEmpty As Boolean
    Dim iStatus As Integer

    ''' <summary>
    ''' Part objects for the six child elements; Nothing in a field means that child is not written
    ''' by GenerateXML.
    ''' </summary>
    Dim mvarePatientNamespace As solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRPatientNamespace
    Dim mvareInstance As solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRInstance
    Dim mvareRunMode As solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRRunMode
    Dim mvareErrorStatus As solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRErrorStatus
    Dim mvareErrorMessage As solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRErrorMessage
    Dim mvareQuery As solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRQuery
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
    ''' Runs its body only while there is no root yet. The guard matters because XmlDocument accepts
    ''' one document element, so appending a second would throw. Example: prefix EMR and schema name
    ''' UpdatePatient produce EMR:UpdatePatient in mvarClsNamespace.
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
    ''' The element is rebuilt on every read; child element references from an earlier read are then
    ''' detached, while root attributes remain.
    ''' </summary>
    Public ReadOnly Property xmlNode() As XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property
    ''' <summary>
    ''' Drops the current root, which must go first because the document allows one, then appends a
    ''' deep imported copy of objXMLNode and reloads the parts. With Nothing the document is left
    ''' empty, LoadNodes throws on the missing root, the catch returns False with every part as it
    ''' was, and the next property access creates a fresh root. The loaded root's name is not
    ''' compared with UpdatePatient.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Try
            With mvarXMLDOM
                If .DocumentElement IsNot Nothing Then .RemoveChild(.DocumentElement)
                If Not objXMLNode Is Nothing Then .AppendChild(.ImportNode(objXMLNode, True))
                ' Part objects already held are reused, not reset. A part absent from the new
                ' XML drops its earlier object and is not written again by the next xmlNode read.
                Call LoadNodes()
            End With
            ' Reports only that no exception escaped; what each part's own LoadXMLNode returned is
            ' ignored.
            LoadXMLNode = True
        Catch ex As System.Exception
            LoadXMLNode = False
        End Try
    End Function
    ''' <summary>
    ''' Only fixes the names; the root element is created later, by the first property access or
    ''' xmlNode read.
    ''' </summary>
    Public Sub New()
        Call InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "UpdatePatient"
    End Sub
    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument
    End Sub
    ''' <summary>
    ''' Writes the child elements from the part fields in the fixed order PatientNamespace,
    ''' Instance, RunMode, ErrorStatus, ErrorMessage, Query, regardless of the order in which they
    ''' appeared in loaded XML.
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
        ' The part's element is not attached itself. A new EMR:PatientNamespace element in the
        ' part's namespace receives cloned attributes and deep imported copies of the part
        ' element's children, so edits made to the part later show up only on the next xmlNode
        ' read.
        If Not mvarePatientNamespace Is Nothing Then
            objNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:PatientNamespace", mvarePatientNamespace.ClsNamespace))
            For Each objAttribute In mvarePatientNamespace.xmlNode.Attributes
                Call objNode.Attributes.SetNamedItem(objAttribute.Clone())
            Next
            For Each objNewNode In mvarePatientNamespace.xmlNode.ChildNodes
                ' ImportNode makes a copy owned by mvarXMLDOM, which AppendChild needs for nodes
                ' that belong to another document.
                Call objNode.AppendChild(mvarXMLDOM.ImportNode(objNewNode.CloneNode(True), True))
            Next
            objNode = Nothing
        End If

        Dim objinstanceNode As XmlNode
        Dim objinstanceNewNode As XmlNode
        Dim objinstanceAttribute As XmlAttribute

        ' Same copy pattern as PatientNamespace above, with only the literal element name changing
        ' for each part that follows.
        If Not mvareInstance Is Nothing Then

            objinstanceNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
            For Each objinstanceAttribute In mvareInstance.xmlNode.Attributes
                Call objinstanceNode.Attributes.SetNamedItem(objinstanceAttribute.Clone())
            Next
            For Each objinstanceNewNode In mvareInstance.xmlNode.ChildNodes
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
        Dim objQuery As XmlNode
        Dim objNewQuery As XmlNode
        Dim objQueryAttribute As XmlAttribute
        ' Query is appended last, so it always follows the error children in the output even when
        ' it came first in loaded XML.
        If Not mvareQuery Is Nothing Then
            objQuery = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Query", mvareQuery.ClsNamespace))
            For Each objQueryAttribute In mvareQuery.xmlNode.Attributes
                Call objQuery.Attributes.SetNamedItem(objQueryAttribute.Clone())
            Next
            For Each objNewQuery In mvareQuery.xmlNode.ChildNodes
                Call objQuery.AppendChild(mvarXMLDOM.ImportNode(objNewQuery.CloneNode(True), True))
            Next
            objQuery = Nothing
        End If
        objNewNode = Nothing
        objAttribute = Nothing
    End Sub
    ''' <summary>
    ''' Sets mvarXMLElement to the loaded root, then for each part name takes the first matching
    ''' child only; later duplicates are ignored. The EMR: paths need NSManager to define the EMR
    ''' prefix, otherwise SelectSingleNode throws and LoadXMLNode returns False.
    ''' </summary>
    Private Sub LoadNodes()
        mvarXMLElement = mvarXMLDOM.DocumentElement
        Dim objNode As XmlNode
        Dim objNodeList As XmlNodeList
        With mvarXMLElement
            objNode = .SelectSingleNode("EMR:PatientNamespace", NSManager)
            If Not objNode Is Nothing Then
                ' An existing part object is kept and reloaded, so a reference obtained earlier
                ' from ePatientNamespace is the object that receives the new data; a new one is
                ' made only when the field is empty.
                If mvarePatientNamespace Is Nothing Then mvarePatientNamespace = New solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRPatientNamespace
                Call mvarePatientNamespace.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvarePatientNamespace = Nothing
            End If
            ' An exception at any later step leaves the parts already processed holding the new
            ' XML and the remaining ones unchanged.
            objNode = .SelectSingleNode("EMR:Instance", NSManager)
            If Not objNode Is Nothing Then
                If mvareInstance Is Nothing Then mvareInstance = New solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRInstance
                Call mvareInstance.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareInstance = Nothing
            End If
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
            ' Query is looked up last; an update without a Query child clears mvareQuery, so the
            ' next xmlNode read omits it.
            objNode = .SelectSingleNode("EMR:Query", NSManager)
            If Not objNode Is Nothing Then
                If mvareQuery Is Nothing Then mvareQuery = New solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRQuery
                Call mvareQuery.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareQuery = Nothing
            End If
        End With
        objNodeList = Nothing
        objNode = Nothing
    End Sub
    ''' <summary>
    ''' Attribute properties read and write the root directly; GenerateXML removes only child
    ''' elements, so these values persist across xmlNode reads. A missing attribute reads as an
    ''' empty string.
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
            ' Title, Lower, Upper and Mixed are accepted. Any other value raises an error only
            ' when mvarSTValidations is true; otherwise it is stored unchanged.
            Select Case Value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRUpdatePatient.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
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
    ''' The getter creates an empty part when none exists, so just reading it adds a
    ''' PatientNamespace child to the next xmlNode output; setting Nothing removes that child.
    ''' </summary>
    Public Property ePatientNamespace() As solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRPatientNamespace
        Get
            InitElement()
            If mvarePatientNamespace Is Nothing Then mvarePatientNamespace = New solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRPatientNamespace
            Return mvarePatientNamespace
        End Get
        Set(ByVal Value As solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRPatientNamespace)
            ' Calls InitElement like every other property, so the root exists after any property
            ' access, even one that only changes a field.
            Call InitElement()
            mvarePatientNamespace = Value
        End Set
    End Property
    ''' <summary>
    ''' Same lazy creation on read as ePatientNamespace; the RunMode, ErrorStatus and ErrorMessage
    ''' properties below behave the same way.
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
    ''' <summary>
    ''' Reading eQuery to check it creates an empty Query part, which GenerateXML will then write as
    ''' an EMR:Query child.
    ''' </summary>
    Public Property eQuery() As solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRQuery
        Get
            InitElement()
            If mvareQuery Is Nothing Then mvareQuery = New solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRQuery
            Return mvareQuery
        End Get
        Set(ByVal Value As solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRQuery)
            Call InitElement()
            mvareQuery = Value
        End Set
    End Property
End Class
