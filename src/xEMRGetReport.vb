' Wraps one GetReport XML element: its attributes live directly on a DOM element, and its seven
' optional child elements are held as separate wrapper objects. The attribute properties read and
' write the root element at once. Child objects become XML only when xmlNode is read, which
' rebuilds the children through GenerateXML in a fixed order. LoadXMLNode works the other way: it
' replaces the private document's root with a copy of the given node, and LoadNodes hands each
' matching child element to its wrapper. The attribute and child properties call InitElement
' first, so the root element exists before they touch it.
Option Strict Off
Option Explicit On

''' <summary>
''' class xEMRGetReport
''' </summary>
Public Class xEMRGetReport
    ''' <summary>
    ''' Set to "EMR" by the constructor; when it is empty, InitElement creates the root without a
    ''' prefix.
    ''' </summary>
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    ''' <summary>
    ''' Namespace URI of the root element. GenerateXML also passes this value to the parent when it
    ''' builds the element that stands for this object.
    ''' </summary>
    Private mvarClsNamespace As String
    ''' <summary>
    ''' Local name of the root element; with the "EMR" prefix the root becomes EMR:GetReport.
    ''' </summary>
    Private mvarClsSchemaName As String
    ''' <summary>
    ''' Root element of mvarXMLDOM. It stays Nothing until InitElement runs or LoadNodes takes the
    ''' loaded DocumentElement.
    ''' </summary>
    Private mvarXMLElement As Xml.XmlElement
    ''' <summary>
    ''' Private document that owns every node this object builds, so nodes from other documents must
    ''' be imported before they are appended here.
    ''' </summary>
    Private mvarXMLDOM As Xml.XmlDocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer
    ''' <summary>
    ''' Each mvare field holds one optional child; Nothing means GenerateXML writes no element for
    ''' it.
    ''' </summary>
    Private mvareReport As xEMRReport
    Private mvareReportNamespace As xEMRReportNamespace
    Private mvareInstance As xEMRInstance
    Private mvareRunMode As xEMRRunMode
    Private mvareErrorStatus As xEMRErrorStatus
    Private mvareErrorMessage As xEMRErrorMessage
    Private mvareQuery As xEMRQuery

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
    ''' Creates the root element only once, so the attribute and child properties can call this
    ''' freely. A second append would fail, because an XmlDocument allows just one document element.
    ''' </summary>
    Private Sub InitElement()
        If (mvarXMLElement Is Nothing) Then
            ' With the prefix "EMR" and name "GetReport", the qualified name built below is
            ' "EMR:GetReport" in mvarClsNamespace.
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = CType(mvarXMLDOM.CreateNode(Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace), Xml.XmlElement)
            Else
                mvarXMLElement = CType(mvarXMLDOM.CreateNode(Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace), Xml.XmlElement)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    ''' <summary>
    ''' Returns the XML node representing the current state of this object.
    ''' </summary>
    Public ReadOnly Property xmlNode() As Xml.XmlElement
        Get
            ' generate xml document
            GenerateXML()
            ' return element
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Loads internal state from XML.
    ''' </summary>
    ''' <returns>True if successful, false otherwise.</returns>
    Public Function LoadXMLNode(ByRef objXMLNode As Xml.XmlNode) As Boolean
        ' Any exception, including one thrown while a child loads, is turned into a False result;
        ' the document may already have lost its old root by then.
        Try
            With mvarXMLDOM
                ' remove all children
                Dim xmlDocRoot As Xml.XmlElement
                xmlDocRoot = .DocumentElement
                If (Not xmlDocRoot Is Nothing) Then
                    ' The old root must go before the import, since the document can hold only one
                    ' document element.
                    .RemoveChild(xmlDocRoot)
                End If
                ' load new node if specified
                If Not objXMLNode Is Nothing Then
                    ' ImportNode with deep=True copies the node into this document, so the
                    ' caller's node is neither moved nor changed, even though it is passed ByRef.
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If
                ' A child that is missing from the new XML drops whatever object it held before
                ' this call.
                LoadNodes()
            End With
            ' When objXMLNode is Nothing, the document is left without a root; LoadNodes then uses
            ' a Nothing element, the call throws, and the result is False.
            LoadXMLNode = True
        Catch objException As Exception
            LoadXMLNode = False
        End Try
    End Function

    ''' <summary>
    ''' The root element is not built here; the first property access or xmlNode read creates it
    ''' through InitElement.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Call InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "GetReport"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New Xml.XmlDocument()
    End Sub


    ''' <summary>
    ''' Rebuilds the root's child elements from the seven wrapper objects each time xmlNode is read.
    ''' Root attributes are not touched, so values set through aID and the other attribute
    ''' properties survive.
    ''' </summary>
    Private Sub GenerateXML()
        Dim xmlChildren As Xml.XmlNodeList
        Dim xmlNode As Xml.XmlNode
        Dim xmlChildNode As Xml.XmlNode
        Dim xmlChildAttribute As Xml.XmlAttribute
        Dim newChildNode As Xml.XmlNode
        '''''''''''''''''''''''''''''''''''''
        'create prefixed element in DOM
        '''''''''''''''''''''''''''''''''''''
        InitElement()
        '''''''''''''''''''''''''''''''''''''
        ' remove all children
        '''''''''''''''''''''''''''''''''''''
        xmlChildren = mvarXMLElement.SelectNodes("./*")
        For Each xmlNode In xmlChildren
            mvarXMLElement.RemoveChild(xmlNode)
        Next
        '''''''''''''''''''''''''''''''''''''
        'release ref
        '''''''''''''''''''''''''''''''''''''
        xmlChildren = Nothing
        '''''''''''''''''''''''''''''''''''''
        'insert in order
        '''''''''''''''''''''''''''''''''''''
        ' Report - 1:1
        If Not (mvareReport Is Nothing) Then
            ' Child names always carry the literal "EMR" prefix, whatever mvarNamespacePrefix
            ' holds, and the namespace comes from the child's own ClsNamespace. The seven blocks
            ' run in schema order: Report, ReportNamespace, Instance, RunMode, ErrorStatus,
            ' ErrorMessage, Query.
            newChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(Xml.XmlNodeType.Element, "EMR:Report", mvareReport.ClsNamespace))
            'copy attributes
            For Each xmlChildAttribute In mvareReport.xmlNode.Attributes
                ' Reading the child's xmlNode gives its element; its attributes are cloned one by
                ' one onto the new element. The same pattern repeats for every child below.
                newChildNode.Attributes.SetNamedItem(xmlChildAttribute.Clone())
            Next
            'copy children
            For Each xmlChildNode In mvareReport.xmlNode.ChildNodes
                ' Deep copies of the child's nodes are imported, so the output does not share
                ' nodes with the child wrapper's document. Later edits to the child object appear
                ' only after xmlNode is read again.
                newChildNode.AppendChild(mvarXMLDOM.ImportNode(xmlChildNode.CloneNode(True), True))
            Next
            newChildNode = Nothing
        End If
        ' ReportNamespace - 1:1
        If Not (mvareReportNamespace Is Nothing) Then
            newChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(Xml.XmlNodeType.Element, "EMR:ReportNamespace", mvareReportNamespace.ClsNamespace))
            'copy attributes
            For Each xmlChildAttribute In mvareReportNamespace.xmlNode.Attributes
                newChildNode.Attributes.SetNamedItem(xmlChildAttribute.Clone())
            Next
            'copy children
            For Each xmlChildNode In mvareReportNamespace.xmlNode.ChildNodes
                newChildNode.AppendChild(mvarXMLDOM.ImportNode(xmlChildNode.CloneNode(True), True))
            Next
            newChildNode = Nothing
        End If
        ' Instance - 1:1
        If Not (mvareInstance Is Nothing) Then
            newChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(Xml.XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
            'copy attributes
            For Each xmlChildAttribute In mvareInstance.xmlNode.Attributes
                newChildNode.Attributes.SetNamedItem(xmlChildAttribute.Clone())
            Next
            'copy children
            For Each xmlChildNode In mvareInstance.xmlNode.ChildNodes
                newChildNode.AppendChild(mvarXMLDOM.ImportNode(xmlChildNode.CloneNode(True), True))
            Next
            newChildNode = Nothing
        End If
        ' RunMode - 1:1
        If Not (mvareRunMode Is Nothing) Then
            newChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(Xml.XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
            'copy attributes
            For Each xmlChildAttribute In mvareRunMode.xmlNode.Attributes
                newChildNode.Attributes.SetNamedItem(xmlChildAttribute.Clone())
            Next
            'copy children
            For Each xmlChildNode In mvareRunMode.xmlNode.ChildNodes
                newChildNode.AppendChild(mvarXMLDOM.ImportNode(xmlChildNode.CloneNode(True), True))
            Next
            newChildNode = Nothing
        End If
        ' ErrorStatus - 1:1
        If Not (mvareErrorStatus Is Nothing) Then
            newChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(Xml.XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
            'copy attributes
            For Each xmlChildAttribute In mvareErrorStatus.xmlNode.Attributes
                newChildNode.Attributes.SetNamedItem(xmlChildAttribute.Clone())
            Next
            'copy children
            For Each xmlChildNode In mvareErrorStatus.xmlNode.ChildNodes
                newChildNode.AppendChild(mvarXMLDOM.ImportNode(xmlChildNode.CloneNode(True), True))
            Next
            newChildNode = Nothing
        End If
        ' ErrorMessage - 1:1
        If Not (mvareErrorMessage Is Nothing) Then
            newChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(Xml.XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
            'copy attributes
            For Each xmlChildAttribute In mvareErrorMessage.xmlNode.Attributes
                newChildNode.Attributes.SetNamedItem(xmlChildAttribute.Clone())
            Next
            'copy children
            For Each xmlChildNode In mvareErrorMessage.xmlNode.ChildNodes
                newChildNode.AppendChild(mvarXMLDOM.ImportNode(xmlChildNode.CloneNode(True), True))
            Next
            newChildNode = Nothing
        End If
        ' Query - 1:1
        If Not (mvareQuery Is Nothing) Then
            newChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(Xml.XmlNodeType.Element, "EMR:Query", mvareQuery.ClsNamespace))
            'copy attributes
            For Each xmlChildAttribute In mvareQuery.xmlNode.Attributes
                newChildNode.Attributes.SetNamedItem(xmlChildAttribute.Clone())
            Next
            'copy children
            For Each xmlChildNode In mvareQuery.xmlNode.ChildNodes
                newChildNode.AppendChild(mvarXMLDOM.ImportNode(xmlChildNode.CloneNode(True), True))
            Next
            newChildNode = Nothing
        End If
        '''''''''''''''''''''''''''''''''''''
        'release ref
        '''''''''''''''''''''''''''''''''''''
        xmlChildNode = Nothing
        xmlChildAttribute = Nothing
    End Sub

    ''' <summary>
    ''' Syncs the seven child wrappers with the loaded document. An existing wrapper is reused and
    ''' reloaded rather than replaced, so outside references to it stay valid.
    ''' </summary>
    Private Sub LoadNodes()
        Dim xmlNode As Xml.XmlNode
        Dim xmlNodeList As Xml.XmlNodeList
        Dim xmlSelf As Xml.XmlElement

        ' After loading, the imported root becomes this object's element, so InitElement will not
        ' create a second one.
        mvarXMLElement = mvarXMLDOM.DocumentElement
        '''''''''''''''''''''''''''''''''''''''''''''
        'select only if exist
        '''''''''''''''''''''''''''''''''''''''''''''
        xmlSelf = mvarXMLElement
        ' Report - 1:1
        xmlNode = xmlSelf.SelectSingleNode("EMR:Report", NSManager)
        If Not (xmlNode Is Nothing) Then
            If (mvareReport Is Nothing) Then
                mvareReport = New xEMRReport()
            End If
            'load values
            mvareReport.LoadXMLNode(xmlNode)
            xmlNode = Nothing
        Else
            mvareReport = Nothing
        End If
        ' ReportNamespace - 1:1
        xmlNode = xmlSelf.SelectSingleNode("EMR:ReportNamespace", NSManager)
        If Not (xmlNode Is Nothing) Then
            If (mvareReportNamespace Is Nothing) Then
                mvareReportNamespace = New xEMRReportNamespace()
            End If
            'load values
            mvareReportNamespace.LoadXMLNode(xmlNode)
            xmlNode = Nothing
        Else
            mvareReportNamespace = Nothing
        End If
        ' Instance - 1:1
        xmlNode = xmlSelf.SelectSingleNode("EMR:Instance", NSManager)
        If Not (xmlNode Is Nothing) Then
            If (mvareInstance Is Nothing) Then
                mvareInstance = New xEMRInstance()
            End If
            'load values
            mvareInstance.LoadXMLNode(xmlNode)
            xmlNode = Nothing
        Else
            mvareInstance = Nothing
        End If
        ' RunMode - 1:1
        xmlNode = xmlSelf.SelectSingleNode("EMR:RunMode", NSManager)
        If Not (xmlNode Is Nothing) Then
            If (mvareRunMode Is Nothing) Then
                mvareRunMode = New xEMRRunMode()
            End If
            'load values
            mvareRunMode.LoadXMLNode(xmlNode)
            xmlNode = Nothing
        Else
            mvareRunMode = Nothing
        End If
        ' ErrorStatus - 1:1
        xmlNode = xmlSelf.SelectSingleNode("EMR:ErrorStatus", NSManager)
        If Not (xmlNode Is Nothing) Then
            If (mvareErrorStatus Is Nothing) Then
                mvareErrorStatus = New xEMRErrorStatus()
            End If
            'load values
            mvareErrorStatus.LoadXMLNode(xmlNode)
            xmlNode = Nothing
        Else
            mvareErrorStatus = Nothing
        End If
        ' ErrorMessage - 1:1
        xmlNode = xmlSelf.SelectSingleNode("EMR:ErrorMessage", NSManager)
        If Not (xmlNode Is Nothing) Then
            If (mvareErrorMessage Is Nothing) Then
                mvareErrorMessage = New xEMRErrorMessage()
            End If
            'load values
            mvareErrorMessage.LoadXMLNode(xmlNode)
            xmlNode = Nothing
        Else
            mvareErrorMessage = Nothing
        End If
        ' Query - 1:1
        xmlNode = xmlSelf.SelectSingleNode("EMR:Query", NSManager)
        If Not (xmlNode Is Nothing) Then
            If (mvareQuery Is Nothing) Then
                mvareQuery = New xEMRQuery()
            End If
            'load values
            mvareQuery.LoadXMLNode(xmlNode)
            xmlNode = Nothing
        Else
            mvareQuery = Nothing
        End If
        '''''''''''''''''''''''''''''''''''''
        'release ref
        '''''''''''''''''''''''''''''''''''''
        xmlSelf = Nothing
        xmlNodeList = Nothing
        xmlNode = Nothing

    End Sub

    ''' <summary>
    ''' Gets/sets the ID attribute of this <c>xEMRGetReport</c> element.
    ''' </summary>
    Public Property aID()
        Get
            InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(Value)
            InitElement()
            mvarXMLElement.SetAttribute("ID", CType(Value, String))
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the Class attribute of this <c>xEMRGetReport</c> element.
    ''' </summary>
    Public Property aClass()
        Get
            InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(Value)
            InitElement()
            mvarXMLElement.SetAttribute("Class", CType(Value, String))
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the Alias attribute of this <c>xEMRGetReport</c> element.
    ''' </summary>
    Public Property aAlias()
        Get
            InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(Value)
            InitElement()
            mvarXMLElement.SetAttribute("Alias", CType(Value, String))
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the Key attribute of this <c>xEMRGetReport</c> element.
    ''' </summary>
    Public Property aKey()
        Get
            InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(Value)
            InitElement()
            mvarXMLElement.SetAttribute("Key", CType(Value, String))
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the KeyCase attribute of this <c>xEMRGetReport</c> element.
    ''' </summary>
    Public Property aKeyCase()
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(Value)
            InitElement()
            ' Title, Lower, Upper and Mixed fall through to SetAttribute unchanged. Any other
            ' value, for example "Sentence", raises an error before anything is stored when
            ' mvarSTValidations is true, and is stored as given when it is false.
            Select Case (Value)
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If (mvarSTValidations) Then
                        ' Err.Raise throws, so the SetAttribute below is skipped for a rejected
                        ' value.
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGetReport.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select
            mvarXMLElement.SetAttribute("KeyCase", CType(Value, String))
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the Type attribute of this <c>xEMRGetReport</c> element.
    ''' </summary>
    Public Property aType()
        Get
            InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(Value)
            InitElement()
            mvarXMLElement.SetAttribute("Type", CType(Value, String))
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the Subtype attribute of this <c>xEMRGetReport</c> element.
    ''' </summary>
    Public Property aSubtype()
        Get
            InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(Value)
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", CType(Value, String))
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the href attribute of this <c>xEMRGetReport</c> element.
    ''' </summary>
    Public Property ahref()
        Get
            InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(Value)
            InitElement()
            mvarXMLElement.SetAttribute("href", CType(Value, String))
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the <c>eReport</c> child element of this <c>xEMRGetReport</c> element.
    ''' </summary>
    Public Property eReport() As xEMRReport
        Get
            ' Reading this property creates an empty child when none exists, so the next xmlNode
            ' read will contain an EMR:Report element even if nothing was set on it. The other
            ' child getters below behave the same way.
            InitElement()
            If (mvareReport Is Nothing) Then
                mvareReport = New xEMRReport()
            End If
            eReport = mvareReport
        End Get
        Set(Value As xEMRReport)
            InitElement()
            ' Setting Nothing removes the child from the next generated XML. The object is stored
            ' by reference, so later changes to it through the caller's reference also show up in
            ' the next xmlNode read.
            mvareReport = Value
        End Set
    End Property
    ''' <summary>
    ''' Gets/sets the <c>eReportNamespace</c> child element of this <c>xEMRGetReport</c> element.
    ''' </summary>
    Public Property eReportNamespace() As xEMRReportNamespace
        Get
            InitElement()
            If (mvareReportNamespace Is Nothing) Then
                mvareReportNamespace = New xEMRReportNamespace()
            End If
            eReportNamespace = mvareReportNamespace
        End Get
        Set(Value As xEMRReportNamespace)
            InitElement()
            mvareReportNamespace = Value
        End Set
    End Property
    ''' <summary>
    ''' Gets/sets the <c>eInstance</c> child element of this <c>xEMRGetReport</c> element.
    ''' </summary>
    Public Property eInstance() As xEMRInstance
        Get
            InitElement()
            If (mvareInstance Is Nothing) Then
                mvareInstance = New xEMRInstance()
            End If
            eInstance = mvareInstance
        End Get
        Set(Value As xEMRInstance)
            InitElement()
            mvareInstance = Value
        End Set
    End Property
    ''' <summary>
    ''' Gets/sets the <c>eRunMode</c> child element of this <c>xEMRGetReport</c> element.
    ''' </summary>
    Public Property eRunMode() As xEMRRunMode
        Get
            InitElement()
            If (mvareRunMode Is Nothing) Then
                mvareRunMode = New xEMRRunMode()
            End If
            eRunMode = mvareRunMode
        End Get
        Set(Value As xEMRRunMode)
            InitElement()
            mvareRunMode = Value
        End Set
    End Property
    ''' <summary>
    ''' Gets/sets the <c>eErrorStatus</c> child element of this <c>xEMRGetReport</c> element.
    ''' </summary>
    Public Property eErrorStatus() As xEMRErrorStatus
        Get
            InitElement()
            If (mvareErrorStatus Is Nothing) Then
                mvareErrorStatus = New xEMRErrorStatus()
            End If
            eErrorStatus = mvareErrorStatus
        End Get
        Set(Value As xEMRErrorStatus)
            InitElement()
            mvareErrorStatus = Value
        End Set
    End Property
    ''' <summary>
    ''' Gets/sets the <c>eErrorMessage</c> child element of this <c>xEMRGetReport</c> element.
    ''' </summary>
    Public Property eErrorMessage() As xEMRErrorMessage
        Get
            InitElement()
            If (mvareErrorMessage Is Nothing) Then
                mvareErrorMessage = New xEMRErrorMessage()
            End If
            eErrorMessage = mvareErrorMessage
        End Get
        Set(Value As xEMRErrorMessage)
            InitElement()
            mvareErrorMessage = Value
        End Set
    End Property
    ''' <summary>
    ''' Gets/sets the <c>eQuery</c> child element of this <c>xEMRGetReport</c> element.
    ''' </summary>
    Public Property eQuery() As xEMRQuery
        Get
            InitElement()
            If (mvareQuery Is Nothing) Then
                mvareQuery = New xEMRQuery()
            End If
            eQuery = mvareQuery
        End Get
        Set(Value As xEMRQuery)
            ' As with the other child setters, this only swaps the stored reference; the DOM is
            ' not updated until xmlNode is read.
            InitElement()
            mvareQuery = Value
        End Set
    End Property
End Class
