' Wraps one UpdateUser XML element held in a private XmlDocument: attributes are read and written
' directly on that element, while eight optional child elements are held as separate wrapper
' objects. LoadXMLNode copies an outside node into the private document, and LoadNodes then
' rebuilds the child objects from it. Reading xmlNode goes the other way: GenerateXML drops the
' element's child elements and rebuilds them from whichever child objects are set. InitElement
' creates the root element lazily, so every accessor calls it first and works on a new instance
' before any load.
Option Strict Off
Option Explicit On

Public Class xEMRUpdateUser
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    ''' <summary>
    ''' mvarClsNamespace and mvarClsSchemaName, with mvarNamespacePrefix, give InitElement the
    ''' root's qualified name and namespace, for example "EMR" and "UpdateUser" giving
    ''' "EMR:UpdateUser".
    ''' </summary>
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String

    ''' <summary>
    ''' Once it is created or loaded, this is the document element of mvarXMLDOM, and all attribute
    ''' accessors and GenerateXML work on it; Nothing means InitElement has not yet run or a load
    ''' left the document empty.
    ''' </summary>
    Private mvarXMLElement As System.Xml.XmlElement
    Private mvarXMLDOM As System.Xml.XmlDocument
    Private mvarIsEmpty As Boolean

    Private iStatus As Integer
    ' child elements
    Private mvareFirstNameNew As xEMRFirstNameNew
    Private mvareLastNameNew As xEMRLastNameNew
    Private mvareInstance As xEMRInstance
    Private mvareGlobal As xEMRGlobal
    Private mvareActive As xEMRActive
    Private mvareRunMode As xEMRRunMode
    Private mvareErrorStatus As xEMRErrorStatus
    Private mvareErrorMessage As xEMRErrorMessage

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
    ''' Builds the root only when none exists, so it is cheap to call before every access; it does
    ''' not replace an element that LoadNodes took from loaded XML.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            ' The new element becomes the document element, and XmlDocument allows only one of
            ' those; the Nothing guard above keeps a second one from being appended.
            mvarXMLDOM.appendChild(mvarXMLElement)
        End If
    End Sub

    ''' <summary>
    ''' Every read rebuilds the child elements, so the result matches the child objects as they
    ''' stand now. The returned element is the live one in the private document, so a later read
    ''' rebuilds that same element's children.
    ''' </summary>
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Returns True on success and False if any exception occurs. A Nothing node leaves the
    ''' document empty, so LoadNodes fails on the empty root and the result is False; the child
    ''' objects keep their old values, and the next accessor call builds a fresh element.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
        Try
            With mvarXMLDOM
                ' The old root must go first, because XmlDocument accepts only one document
                ' element and the append below would otherwise fail.
                If Not (.DocumentElement Is Nothing) Then .RemoveChild(.DocumentElement)
                If Not (objXMLNode Is Nothing) Then
                    ' ImportNode with deep set to True copies the node and its whole subtree into
                    ' this document, so the caller's node and its document are not changed.
                    .appendChild(.ImportNode(objXMLNode, True))
                End If
                LoadNodes()
            End With
            LoadXMLNode = True
        Catch ex As Exception
            LoadXMLNode = False
        End Try
    End Function

    ''' <summary>
    ''' The document is created before the name fields are set, but the element is built only on
    ''' first use, by InitElement, after the fields hold their values.
    ''' </summary>
    Public Sub New()
        InitDOM()
        ' namespace constants
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "UpdateUser"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New Xml.XmlDocument
    End Sub

    ''' <summary>
    ''' Rebuilds the element's child elements in a fixed order, FirstNameNew through ErrorMessage,
    ''' whatever order the children were set in. Attributes set on the root through the a-properties
    ''' are kept, because only child elements are removed.
    ''' </summary>
    Private Sub GenerateXML()
        Dim oChild As System.Xml.XmlNode
        Dim vChild As System.Xml.XmlNodeList
        Dim altChild As System.Xml.XmlNode
        Dim attr As System.Xml.XmlAttribute
        Dim newNode As System.Xml.XmlNode

        'Initialize
        InitElement()
        'clear the existing node
        vChild = mvarXMLElement.selectNodes("./*")
        For Each oChild In vChild
            mvarXMLElement.removeChild(oChild)
        Next
        vChild = Nothing

        'serialize any child objects
        If Not (mvareFirstNameNew Is Nothing) Then
            ' The element name is fixed here with the "EMR" prefix, while its namespace comes from
            ' the child object. Only the child root's attributes and children are moved onto this
            ' new element, not the child root itself.
            newNode = mvarXMLElement.appendChild(mvarXMLDOM.createNode(System.Xml.XmlNodeType.Element, "EMR:FirstNameNew", mvareFirstNameNew.ClsNamespace))
            For Each attr In mvareFirstNameNew.xmlNode.Attributes
                ' Each attribute is cloned because an attribute node can belong to only one
                ' element; the original stays on the child's own element.
                newNode.Attributes.setNamedItem(attr.clone())
            Next
            For Each altChild In mvareFirstNameNew.xmlNode.ChildNodes
                ' Each child node is deep-cloned and imported into this document, so the child
                ' object's XML stays unchanged and can be rebuilt again later.
                newNode.AppendChild(mvarXMLDOM.ImportNode(altChild.CloneNode(True), True))
            Next
            newNode = Nothing
        End If
        ' LastNameNew and each block after it copy their child exactly as FirstNameNew does above,
        ' differing only in the element name and source field.
        If Not (mvareLastNameNew Is Nothing) Then
            newNode = mvarXMLElement.appendChild(mvarXMLDOM.createNode(System.Xml.XmlNodeType.Element, "EMR:LastNameNew", mvareLastNameNew.ClsNamespace))
            For Each attr In mvareLastNameNew.xmlNode.Attributes
                newNode.Attributes.setNamedItem(attr.clone())
            Next
            For Each altChild In mvareLastNameNew.xmlNode.ChildNodes
                newNode.AppendChild(mvarXMLDOM.ImportNode(altChild.CloneNode(True), True))
            Next
            newNode = Nothing
        End If
        If Not (mvareInstance Is Nothing) Then
            newNode = mvarXMLElement.appendChild(mvarXMLDOM.createNode(System.Xml.XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
            For Each attr In mvareInstance.xmlNode.Attributes
                newNode.Attributes.setNamedItem(attr.clone())
            Next
            For Each altChild In mvareInstance.xmlNode.ChildNodes
                newNode.AppendChild(mvarXMLDOM.ImportNode(altChild.CloneNode(True), True))
            Next
            newNode = Nothing
        End If
        If Not (mvareGlobal Is Nothing) Then
            newNode = mvarXMLElement.appendChild(mvarXMLDOM.createNode(System.Xml.XmlNodeType.Element, "EMR:Global", mvareGlobal.ClsNamespace))
            For Each attr In mvareGlobal.xmlNode.Attributes
                newNode.Attributes.setNamedItem(attr.clone())
            Next
            For Each altChild In mvareGlobal.xmlNode.ChildNodes
                newNode.AppendChild(mvarXMLDOM.ImportNode(altChild.CloneNode(True), True))
            Next
            newNode = Nothing
        End If
        If Not (mvareActive Is Nothing) Then
            newNode = mvarXMLElement.appendChild(mvarXMLDOM.createNode(System.Xml.XmlNodeType.Element, "EMR:Active", mvareActive.ClsNamespace))
            For Each attr In mvareActive.xmlNode.Attributes
                newNode.Attributes.setNamedItem(attr.clone())
            Next
            For Each altChild In mvareActive.xmlNode.ChildNodes
                newNode.AppendChild(mvarXMLDOM.ImportNode(altChild.CloneNode(True), True))
            Next
            newNode = Nothing
        End If
        If Not (mvareRunMode Is Nothing) Then
            newNode = mvarXMLElement.appendChild(mvarXMLDOM.createNode(System.Xml.XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
            For Each attr In mvareRunMode.xmlNode.Attributes
                newNode.Attributes.setNamedItem(attr.clone())
            Next
            For Each altChild In mvareRunMode.xmlNode.ChildNodes
                newNode.AppendChild(mvarXMLDOM.ImportNode(altChild.CloneNode(True), True))
            Next
            newNode = Nothing
        End If
        If Not (mvareErrorStatus Is Nothing) Then
            newNode = mvarXMLElement.appendChild(mvarXMLDOM.createNode(System.Xml.XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
            For Each attr In mvareErrorStatus.xmlNode.Attributes
                newNode.Attributes.setNamedItem(attr.clone())
            Next
            For Each altChild In mvareErrorStatus.xmlNode.ChildNodes
                newNode.AppendChild(mvarXMLDOM.ImportNode(altChild.CloneNode(True), True))
            Next
            newNode = Nothing
        End If
        If Not (mvareErrorMessage Is Nothing) Then
            newNode = mvarXMLElement.appendChild(mvarXMLDOM.createNode(System.Xml.XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
            For Each attr In mvareErrorMessage.xmlNode.Attributes
                newNode.Attributes.setNamedItem(attr.clone())
            Next
            For Each altChild In mvareErrorMessage.xmlNode.ChildNodes
                newNode.AppendChild(mvarXMLDOM.ImportNode(altChild.CloneNode(True), True))
            Next
            newNode = Nothing
        End If
        altChild = Nothing
        attr = Nothing
    End Sub

    ''' <summary>
    ''' Takes whatever LoadXMLNode left as the document element as the new root, then fills each
    ''' child field from the matching child element. When the root is Nothing, the first
    ''' selectSingleNode call throws, and LoadXMLNode turns that into a False result.
    ''' </summary>
    Private Sub LoadNodes()
        Dim oChild As System.Xml.XmlNode
        Dim vChild As System.Xml.XmlNodeList
        Dim oElement As System.Xml.XmlElement

        mvarXMLElement = mvarXMLDOM.documentElement

        oElement = mvarXMLElement
        With oElement
            ' inflate any child objects
            oChild = .selectSingleNode("EMR:FirstNameNew", NSManager)
            If Not (oChild Is Nothing) Then
                ' An existing child object is reused and reloaded. A child missing from the new
                ' XML drops any object from an earlier load or set, so GenerateXML does not write
                ' that object out again.
                If mvareFirstNameNew Is Nothing Then mvareFirstNameNew = New xEMRFirstNameNew
                mvareFirstNameNew.LoadXMLNode(oChild)
                oChild = Nothing
            Else
                mvareFirstNameNew = Nothing
            End If
            ' LastNameNew and the children that follow use the same reuse-or-create, reload, or
            ' clear steps as FirstNameNew.
            oChild = .selectSingleNode("EMR:LastNameNew", NSManager)
            If Not (oChild Is Nothing) Then
                If mvareLastNameNew Is Nothing Then mvareLastNameNew = New xEMRLastNameNew
                mvareLastNameNew.LoadXMLNode(oChild)
                oChild = Nothing
            Else
                mvareLastNameNew = Nothing
            End If
            oChild = .selectSingleNode("EMR:Instance", NSManager)
            If Not (oChild Is Nothing) Then
                If mvareInstance Is Nothing Then mvareInstance = New xEMRInstance
                mvareInstance.LoadXMLNode(oChild)
                oChild = Nothing
            Else
                mvareInstance = Nothing
            End If
            oChild = .selectSingleNode("EMR:Global", NSManager)
            If Not (oChild Is Nothing) Then
                If mvareGlobal Is Nothing Then mvareGlobal = New xEMRGlobal
                mvareGlobal.LoadXMLNode(oChild)
                oChild = Nothing
            Else
                mvareGlobal = Nothing
            End If
            oChild = .selectSingleNode("EMR:Active", NSManager)
            If Not (oChild Is Nothing) Then
                If mvareActive Is Nothing Then mvareActive = New xEMRActive
                mvareActive.LoadXMLNode(oChild)
                oChild = Nothing
            Else
                mvareActive = Nothing
            End If
            oChild = .selectSingleNode("EMR:RunMode", NSManager)
            If Not (oChild Is Nothing) Then
                If mvareRunMode Is Nothing Then mvareRunMode = New xEMRRunMode
                mvareRunMode.LoadXMLNode(oChild)
                oChild = Nothing
            Else
                mvareRunMode = Nothing
            End If
            oChild = .selectSingleNode("EMR:ErrorStatus", NSManager)
            If Not (oChild Is Nothing) Then
                If mvareErrorStatus Is Nothing Then mvareErrorStatus = New xEMRErrorStatus
                mvareErrorStatus.LoadXMLNode(oChild)
                oChild = Nothing
            Else
                mvareErrorStatus = Nothing
            End If
            oChild = .selectSingleNode("EMR:ErrorMessage", NSManager)
            If Not (oChild Is Nothing) Then
                If mvareErrorMessage Is Nothing Then mvareErrorMessage = New xEMRErrorMessage
                mvareErrorMessage.LoadXMLNode(oChild)
                oChild = Nothing
            Else
                mvareErrorMessage = Nothing
            End If
        End With
        oElement = Nothing
        vChild = Nothing
        oChild = Nothing
    End Sub

    ''' <summary>
    ''' XmlElement.GetAttribute returns an empty string, not Nothing, for a missing attribute, so an
    ''' unset ID reads as "". With Option Strict Off, the Object value is converted to String at run
    ''' time when it is set.
    ''' </summary>
    Public Property aID() As Object
        Get
            InitElement()
            aID = mvarXMLElement.getAttribute("ID")
        End Get
         Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.setAttribute("ID", Value)
        End Set
    End Property

    Public Property aClass() As Object
        Get
            InitElement()
            aClass = mvarXMLElement.getAttribute("Class")
        End Get
         Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.setAttribute("Class", Value)
        End Set
    End Property

    Public Property aAlias() As Object
        Get
            InitElement()
            aAlias = mvarXMLElement.getAttribute("Alias")
        End Get
         Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.setAttribute("Alias", Value)
        End Set
    End Property

    Public Property aKey() As Object
        Get
            InitElement()
            aKey = mvarXMLElement.getAttribute("Key")
        End Get
         Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.setAttribute("Key", Value)
        End Set
    End Property

    Public Property aKeyCase() As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.getAttribute("KeyCase")

        End Get
         Set(ByVal Value As Object)
            InitElement()
            ' Only "Title", "Lower", "Upper" and "Mixed" pass without comment. Any other value
            ' raises an error only when mvarSTValidations is true, and then the attribute is not
            ' written; otherwise the value is stored as given.
            Select Case Value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRUpdateUser.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.localName)
            End Select
            mvarXMLElement.setAttribute("KeyCase", Value)
        End Set
    End Property

    ''' <summary>
    ''' Type, Subtype and href follow the same plain get and set pattern as ID, with no value check.
    ''' </summary>
    Public Property aType() As Object
        Get
            InitElement()
            aType = mvarXMLElement.getAttribute("Type")
        End Get
         Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.setAttribute("Type", Value)
        End Set
    End Property

    Public Property aSubtype() As Object
        Get
            InitElement()
            aSubtype = mvarXMLElement.getAttribute("Subtype")
        End Get
         Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.setAttribute("Subtype", Value)
        End Set
    End Property

    Public Property ahref() As Object
        Get
            InitElement()
            ahref = mvarXMLElement.getAttribute("href")
        End Get
         Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.setAttribute("href", Value)
        End Set
    End Property

    ''' <summary>
    ''' Reading this property creates an empty child when none exists, so just reading it makes an
    ''' empty FirstNameNew element appear in the next xmlNode output.
    ''' </summary>
    Public Property eFirstNameNew() As xEMRFirstNameNew
        Get
            InitElement()
            If mvareFirstNameNew Is Nothing Then
                mvareFirstNameNew = New xEMRFirstNameNew
            End If
            eFirstNameNew = mvareFirstNameNew
        End Get
         Set(ByVal Value As xEMRFirstNameNew)
            InitElement()
            mvareFirstNameNew = Value
        End Set
    End Property

    ''' <summary>
    ''' The remaining child properties behave like eFirstNameNew: a read creates the child on
    ''' demand, and Nothing removes it from output.
    ''' </summary>
    Public Property eLastNameNew() As xEMRLastNameNew
        Get
            InitElement()
            If mvareLastNameNew Is Nothing Then
                mvareLastNameNew = New xEMRLastNameNew
            End If
            eLastNameNew = mvareLastNameNew
        End Get
         Set(ByVal Value As xEMRLastNameNew)
            InitElement()
            mvareLastNameNew = Value
        End Set
    End Property

    Public Property eInstance() As xEMRInstance
        Get
            InitElement()
            If mvareInstance Is Nothing Then
                mvareInstance = New xEMRInstance
            End If
            eInstance = mvareInstance
        End Get
         Set(ByVal Value As xEMRInstance)
            InitElement()
            mvareInstance = Value
        End Set
    End Property

    Public Property eGlobal() As xEMRGlobal
        Get
            InitElement()
            If mvareGlobal Is Nothing Then
                mvareGlobal = New xEMRGlobal
            End If
            eGlobal = mvareGlobal
        End Get
         Set(ByVal Value As xEMRGlobal)
            InitElement()
            mvareGlobal = Value
        End Set
    End Property

    Public Property eActive() As xEMRActive
        Get
            InitElement()
            If mvareActive Is Nothing Then
                mvareActive = New xEMRActive
            End If
            eActive = mvareActive
        End Get
         Set(ByVal Value As xEMRActive)
            InitElement()
            mvareActive = Value
        End Set
    End Property

    Public Property eRunMode() As xEMRRunMode
        Get
            InitElement()
            If mvareRunMode Is Nothing Then
                mvareRunMode = New xEMRRunMode
            End If
            eRunMode = mvareRunMode
        End Get
         Set(ByVal Value As xEMRRunMode)
            InitElement()
            mvareRunMode = Value
        End Set
    End Property

    Public Property eErrorStatus() As xEMRErrorStatus
        Get
            InitElement()
            If mvareErrorStatus Is Nothing Then
                mvareErrorStatus = New xEMRErrorStatus
            End If
            eErrorStatus = mvareErrorStatus
        End Get
         Set(ByVal Value As xEMRErrorStatus)
            InitElement()
            mvareErrorStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' As with the other children, a later LoadXMLNode reuses this object when the loaded XML has
    ''' an ErrorMessage element, and clears it to Nothing when it has none.
    ''' </summary>
    Public Property eErrorMessage() As xEMRErrorMessage
        Get
            InitElement()
            If mvareErrorMessage Is Nothing Then
                mvareErrorMessage = New xEMRErrorMessage
            End If
            eErrorMessage = mvareErrorMessage
        End Get
         Set(ByVal Value As xEMRErrorMessage)
            InitElement()
            mvareErrorMessage = Value
        End Set
    End Property

End Class
