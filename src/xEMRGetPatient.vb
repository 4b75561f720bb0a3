' Wraps a GetPatient XML element and holds its twelve optional child elements as separate typed
' objects, moving data between the two forms on demand. LoadXMLNode imports an element into the
' private XmlDocument, and LoadNodes then splits its children into the sub-objects. Reading
' xmlNode runs GenerateXML, which rebuilds the children from whichever sub-objects are set. Root
' attributes are read and written directly on the element by the a-prefixed properties, so they
' survive regeneration, while child elements in the DOM are only a snapshot until the next read of
' xmlNode. Each attribute and sub-object property calls InitElement first, so the root exists
' before it is touched.
Option Explicit On
Option Strict Off

Imports System
Imports System.Xml

''' <summary>
''' The sub-object fields, not the DOM children, are the state of record for child elements; the DOM
''' copy of them is rebuilt from these fields every time xmlNode is read.
''' </summary>
Public Class xEMRGetPatient

    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    ''' <summary>
    ''' The GetPatient root element. It is Nothing until InitElement creates it or LoadNodes points
    ''' it at an imported root.
    ''' </summary>
    Private mvarXMLElement As XmlElement
    ''' <summary>
    ''' Private document that owns the root and every node GenerateXML creates. It holds at most one
    ''' document element.
    ''' </summary>
    Private mvarXMLDOM As XmlDocument
    Private mvarIsEmpty As Boolean

    Private iStatus As Integer

    ''' <summary>
    ''' Each sub-object field left as Nothing means that child element is left out of the generated
    ''' XML.
    ''' </summary>
    Private mvarePatientID As xEMRPatientID
    Private mvarePatient As xEMRPatient
    Private mvarePatientNamespace As xEMRPatientNamespace
    Private mvareInstance As xEMRInstance
    Private mvareCreatedDate As xEMRCreatedDate
    Private mvareCreatedBy As xEMRCreatedBy
    Private mvareUpdatedDate As xEMRUpdatedDate
    Private mvareUpdatedBy As xEMRUpdatedBy
    Private mvareRunMode As xEMRRunMode
    Private mvareErrorStatus As xEMRErrorStatus
    Private mvareErrorMessage As xEMRErrorMessage
    Private mvareQuery As xEMRQuery

    ''' <summary>
    ''' Namespace URI used when the root is created. It is exposed the same way GenerateXML reads
    ''' each sub-object's ClsNamespace to name the element it builds for it.
    ''' </summary>
    ReadOnly Property ClsNamespace() As String
        Get
            ClsNamespace = mvarClsNamespace
        End Get
    End Property

    ReadOnly Property NamespacePrefix() As String
        Get
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property

    ''' <summary>
    ''' Creates the root lazily and only once, so later calls are cheap no-ops. After a load, the
    ''' field already points at the imported root, so nothing new is created.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            ' An empty prefix gives an unprefixed name. The constructor sets the prefix to EMR, so
            ' by default the Else branch runs and the qualified name becomes EMR:GetPatient.
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            ' The root must sit in the document because XmlDocument accepts a single document
            ' element. The Nothing test above keeps a second root from being appended.
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    ''' <summary>
    ''' Each read regenerates the child elements before returning the live root. Child elements a
    ''' caller adds to the returned node are therefore discarded on the next read, while attributes
    ''' set on it are kept.
    ''' </summary>
    ReadOnly Property xmlNode() As XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Replaces the current content with a copy of objXMLNode and reloads every sub-object from it.
    ''' It returns True on success.
    ''' </summary>
    Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Try
            With mvarXMLDOM
                ' The old root is removed first because the document can hold only one document
                ' element.
                If (Not (.DocumentElement Is Nothing)) Then .RemoveChild(.DocumentElement)
                ' ImportNode with deep set to True copies the whole subtree into this document, so
                ' the caller's node, which may belong to another document, is never modified. A
                ' Nothing argument leaves the document empty, and LoadNodes then fails on the
                ' missing root, so the call returns False.
                If (Not (objXMLNode Is Nothing)) Then .AppendChild(.ImportNode(objXMLNode, True))
                LoadNodes()
            End With
            LoadXMLNode = True
        Catch ex As Exception
            ' Any exception becomes False with no detail. Fields already reassigned by LoadNodes
            ' before the failure keep their new values.
            Return False
        End Try
    End Function

    Public Sub New()
        Call InitDOM()
        ' The EMR prefix matches the hard-coded EMR: names that GenerateXML writes and LoadNodes
        ' queries.
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "GetPatient"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument
    End Sub

    ''' <summary>
    ''' Rebuilds the element children of the root from the sub-object fields. It clears the old
    ''' children first, then appends one child per non-Nothing field in a fixed order: PatientID,
    ''' Patient, PatientNamespace, Instance, CreatedDate, CreatedBy, UpdatedDate, UpdatedBy,
    ''' RunMode, ErrorStatus, ErrorMessage, Query. For example, if only Query and PatientID are set,
    ''' the output is PatientID followed by Query, whatever order they were loaded or assigned in.
    ''' </summary>
    Private Sub GenerateXML()
        Dim listNode As XmlNodeList
        Dim node As XmlNode
        Dim clsNode As XmlNode
        Dim attr As XmlAttribute

        InitElement()

        listNode = mvarXMLElement.SelectNodes("./*")
        For Each node In listNode
            mvarXMLElement.RemoveChild(node)
        Next
        listNode = Nothing

        ' Each block below follows the same steps. It creates an EMR:-prefixed element in the
        ' sub-object's own namespace, copies that sub-object's root attributes, and imports deep
        ' clones of its children. The output therefore shares no nodes with the sub-object's
        ' document.
        If (Not mvarePatientID Is Nothing) Then
            Dim nodeePatientID As XmlNode
            nodeePatientID = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:PatientID", mvarePatientID.ClsNamespace))
            ' Attributes are copied one by one with SetNamedItem, so an attribute of the same name
            ' would be replaced rather than duplicated.
            For Each attr In mvarePatientID.xmlNode.Attributes
                nodeePatientID.Attributes.SetNamedItem(attr.Clone)
            Next
            For Each clsNode In mvarePatientID.xmlNode.ChildNodes
                ' CloneNode leaves the sub-object's nodes untouched, and ImportNode re-homes the
                ' copy into this document so AppendChild can accept it.
                nodeePatientID.AppendChild(mvarXMLDOM.ImportNode(clsNode.CloneNode(True), True))
            Next
            nodeePatientID = Nothing
        End If

        If (Not mvarePatient Is Nothing) Then
            Dim nodeePatient As XmlNode
            nodeePatient = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Patient", mvarePatient.ClsNamespace))
            For Each attr In mvarePatient.xmlNode.Attributes
                nodeePatient.Attributes.SetNamedItem(attr.Clone)
            Next
            For Each clsNode In mvarePatient.xmlNode.ChildNodes
                nodeePatient.AppendChild(mvarXMLDOM.ImportNode(clsNode.CloneNode(True), True))
            Next
            nodeePatient = Nothing
        End If

        ' PatientNamespace follows the same copy pattern. Its local variable name differs from the
        ' other blocks but has no effect on the output.
        If (Not mvarePatientNamespace Is Nothing) Then
            Dim nodePatientNamespaceNode As XmlNode
            nodePatientNamespaceNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:PatientNamespace", mvarePatientNamespace.ClsNamespace))
            For Each attr In mvarePatientNamespace.xmlNode.Attributes
                nodePatientNamespaceNode.Attributes.SetNamedItem(attr.Clone)
            Next
            For Each clsNode In mvarePatientNamespace.xmlNode.ChildNodes
                nodePatientNamespaceNode.AppendChild(mvarXMLDOM.ImportNode(clsNode.CloneNode(True), True))
            Next
            nodePatientNamespaceNode = Nothing
        End If

        If (Not mvareInstance Is Nothing) Then
            Dim nodeInstance As XmlNode
            nodeInstance = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
            For Each attr In mvareInstance.xmlNode.Attributes
                nodeInstance.Attributes.SetNamedItem(attr.Clone)
            Next
            For Each clsNode In mvareInstance.xmlNode.ChildNodes
                nodeInstance.AppendChild(mvarXMLDOM.ImportNode(clsNode.CloneNode(True), True))
            Next
            nodeInstance = Nothing
        End If

        If (Not mvareCreatedDate Is Nothing) Then
            Dim nodeCreatedDate As XmlNode
            nodeCreatedDate = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:CreatedDate", mvareCreatedDate.ClsNamespace))
            For Each attr In mvareCreatedDate.xmlNode.Attributes
                nodeCreatedDate.Attributes.SetNamedItem(attr.Clone)
            Next
            For Each clsNode In mvareCreatedDate.xmlNode.ChildNodes
                nodeCreatedDate.AppendChild(mvarXMLDOM.ImportNode(clsNode.CloneNode(True), True))
            Next
            nodeCreatedDate = Nothing
        End If

        If (Not mvareCreatedBy Is Nothing) Then
            Dim nodeCreatedBy As XmlNode
            nodeCreatedBy = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:CreatedBy", mvareCreatedBy.ClsNamespace))
            For Each attr In mvareCreatedBy.xmlNode.Attributes
                nodeCreatedBy.Attributes.SetNamedItem(attr.Clone)
            Next
            For Each clsNode In mvareCreatedBy.xmlNode.ChildNodes
                nodeCreatedBy.AppendChild(mvarXMLDOM.ImportNode(clsNode.CloneNode(True), True))
            Next
            nodeCreatedBy = Nothing
        End If

        If (Not mvareUpdatedDate Is Nothing) Then
            Dim nodeUpdatedDate As XmlNode
            nodeUpdatedDate = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:UpdatedDate", mvareUpdatedDate.ClsNamespace))
            For Each attr In mvareUpdatedDate.xmlNode.Attributes
                nodeUpdatedDate.Attributes.SetNamedItem(attr.Clone)
            Next
            For Each clsNode In mvareUpdatedDate.xmlNode.ChildNodes
                nodeUpdatedDate.AppendChild(mvarXMLDOM.ImportNode(clsNode.CloneNode(True), True))
            Next
            nodeUpdatedDate = Nothing
        End If

        If (Not mvareUpdatedBy Is Nothing) Then
            Dim nodeUpdatedBy As XmlNode
            nodeUpdatedBy = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:UpdatedBy", mvareUpdatedBy.ClsNamespace))
            For Each attr In mvareUpdatedBy.xmlNode.Attributes
                nodeUpdatedBy.Attributes.SetNamedItem(attr.Clone)
            Next
            For Each clsNode In mvareUpdatedBy.xmlNode.ChildNodes
                nodeUpdatedBy.AppendChild(mvarXMLDOM.ImportNode(clsNode.CloneNode(True), True))
            Next
            nodeUpdatedBy = Nothing
        End If

        If (Not mvareRunMode Is Nothing) Then
            Dim nodeRunMode As XmlNode
            nodeRunMode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
            For Each attr In mvareRunMode.xmlNode.Attributes
                nodeRunMode.Attributes.SetNamedItem(attr.Clone)
            Next
            For Each clsNode In mvareRunMode.xmlNode.ChildNodes
                nodeRunMode.AppendChild(mvarXMLDOM.ImportNode(clsNode.CloneNode(True), True))
            Next
            nodeRunMode = Nothing
        End If

        ' ErrorStatus and ErrorMessage are emitted only when their fields are set, either by a
        ' load or by touching the property getters.
        If (Not mvareErrorStatus Is Nothing) Then
            Dim nodeErrorStatus As XmlNode
            nodeErrorStatus = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
            For Each attr In mvareErrorStatus.xmlNode.Attributes
                nodeErrorStatus.Attributes.SetNamedItem(attr.Clone)
            Next
            For Each clsNode In mvareErrorStatus.xmlNode.ChildNodes
                nodeErrorStatus.AppendChild(mvarXMLDOM.ImportNode(clsNode.CloneNode(True), True))
            Next
            nodeErrorStatus = Nothing
        End If

        If (Not mvareErrorMessage Is Nothing) Then
            Dim nodeErrorMessage As XmlNode
            nodeErrorMessage = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
            For Each attr In mvareErrorMessage.xmlNode.Attributes
                nodeErrorMessage.Attributes.SetNamedItem(attr.Clone)
            Next
            For Each clsNode In mvareErrorMessage.xmlNode.ChildNodes
                nodeErrorMessage.AppendChild(mvarXMLDOM.ImportNode(clsNode.CloneNode(True), True))
            Next
            nodeErrorMessage = Nothing
        End If

        ' Query is always the last child when present, because this block runs after all the
        ' others.
        If (Not mvareQuery Is Nothing) Then
            Dim nodeQuery As XmlNode
            nodeQuery = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Query", mvareQuery.ClsNamespace))
            For Each attr In mvareQuery.xmlNode.Attributes
                nodeQuery.Attributes.SetNamedItem(attr.Clone)
            Next
            For Each clsNode In mvareQuery.xmlNode.ChildNodes
                nodeQuery.AppendChild(mvarXMLDOM.ImportNode(clsNode.CloneNode(True), True))
            Next
            nodeQuery = Nothing
        End If

        clsNode = Nothing
        attr = Nothing
    End Sub

''' <summary>
''' Rebinds the root field to the imported document element, then fills or clears each sub-object
''' from the matching child. Lookups resolve the EMR prefix through NSManager, so the incoming
''' document is matched by namespace URI, not by the prefix it happens to use.
''' </summary>
Private Sub LoadNodes()
    Dim clsNode As XmlNode
    Dim listNode As XmlNodeList
    ' Pointing the field at the imported root lets the a-prefixed properties read the loaded
    ' attributes, and it keeps InitElement from creating a second root.
    mvarXMLElement = mvarXMLDOM.DocumentElement
    With mvarXMLElement
        ' SelectSingleNode returns only the first match. If the input has two PatientID children,
        ' the second is ignored and disappears at the next GenerateXML.
        clsNode = .SelectSingleNode("EMR:PatientID", NSManager)
        If (Not (clsNode Is Nothing)) Then
            ' An existing sub-object is reused and reloaded. One whose element is missing from the
            ' new XML is cleared.
            If mvarePatientID Is Nothing Then mvarePatientID = New xEMRPatientID
            mvarePatientID.LoadXMLNode(clsNode)
            clsNode = Nothing
        Else
            ' Clearing the field means a stale value from an earlier load cannot reappear in
            ' generated output.
            mvarePatientID = Nothing
        End If
        clsNode = .SelectSingleNode("EMR:Patient", NSManager)
        If (Not (clsNode Is Nothing)) Then
            If mvarePatient Is Nothing Then mvarePatient = New xEMRPatient
            mvarePatient.LoadXMLNode(clsNode)
            clsNode = Nothing
        Else
            mvarePatient = Nothing
        End If
        clsNode = .SelectSingleNode("EMR:PatientNamespace", NSManager)
        If (Not (clsNode Is Nothing)) Then
            If mvarePatientNamespace Is Nothing Then mvarePatientNamespace = New xEMRPatientNamespace
            mvarePatientNamespace.LoadXMLNode(clsNode)
            clsNode = Nothing
        Else
            mvarePatientNamespace = Nothing
        End If
        clsNode = .SelectSingleNode("EMR:Instance", NSManager)
        If (Not (clsNode Is Nothing)) Then
            If mvareInstance Is Nothing Then mvareInstance = New xEMRInstance
            mvareInstance.LoadXMLNode(clsNode)
            clsNode = Nothing
        Else
            mvareInstance = Nothing
        End If
        clsNode = .SelectSingleNode("EMR:CreatedDate", NSManager)
        If (Not (clsNode Is Nothing)) Then
            If mvareCreatedDate Is Nothing Then mvareCreatedDate = New xEMRCreatedDate
            mvareCreatedDate.LoadXMLNode(clsNode)
            clsNode = Nothing
        Else
            mvareCreatedDate = Nothing
        End If
        clsNode = .SelectSingleNode("EMR:CreatedBy", NSManager)
        If (Not (clsNode Is Nothing)) Then
            If mvareCreatedBy Is Nothing Then mvareCreatedBy = New xEMRCreatedBy
            mvareCreatedBy.LoadXMLNode(clsNode)
            clsNode = Nothing
        Else
            mvareCreatedBy = Nothing
        End If
        clsNode = .SelectSingleNode("EMR:UpdatedDate", NSManager)
        If (Not (clsNode Is Nothing)) Then
            If mvareUpdatedDate Is Nothing Then mvareUpdatedDate = New xEMRUpdatedDate
            mvareUpdatedDate.LoadXMLNode(clsNode)
            clsNode = Nothing
        Else
            mvareUpdatedDate = Nothing
        End If
        clsNode = .SelectSingleNode("EMR:UpdatedBy", NSManager)
        If (Not (clsNode Is Nothing)) Then
            If mvareUpdatedBy Is Nothing Then mvareUpdatedBy = New xEMRUpdatedBy
            mvareUpdatedBy.LoadXMLNode(clsNode)
            clsNode = Nothing
        Else
            mvareUpdatedBy = Nothing
        End If
        ' Elements outside these twelve names are never read into a field, so GenerateXML drops
        ' them at the next regeneration.
        clsNode = .SelectSingleNode("EMR:RunMode", NSManager)
        If (Not (clsNode Is Nothing)) Then
            If mvareRunMode Is Nothing Then mvareRunMode = New xEMRRunMode
            mvareRunMode.LoadXMLNode(clsNode)
            clsNode = Nothing
        Else
            mvareRunMode = Nothing
        End If
        clsNode = .SelectSingleNode("EMR:ErrorStatus", NSManager)
        If (Not (clsNode Is Nothing)) Then
            If mvareErrorStatus Is Nothing Then mvareErrorStatus = New xEMRErrorStatus
            mvareErrorStatus.LoadXMLNode(clsNode)
            clsNode = Nothing
        Else
            mvareErrorStatus = Nothing
        End If
        clsNode = .SelectSingleNode("EMR:ErrorMessage", NSManager)
        If (Not (clsNode Is Nothing)) Then
            If mvareErrorMessage Is Nothing Then mvareErrorMessage = New xEMRErrorMessage
            mvareErrorMessage.LoadXMLNode(clsNode)
            clsNode = Nothing
        Else
            mvareErrorMessage = Nothing
        End If
        clsNode = .SelectSingleNode("EMR:Query", NSManager)
        If (Not (clsNode Is Nothing)) Then
            If mvareQuery Is Nothing Then mvareQuery = New xEMRQuery
            mvareQuery.LoadXMLNode(clsNode)
            clsNode = Nothing
        Else
            mvareQuery = Nothing
        End If
    End With
    listNode = Nothing
    clsNode = Nothing
End Sub

    ''' <summary>
    ''' The type is left undeclared, so this is an Object property under Option Strict Off. The
    ''' getter returns an empty string when the attribute is absent, and the setter stores CStr of
    ''' whatever is passed.
    ''' </summary>
    Property aID()
        Get
            InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value)
            InitElement()
            mvarXMLElement.SetAttribute("ID", CStr(Value))
        End Set
    End Property

    ''' <summary>
    ''' Class is stored as a plain attribute. Because VB keywords are not reserved inside string
    ''' literals, the name needs no escaping.
    ''' </summary>
    Property aClass()
        Get
            InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal Value)
            InitElement()
            mvarXMLElement.SetAttribute("Class", CStr(Value))
        End Set
    End Property

    Property aAlias()
        Get
            InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal Value)
            InitElement()
            mvarXMLElement.SetAttribute("Alias", CStr(Value))
        End Set
    End Property

    ''' <summary>
    ''' Key goes through CStr like the other plain attributes. Only KeyCase below checks its value.
    ''' </summary>
    Property aKey()
        Get
            InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal Value)
            InitElement()
            mvarXMLElement.SetAttribute("Key", CStr(Value))
        End Set
    End Property

    ''' <summary>
    ''' KeyCase is the only attribute restricted to a fixed set of values.
    ''' </summary>
    Property aKeyCase()
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value)
            InitElement()
            ' Select Case compares strings exactly under the default binary comparison. For
            ' example, Upper is accepted, but upper falls to Case Else.
            Select Case Value
                Case "Title", "Lower", "Upper", "Mixed"

                Case Else
                    ' The error is raised only when mvarSTValidations is true. Otherwise an
                    ' unlisted value such as upper is still written by the next line.
                    If (mvarSTValidations) Then
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGetPatient.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select
            ' Unlike the other setters, the value is passed without CStr, so any conversion
            ' happens implicitly under Option Strict Off.
            mvarXMLElement.SetAttribute("KeyCase", Value)
        End Set
    End Property

    Property aType()
        Get
            InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal Value)
            InitElement()
            mvarXMLElement.SetAttribute("Type", CStr(Value))
        End Set
    End Property

    Property aSubtype()
        Get
            InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal Value)
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", CStr(Value))
        End Set
    End Property

    ''' <summary>
    ''' The attribute name href keeps lowercase to match the XML attribute exactly, because
    ''' GetAttribute and SetAttribute are case-sensitive.
    ''' </summary>
    Property ahref()
        Get
            InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal Value)
            InitElement()
            mvarXMLElement.SetAttribute("href", CStr(Value))
        End Set
    End Property

    ''' <summary>
    ''' The getter creates an empty sub-object on first read. Merely reading ePatientID on a fresh
    ''' instance therefore makes an empty PatientID element appear at the next GenerateXML. The
    ''' setter stores the reference it is given, so the caller and this object then share one
    ''' instance, and assigning Nothing drops the element from the output.
    ''' </summary>
    Public Property ePatientID() As xEMRPatientID
        Get
            InitElement()
            ' Lazy creation lets callers chain straight into the sub-object's members without a
            ' Nothing check.
            If mvarePatientID Is Nothing Then mvarePatientID = New xEMRPatientID
            ePatientID = mvarePatientID
        End Get
        Set(ByVal Value As xEMRPatientID)
            ' InitElement runs in setters too, so the root exists even when only sub-objects have
            ' been assigned.
            InitElement()
            mvarePatientID = Value
        End Set
    End Property

    Public Property ePatient() As xEMRPatient
        Get
            InitElement()
            If mvarePatient Is Nothing Then mvarePatient = New xEMRPatient
            ePatient = mvarePatient
        End Get
        Set(ByVal Value As xEMRPatient)
            InitElement()
            mvarePatient = Value
        End Set
    End Property

    Public Property ePatientNamespace() As xEMRPatientNamespace
        Get
            InitElement()
            If mvarePatientNamespace Is Nothing Then mvarePatientNamespace = New xEMRPatientNamespace
            ePatientNamespace = mvarePatientNamespace
        End Get
        Set(ByVal Value As xEMRPatientNamespace)
            InitElement()
            mvarePatientNamespace = Value
        End Set
    End Property

    ''' <summary>
    ''' Same lazy-create and reference-assignment rules as ePatientID apply to every sub-object
    ''' property below.
    ''' </summary>
    Public Property eInstance() As xEMRInstance
        Get
            InitElement()
            If mvareInstance Is Nothing Then mvareInstance = New xEMRInstance
            eInstance = mvareInstance
        End Get
        Set(ByVal Value As xEMRInstance)
            InitElement()
            mvareInstance = Value
        End Set
    End Property

    Public Property eCreatedDate() As xEMRCreatedDate
        Get
            InitElement()
            If mvareCreatedDate Is Nothing Then mvareCreatedDate = New xEMRCreatedDate
            eCreatedDate = mvareCreatedDate
        End Get
        Set(ByVal Value As xEMRCreatedDate)
            InitElement()
            mvareCreatedDate = Value
        End Set
    End Property

    Public Property eCreatedBy() As xEMRCreatedBy
        Get
            InitElement()
            If mvareCreatedBy Is Nothing Then mvareCreatedBy = New xEMRCreatedBy
            eCreatedBy = mvareCreatedBy
        End Get
        Set(ByVal Value As xEMRCreatedBy)
            InitElement()
            mvareCreatedBy = Value
        End Set
    End Property

    Public Property eUpdatedDate() As xEMRUpdatedDate
        Get
            InitElement()
            If mvareUpdatedDate Is Nothing Then mvareUpdatedDate = New xEMRUpdatedDate
            eUpdatedDate = mvareUpdatedDate
        End Get
        Set(ByVal Value As xEMRUpdatedDate)
            InitElement()
            mvareUpdatedDate = Value
        End Set
    End Property

    Public Property eUpdatedBy() As xEMRUpdatedBy
        Get
            InitElement()
            If mvareUpdatedBy Is Nothing Then mvareUpdatedBy = New xEMRUpdatedBy
            eUpdatedBy = mvareUpdatedBy
        End Get
        Set(ByVal Value As xEMRUpdatedBy)
            InitElement()
            mvareUpdatedBy = Value
        End Set
    End Property

    Public Property eRunMode() As xEMRRunMode
        Get
            InitElement()
            If mvareRunMode Is Nothing Then mvareRunMode = New xEMRRunMode
            eRunMode = mvareRunMode
        End Get
        Set(ByVal Value As xEMRRunMode)
            InitElement()
            mvareRunMode = Value
        End Set
    End Property

    ''' <summary>
    ''' Reading eErrorStatus to test for an error adds an empty ErrorStatus element to the next
    ''' generated XML.
    ''' </summary>
    Public Property eErrorStatus() As xEMRErrorStatus
        Get
            InitElement()
            If mvareErrorStatus Is Nothing Then mvareErrorStatus = New xEMRErrorStatus
            eErrorStatus = mvareErrorStatus
        End Get
        Set(ByVal Value As xEMRErrorStatus)
            InitElement()
            mvareErrorStatus = Value
        End Set
    End Property

    Public Property eErrorMessage() As xEMRErrorMessage
        Get
            InitElement()
            If mvareErrorMessage Is Nothing Then mvareErrorMessage = New xEMRErrorMessage
            eErrorMessage = mvareErrorMessage
        End Get
        Set(ByVal Value As xEMRErrorMessage)
            InitElement()
            mvareErrorMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' Query is the last sub-object. Like the others, the value assigned here is emitted only when
    ''' xmlNode is next read.
    ''' </summary>
    Public Property eQuery() As xEMRQuery
        Get
            InitElement()
            If mvareQuery Is Nothing Then mvareQuery = New xEMRQuery
            eQuery = mvareQuery
        End Get
        Set(ByVal Value As xEMRQuery)
            InitElement()
            mvareQuery = Value
        End Set
    End Property

End Class
