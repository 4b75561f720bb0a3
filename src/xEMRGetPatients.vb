''' <summary>
''' Wraps one "GetPatients" XML element and up to seven optional child parts: patients, patients
''' namespace, instance, run mode, error status, error message and query. Plain attributes are read
''' and written directly on the root element, while each child part is held as its own wrapper
''' object. GenerateXML, run on every read of xmlNode, rebuilds the root's child elements from those
''' wrappers in a fixed order. LoadXMLNode goes the other way: it copies an incoming node into the
''' private document, and LoadNodes then rebuilds the wrappers from it. Any attribute or part
''' accessor first calls InitElement so the root element exists before it is touched.
''' </summary>
Public Class xEMRGetPatients
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    ''' <summary>
    ''' Namespace URI given to the root element in InitElement; the constructor sets it to the same
    ''' value as mvarNamespace.
    ''' </summary>
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    ''' <summary>
    ''' Root element of this object. InitElement creates it on first use, and LoadNodes replaces it
    ''' with the document element of loaded XML.
    ''' </summary>
    Private mvarXMLElement As System.Xml.XmlElement
    ''' <summary>
    ''' Private document that owns the root element and every node GenerateXML builds or imports.
    ''' Nodes from other documents must be imported into it before they are appended.
    ''' </summary>
    Private mvarXMLDOM As System.Xml.XmlDocument
    Private mvarIsEmpty As Boolean

    Private iStatus As Integer
    ''' <summary>
    ''' The seven part fields below stay Nothing until a getter, setter or load fills them. Nothing
    ''' means GenerateXML writes no element for that part.
    ''' </summary>
    Private mvarePatients As xEMRPatients
    Private mvarePatientsNamespace As xEMRPatientsNamespace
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
    ''' Creates the root element only once, while mvarXMLElement is still Nothing. With the
    ''' constructor's values it becomes "EMR:GetPatients" in the class namespace. An empty prefix
    ''' would instead give the unprefixed name "GetPatients".
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            ' Appending makes the element the document element, so LoadXMLNode can later find and
            ' remove it.
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    ''' <summary>
    ''' Each read rebuilds the children from the current wrappers before returning the element.
    ''' Changes made to a held wrapper after the last read therefore appear in the next result.
    ''' </summary>
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Returns True when the node was imported and parsed, and False if anything inside threw. The
    ''' argument is deep-imported, so the caller's node is not attached to this document and later
    ''' edits here do not reach it.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
        Try
            With mvarXMLDOM
                ' The old root is removed first because a document accepts only one document
                ' element, and the import below becomes the new one.
                If Not .DocumentElement Is Nothing Then .RemoveChild(.DocumentElement)
                ' When Nothing is passed, the document is left without an element. LoadNodes then
                ' has no element to read, so the call ends in the Catch and returns False.
                If Not objXMLNode Is Nothing Then
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If
                LoadNodes()

            End With

            LoadXMLNode = True
        Catch ex As System.Exception
            LoadXMLNode = False
        End Try
    End Function

    ''' <summary>
    ''' The document must exist before anything else runs, because every other member creates or
    ''' imports nodes through it. The root element itself is not built here; InitElement builds it
    ''' on first access.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Call InitDOM()

        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "GetPatients"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New System.Xml.XmlDocument
    End Sub

    ''' <summary>
    ''' Clears and rebuilds only the element children of the root, in this order: Patients,
    ''' PatientsNamespace, Instance, RunMode, ErrorStatus, ErrorMessage, Query. Attributes set
    ''' through the a-properties live on the root itself, so they survive the rebuild.
    ''' </summary>
    Private Sub GenerateXML()
        Call InitElement()
        Dim colChildren As System.Xml.XmlNodeList = mvarXMLElement.SelectNodes("./*")
        Dim objChild As System.Xml.XmlNode
        Dim objNewNd As System.Xml.XmlNode
        Dim objAtt As System.Xml.XmlAttribute

        For Each objChild In colChildren
            mvarXMLElement.RemoveChild(objChild)
        Next
        colChildren = Nothing

        'ePatients - created on demand
        If Not mvarePatients Is Nothing Then
            ' The wrapper element is named with the hard-coded "EMR:" prefix, but it takes the
            ' namespace reported by the part's own ClsNamespace. The part's attributes and
            ' deep-cloned children are then copied into this document.
            objNewNd = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Patients", mvarePatients.ClsNamespace))
            For Each objAtt In mvarePatients.xmlNode.Attributes
                objNewNd.Attributes.SetNamedItem(objAtt.Clone())
            Next
            For Each objChild In mvarePatients.xmlNode.ChildNodes
                objNewNd.AppendChild(mvarXMLDOM.ImportNode(objChild.CloneNode(True), True))
            Next
            objNewNd = Nothing
        End If

        'ePatientsNamespace - created on demand
        If Not mvarePatientsNamespace Is Nothing Then
            ' Same copy pattern as Patients: new "EMR:PatientsNamespace" element, the part's
            ' attributes, then its imported children.
            objNewNd = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:PatientsNamespace", mvarePatientsNamespace.ClsNamespace))
            For Each objAtt In mvarePatientsNamespace.xmlNode.Attributes
                objNewNd.Attributes.SetNamedItem(objAtt.Clone())
            Next
            For Each objChild In mvarePatientsNamespace.xmlNode.ChildNodes
                objNewNd.AppendChild(mvarXMLDOM.ImportNode(objChild.CloneNode(True), True))
            Next
            objNewNd = Nothing
        End If

        'eInstance - created on demand
        If Not mvareInstance Is Nothing Then
            ' Same copy pattern, emitting "EMR:Instance" from the instance part.
            objNewNd = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
            For Each objAtt In mvareInstance.xmlNode.Attributes
                objNewNd.Attributes.SetNamedItem(objAtt.Clone())
            Next
            For Each objChild In mvareInstance.xmlNode.ChildNodes
                objNewNd.AppendChild(mvarXMLDOM.ImportNode(objChild.CloneNode(True), True))
            Next
            objNewNd = Nothing
        End If

        'eRunMode - created on demand
        If Not mvareRunMode Is Nothing Then
            ' Same copy pattern, emitting "EMR:RunMode".
            objNewNd = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
            For Each objAtt In mvareRunMode.xmlNode.Attributes
                objNewNd.Attributes.SetNamedItem(objAtt.Clone())
            Next
            For Each objChild In mvareRunMode.xmlNode.ChildNodes
                objNewNd.AppendChild(mvarXMLDOM.ImportNode(objChild.CloneNode(True), True))
            Next
            objNewNd = Nothing
        End If

        'eErrorStatus - created on demand
        If Not mvareErrorStatus Is Nothing Then
            ' Same copy pattern, emitting "EMR:ErrorStatus".
            objNewNd = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
            For Each objAtt In mvareErrorStatus.xmlNode.Attributes
                objNewNd.Attributes.SetNamedItem(objAtt.Clone())
            Next
            For Each objChild In mvareErrorStatus.xmlNode.ChildNodes
                objNewNd.AppendChild(mvarXMLDOM.ImportNode(objChild.CloneNode(True), True))
            Next
            objNewNd = Nothing
        End If

        'eErrorMessage - created on demand
        If Not mvareErrorMessage Is Nothing Then
            ' Same copy pattern, emitting "EMR:ErrorMessage".
            objNewNd = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
            For Each objAtt In mvareErrorMessage.xmlNode.Attributes
                objNewNd.Attributes.SetNamedItem(objAtt.Clone())
            Next
            For Each objChild In mvareErrorMessage.xmlNode.ChildNodes
                objNewNd.AppendChild(mvarXMLDOM.ImportNode(objChild.CloneNode(True), True))
            Next
            objNewNd = Nothing
        End If

        'eQuery - created on demand
        If Not mvareQuery Is Nothing Then
            ' Query is written last, so it is always the final child element when present.
            objNewNd = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Query", mvareQuery.ClsNamespace))
            For Each objAtt In mvareQuery.xmlNode.Attributes
                objNewNd.Attributes.SetNamedItem(objAtt.Clone())
            Next
            For Each objChild In mvareQuery.xmlNode.ChildNodes
                objNewNd.AppendChild(mvarXMLDOM.ImportNode(objChild.CloneNode(True), True))
            Next
            objNewNd = Nothing
        End If

        objChild = Nothing
        objAtt = Nothing
    End Sub

    ''' <summary>
    ''' Rebinds the root to the loaded document element, then fills each part from its first
    ''' matching "EMR:" child. The prefix is resolved through NSManager, so a child in a different
    ''' namespace is not found and its part is cleared.
    ''' </summary>
    Private Sub LoadNodes()
        mvarXMLElement = mvarXMLDOM.DocumentElement
        Dim objNext As System.Xml.XmlNode
        Dim colChildren As System.Xml.XmlNodeList
        With mvarXMLElement

            'ePatients - created on demand
            objNext = .SelectSingleNode("EMR:Patients", NSManager)
            If Not objNext Is Nothing Then
                ' An existing wrapper is reused and reloaded rather than replaced. A part that
                ' is absent from the loaded XML drops any wrapper already held, so GenerateXML
                ' does not write it.
                If mvarePatients Is Nothing Then
                    mvarePatients = New xEMRPatients
                End If
                mvarePatients.LoadXMLNode(objNext)
                objNext = Nothing
            Else
                mvarePatients = Nothing
            End If

            'ePatientsNamespace - created on demand
            objNext = .SelectSingleNode("EMR:PatientsNamespace", NSManager)
            If Not objNext Is Nothing Then
                If mvarePatientsNamespace Is Nothing Then
                    mvarePatientsNamespace = New xEMRPatientsNamespace
                End If
                mvarePatientsNamespace.LoadXMLNode(objNext)
                objNext = Nothing
            Else
                mvarePatientsNamespace = Nothing
            End If

            'eInstance - created on demand
            objNext = .SelectSingleNode("EMR:Instance", NSManager)
            If Not objNext Is Nothing Then
                If mvareInstance Is Nothing Then
                    mvareInstance = New xEMRInstance
                End If
                mvareInstance.LoadXMLNode(objNext)
                objNext = Nothing
            Else
                mvareInstance = Nothing
            End If

            'eRunMode - created on demand
            objNext = .SelectSingleNode("EMR:RunMode", NSManager)
            If Not objNext Is Nothing Then
                If mvareRunMode Is Nothing Then
                    mvareRunMode = New xEMRRunMode
                End If
                mvareRunMode.LoadXMLNode(objNext)
                objNext = Nothing
            Else
                mvareRunMode = Nothing
            End If

            'eErrorStatus - created on demand
            objNext = .SelectSingleNode("EMR:ErrorStatus", NSManager)
            If Not objNext Is Nothing Then
                If mvareErrorStatus Is Nothing Then
                    mvareErrorStatus = New xEMRErrorStatus
                End If
                mvareErrorStatus.LoadXMLNode(objNext)
                objNext = Nothing
            Else
                mvareErrorStatus = Nothing
            End If

            'eErrorMessage - created on demand
            objNext = .SelectSingleNode("EMR:ErrorMessage", NSManager)
            If Not objNext Is Nothing Then
                If mvareErrorMessage Is Nothing Then
                    mvareErrorMessage = New xEMRErrorMessage
                End If
                mvareErrorMessage.LoadXMLNode(objNext)
                objNext = Nothing
            Else
                mvareErrorMessage = Nothing
            End If

            'eQuery - created on demand
            objNext = .SelectSingleNode("EMR:Query", NSManager)
            If Not objNext Is Nothing Then
                If mvareQuery Is Nothing Then
                    mvareQuery = New xEMRQuery
                End If
                mvareQuery.LoadXMLNode(objNext)
                objNext = Nothing
            Else
                mvareQuery = Nothing
            End If

        End With
        colChildren = Nothing
        objNext = Nothing
    End Sub

    ''' <summary>
    ''' GetAttribute returns an empty string when ID is absent, never Nothing. The setter converts
    ''' the Object value to a string when it writes it.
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

    ''' <summary>
    ''' Stored as the root's "Class" attribute; reads of an unset value give an empty string.
    ''' </summary>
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

    ''' <summary>
    ''' Stored as the root's "Alias" attribute, with the same empty-string result when unset.
    ''' </summary>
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

    ''' <summary>
    ''' Stored as the root's "Key" attribute.
    ''' </summary>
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
    ''' KeyCase is the only attribute whose value is checked on write.
    ''' </summary>
    Public Property aKeyCase() As Object
        Get
            Call InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            ' Only the four listed strings pass silently. Any other value, for example "Other",
            ' reaches Case Else, and it raises only when mvarSTValidations is true.
            Select Case Value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    If mvarSTValidations Then
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGetPatients.aKeyCase", "Invalid enumeration value '" + Value + "'" + _
                                    " for element " + mvarXMLElement.LocalName, Nothing, Nothing)
                    End If
            End Select

            ' This line runs whenever no error was raised, so with validation off an unlisted
            ' value is still stored.
            mvarXMLElement.SetAttribute("KeyCase", Value)
        End Set
    End Property

    ''' <summary>
    ''' Stored as the root's "Type" attribute.
    ''' </summary>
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

    ''' <summary>
    ''' Stored as the root's "Subtype" attribute.
    ''' </summary>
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

    ''' <summary>
    ''' Stored as the root's "href" attribute, written in lower case exactly as named here.
    ''' </summary>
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


    ''' <summary>
    ''' Reading creates an empty part when none is held. A plain read therefore makes an
    ''' "EMR:Patients" element appear in the next generated XML.
    ''' </summary>
    Public Property ePatients() As xEMRPatients
        Get
            Call InitElement()
            If mvarePatients Is Nothing Then
                mvarePatients = New xEMRPatients
            End If

            ePatients = mvarePatients
        End Get
        Set(ByVal value As xEMRPatients)
            Call InitElement()
            mvarePatients = value

        End Set
    End Property

    ''' <summary>
    ''' Same lazy creation as ePatients: a read alone adds an empty "EMR:PatientsNamespace" to
    ''' output.
    ''' </summary>
    Public Property ePatientsNamespace() As xEMRPatientsNamespace
        Get
            Call InitElement()
            If mvarePatientsNamespace Is Nothing Then
                mvarePatientsNamespace = New xEMRPatientsNamespace
            End If

            ePatientsNamespace = mvarePatientsNamespace
        End Get
        Set(ByVal value As xEMRPatientsNamespace)
            Call InitElement()
            mvarePatientsNamespace = value

        End Set
    End Property

    ''' <summary>
    ''' Reading creates an empty instance part if none exists; setting Nothing removes it.
    ''' </summary>
    Public Property eInstance() As xEMRInstance
        Get
            Call InitElement()
            If mvareInstance Is Nothing Then
                mvareInstance = New xEMRInstance
            End If

            eInstance = mvareInstance
        End Get
        Set(ByVal value As xEMRInstance)
            Call InitElement()
            mvareInstance = value

        End Set
    End Property

    ''' <summary>
    ''' Reading creates an empty run-mode part if none exists; setting Nothing removes it.
    ''' </summary>
    Public Property eRunMode() As xEMRRunMode
        Get
            Call InitElement()
            If mvareRunMode Is Nothing Then
                mvareRunMode = New xEMRRunMode
            End If

            eRunMode = mvareRunMode
        End Get
        Set(ByVal value As xEMRRunMode)
            Call InitElement()
            mvareRunMode = value

        End Set
    End Property

    ''' <summary>
    ''' Reading creates an empty error-status part, which then appears in generated XML even if
    ''' never filled.
    ''' </summary>
    Public Property eErrorStatus() As xEMRErrorStatus
        Get
            Call InitElement()
            If mvareErrorStatus Is Nothing Then
                mvareErrorStatus = New xEMRErrorStatus
            End If

            eErrorStatus = mvareErrorStatus
        End Get
        Set(ByVal value As xEMRErrorStatus)
            Call InitElement()
            mvareErrorStatus = value

        End Set
    End Property

    ''' <summary>
    ''' Reading creates an empty error-message part; setting Nothing keeps it out of output.
    ''' </summary>
    Public Property eErrorMessage() As xEMRErrorMessage
        Get
            Call InitElement()
            If mvareErrorMessage Is Nothing Then
                mvareErrorMessage = New xEMRErrorMessage
            End If

            eErrorMessage = mvareErrorMessage
        End Get
        Set(ByVal value As xEMRErrorMessage)
            Call InitElement()
            mvareErrorMessage = value

        End Set
    End Property

    ''' <summary>
    ''' Reading creates an empty query part; the setter keeps the caller's reference rather than a
    ''' copy.
    ''' </summary>
    Public Property eQuery() As xEMRQuery
        Get
            Call InitElement()
            If mvareQuery Is Nothing Then
                mvareQuery = New xEMRQuery
            End If

            eQuery = mvareQuery
        End Get
        Set(ByVal value As xEMRQuery)
            Call InitElement()
            mvareQuery = value

        End Set
    End Property


End Class
