' Wraps one GetDiagnoses XML element in a private XmlDocument. Its attributes are exposed as
' properties, and its seven optional child elements are held as objects of other classes.
' Attribute properties read and write the element directly. Child objects live in fields and
' become XML only when xmlNode calls GenerateXML, which rebuilds every child element from scratch.
' LoadXMLNode works the other way: it replaces the document content with an imported copy of a
' node, and LoadNodes then fills or clears each child field from the matching element.
Option Strict Off
Option Explicit On

Public Class xEMRGetDiagnoses

    ''' <summary>
    ''' Prefix placed before the local name when the root element is created. New sets it to EMR,
    ''' the same prefix hard-coded into the child element names and the XPath queries below.
    ''' </summary>
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    ''' <summary>
    ''' Namespace URI given to the root element. ClsNamespace exposes it, the same way GenerateXML
    ''' reads each child object's ClsNamespace to build that child's element.
    ''' </summary>
    Private mvarClsNamespace As String
    ''' <summary>
    ''' Local name of the root element, set in New.
    ''' </summary>
    Private mvarClsSchemaName As String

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
    ''' The element that holds all attributes and child elements. It stays Nothing until InitElement
    ''' creates it or LoadNodes points it at the loaded document element.
    ''' </summary>
    Private mvarXMLElement As System.Xml.XmlElement

    ''' <summary>
    ''' Creates the root element lazily, once. Later calls do nothing, so an element loaded by
    ''' LoadXMLNode is kept rather than replaced.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            ' An empty prefix gives an unqualified name such as GetDiagnoses. Otherwise the
            ' qualified name becomes EMR:GetDiagnoses; both cases use the class namespace.
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            ' Appending makes the new element the document element, which LoadXMLNode removes
            ' before it imports a replacement.
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            ' Each read rebuilds the child elements from the current child objects. The returned
            ' element therefore reflects changes made through the e properties since the last
            ' read.
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Owns the root element and every node imported into it. Nodes from other documents must pass
    ''' through ImportNode before they can be attached here.
    ''' </summary>
    Private mvarXMLDOM As System.Xml.XmlDocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer

    ''' <summary>
    ''' The parameter is ByRef but is only read. Returns True on success and False if any step
    ''' throws, including a failure inside a child object's LoadXMLNode.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
        Try
            With mvarXMLDOM
                ' A document allows only one document element, so the current one is removed
                ' before the import.
                If (Not .DocumentElement Is Nothing) Then
                    .RemoveChild(.DocumentElement)
                End If
                If Not objXMLNode Is Nothing Then
                    ' ImportNode with deep set to True copies the whole subtree into this document
                    ' and leaves the caller's node where it was.
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If
                ' When objXMLNode is Nothing, the document is left empty and mvarXMLElement
                ' becomes Nothing. LoadNodes then throws on its first query, so the call returns
                ' False.
                LoadNodes()
            End With
            LoadXMLNode = True
        Catch ex As System.Exception
            LoadXMLNode = False
        End Try
    End Function
    Public Sub New()
        MyBase.New()
        ' The document must exist before InitElement can create nodes in it, so it is built first.
        InitDOM()
        ' EMR must match the EMR: prefix written literally in GenerateXML and LoadNodes.
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "GetDiagnoses"
    End Sub
    Private Sub InitDOM()
        mvarXMLDOM = New System.Xml.XmlDocument
    End Sub

    ''' <summary>
    ''' Rebuilds the child elements in a fixed order (Diagnoses, DiagnosesNamespace, Instance,
    ''' RunMode, ErrorStatus, ErrorMessage, Query) and skips any field that is Nothing. Each child
    ''' is written as a new EMR-prefixed element in that child's own namespace, and then the child's
    ''' attributes and child nodes are copied into it.
    ''' </summary>
    Private Sub GenerateXML()
        Dim iNode As System.Xml.XmlNode
        Dim iAttrib As System.Xml.XmlNode
        Dim oNode As System.Xml.XmlNode
        Dim oAttr As System.Xml.XmlAttribute
        Dim oNodeList As System.Xml.XmlNodeList

        ' Makes sure a root element exists before its children are cleared and rebuilt.
        InitElement()

        oNodeList = mvarXMLElement.SelectNodes("./*")
        For Each iNode In oNodeList
            mvarXMLElement.RemoveChild(iNode)
        Next
        oNodeList = Nothing

        If Not (mvareDiagnoses Is Nothing) Then
            ' AppendChild returns the appended node, so oNode becomes the new Diagnoses element.
            ' The child object's xmlNode supplies the attributes and nodes copied into it below.
            oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Diagnoses", mvareDiagnoses.ClsNamespace))
            For Each oAttr In mvareDiagnoses.xmlNode.Attributes
                ' SetNamedItem replaces any attribute with the same name, so the last copy wins.
                oNode.Attributes.SetNamedItem(oAttr.Clone)
            Next
            For Each iAttrib In mvareDiagnoses.xmlNode.ChildNodes
                ' Each child node is cloned deep and imported, so the child object's own element
                ' is left untouched and the copy belongs to this document.
                oNode.AppendChild(mvarXMLDOM.ImportNode(iAttrib.CloneNode(True), True))
            Next
            oNode = Nothing
        End If

        ' Uses the same copy pattern as Diagnoses; only the element name and the source field
        ' differ.
        If Not (mvareDiagnosesNamespace Is Nothing) Then
            oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:DiagnosesNamespace", mvareDiagnosesNamespace.ClsNamespace))
            For Each oAttr In mvareDiagnosesNamespace.xmlNode.Attributes
                oNode.Attributes.SetNamedItem(oAttr.Clone)
            Next
            For Each iAttrib In mvareDiagnosesNamespace.xmlNode.ChildNodes
                oNode.AppendChild(mvarXMLDOM.ImportNode(iAttrib.CloneNode(True), True))
            Next
            oNode = Nothing
        End If

        If Not (mvareInstance Is Nothing) Then
            oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
            For Each oAttr In mvareInstance.xmlNode.Attributes
                oNode.Attributes.SetNamedItem(oAttr.Clone)
            Next
            For Each iAttrib In mvareInstance.xmlNode.ChildNodes
                oNode.AppendChild(mvarXMLDOM.ImportNode(iAttrib.CloneNode(True), True))
            Next
            oNode = Nothing
        End If

        If Not (mvareRunMode Is Nothing) Then
            oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
            For Each oAttr In mvareRunMode.xmlNode.Attributes
                oNode.Attributes.SetNamedItem(oAttr.Clone)
            Next
            For Each iAttrib In mvareRunMode.xmlNode.ChildNodes
                oNode.AppendChild(mvarXMLDOM.ImportNode(iAttrib.CloneNode(True), True))
            Next
            oNode = Nothing
        End If

        If Not (mvareErrorStatus Is Nothing) Then
            oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
            For Each oAttr In mvareErrorStatus.xmlNode.Attributes
                oNode.Attributes.SetNamedItem(oAttr.Clone)
            Next
            For Each iAttrib In mvareErrorStatus.xmlNode.ChildNodes
                oNode.AppendChild(mvarXMLDOM.ImportNode(iAttrib.CloneNode(True), True))
            Next
            oNode = Nothing
        End If

        If Not (mvareErrorMessage Is Nothing) Then
            oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
            For Each oAttr In mvareErrorMessage.xmlNode.Attributes
                oNode.Attributes.SetNamedItem(oAttr.Clone)
            Next
            For Each iAttrib In mvareErrorMessage.xmlNode.ChildNodes
                oNode.AppendChild(mvarXMLDOM.ImportNode(iAttrib.CloneNode(True), True))
            Next
            oNode = Nothing
        End If

        ' Query is handled last, so when present it is the final child element in the output.
        If Not (mvareQuery Is Nothing) Then
            oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Query", mvareQuery.ClsNamespace))
            For Each oAttr In mvareQuery.xmlNode.Attributes
                oNode.Attributes.SetNamedItem(oAttr.Clone)
            Next
            For Each iAttrib In mvareQuery.xmlNode.ChildNodes
                oNode.AppendChild(mvarXMLDOM.ImportNode(iAttrib.CloneNode(True), True))
            Next
            oNode = Nothing
        End If

        iAttrib = Nothing
        oAttr = Nothing
    End Sub


    ''' <summary>
    ''' Only child elements present in the loaded node are read. A child object already set is
    ''' dropped when the matching element is absent. When the element is present, the
    ''' existing object is reused and reloaded rather than replaced.
    ''' </summary>
    Private Sub LoadNodes()

        Dim oNode As System.Xml.XmlNode
        Dim oNodeList As System.Xml.XmlNodeList

        'Initialize XML Node
        mvarXMLElement = mvarXMLDOM.DocumentElement

        ' Each lookup passes NSManager so the EMR prefix in the XPath can resolve to a namespace.
        ' SelectSingleNode takes only the first match, so any repeated child element after the
        ' first is ignored.
        With mvarXMLElement
            oNode = .SelectSingleNode("EMR:Diagnoses", NSManager)
            If Not (oNode Is Nothing) Then
                ' Reusing an existing object keeps any reference a caller got from eDiagnoses
                ' valid after a reload.
                If mvareDiagnoses Is Nothing Then mvareDiagnoses = New xEMRDiagnoses
                Call mvareDiagnoses.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareDiagnoses = Nothing
            End If

            oNode = .SelectSingleNode("EMR:DiagnosesNamespace", NSManager)
            If Not (oNode Is Nothing) Then
                If mvareDiagnosesNamespace Is Nothing Then mvareDiagnosesNamespace = New xEMRDiagnosesNamespace
                Call mvareDiagnosesNamespace.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareDiagnosesNamespace = Nothing
            End If

            oNode = .SelectSingleNode("EMR:Instance", NSManager)
            If Not (oNode Is Nothing) Then
                If mvareInstance Is Nothing Then mvareInstance = New xEMRInstance
                Call mvareInstance.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareInstance = Nothing
            End If

            oNode = .SelectSingleNode("EMR:RunMode", NSManager)
            If Not (oNode Is Nothing) Then
                If mvareRunMode Is Nothing Then mvareRunMode = New xEMRRunMode
                Call mvareRunMode.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareRunMode = Nothing
            End If

            oNode = .SelectSingleNode("EMR:ErrorStatus", NSManager)
            If Not (oNode Is Nothing) Then
                If mvareErrorStatus Is Nothing Then mvareErrorStatus = New xEMRErrorStatus
                Call mvareErrorStatus.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareErrorStatus = Nothing
            End If

            oNode = .SelectSingleNode("EMR:ErrorMessage", NSManager)
            If Not (oNode Is Nothing) Then
                If mvareErrorMessage Is Nothing Then mvareErrorMessage = New xEMRErrorMessage
                Call mvareErrorMessage.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareErrorMessage = Nothing
            End If

            ' Example: a loaded node with only Instance and Query children leaves the other five
            ' fields Nothing, so the next xmlNode read emits just those two elements.
            oNode = .SelectSingleNode("EMR:Query", NSManager)
            If Not (oNode Is Nothing) Then
                If mvareQuery Is Nothing Then mvareQuery = New xEMRQuery
                Call mvareQuery.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareQuery = Nothing
            End If

        End With

        oNodeList = Nothing
        oNode = Nothing
    End Sub

    '========================================================================
    Public Property aID() As Object
        Get
            ' InitElement runs first, so reading an attribute on a fresh object creates the root
            ' element instead of failing on Nothing.
            InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            ' Value is typed Object. With Option Strict Off, it is converted to String late-bound
            ' when passed to SetAttribute.
            mvarXMLElement.SetAttribute("ID", Value)
        End Set
    End Property


    '========================================================================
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


    '========================================================================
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


    '========================================================================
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


    '========================================================================
    Public Property aKeyCase() As Object
        Get
            ' Returns whatever was stored, which need not be a valid KeyCase if validations were
            ' off when it was set.
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            ' Called before validation so that mvarXMLElement.LocalName is available for the error
            ' message.
            InitElement()
            ' Only Title, Lower, Upper and Mixed pass; their empty Case branch falls through to
            ' the store below.
            Select Case Value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    ' With mvarSTValidations on, a value such as Sentence raises vbObjectError +
                    ' INVALIDENUMVALUE and the attribute is not written. With it off, the value is
                    ' stored anyway.
                    If mvarSTValidations Then
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGetDiagnoses.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                    Else
                        'No error - store anyway
                    End If
            End Select
            mvarXMLElement.SetAttribute("KeyCase", Value)
        End Set
    End Property


    '========================================================================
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


    '========================================================================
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


    '========================================================================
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

    '========================================================================
    Private mvareDiagnoses As xEMRDiagnoses
    Public Property eDiagnoses() As xEMRDiagnoses
        Get
            InitElement()
            ' Reading creates a child object when none is set. Merely reading this property
            ' therefore makes the next xmlNode emit an EMR:Diagnoses element.
            If mvareDiagnoses Is Nothing Then mvareDiagnoses = New xEMRDiagnoses
            eDiagnoses = mvareDiagnoses
        End Get
        Set(ByVal Value As xEMRDiagnoses)
            ' This call only ensures the root exists. The assigned child is not written into the
            ' XML until GenerateXML next runs.
            InitElement()
            ' Assigning Nothing drops the Diagnoses element the next time GenerateXML rebuilds the
            ' children; until then, the element already in the document stays.
            mvareDiagnoses = Value
        End Set
    End Property

    Private mvareDiagnosesNamespace As xEMRDiagnosesNamespace
    Public Property eDiagnosesNamespace() As xEMRDiagnosesNamespace
        Get
            InitElement()
            If mvareDiagnosesNamespace Is Nothing Then mvareDiagnosesNamespace = New xEMRDiagnosesNamespace
            eDiagnosesNamespace = mvareDiagnosesNamespace
        End Get
        Set(ByVal Value As xEMRDiagnosesNamespace)
            InitElement()
            mvareDiagnosesNamespace = Value
        End Set
    End Property

    Private mvareInstance As xEMRInstance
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

    Private mvareRunMode As xEMRRunMode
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

    Private mvareErrorStatus As xEMRErrorStatus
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

    Private mvareErrorMessage As xEMRErrorMessage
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

    Private mvareQuery As xEMRQuery
    ''' <summary>
    ''' Uses the same lazy-create getter as the other child properties. The Query element appears in
    ''' the output whenever this property has been read or set to an object.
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
