''' <summary>
''' Wraps one AddProceduresToDiagnoses element in a private XmlDocument, with attributes read and
''' written directly on that element and four optional child parts (Instance, RunMode, ErrorStatus,
''' ErrorMessage) held as separate objects. Reading xmlNode rebuilds the element's child elements
''' from those objects, so a change to a child object shows in the XML only after the next xmlNode
''' read. LoadXMLNode goes the other way: it replaces the document's root with an imported copy of
''' the given node, then rebuilds or drops each child object to match that copy. The root element is
''' created lazily by InitElement, which the attribute and child properties and xmlNode run first,
''' so an instance works without loading any XML.
''' </summary>
Public Class xEMRAddProceduresToDiagnoses
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    ''' <summary>
    ''' The element that carries this object's attributes and generated children; InitElement
    ''' creates it, or after a load it is the imported document element.
    ''' </summary>
    Private mvarXMLElement As System.Xml.XmlElement
    Private mvarXMLDOM As System.Xml.XmlDocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer

    ''' <summary>
    ''' A child field left as Nothing is left out of the generated XML, while a set field is written
    ''' out as one child element.
    ''' </summary>
    Private mvareInstance As xEMRInstance
    Private mvareRunMode As xEMRRunMode
    Private mvareErrorStatus As xEMRErrorStatus
    Private mvareErrorMessage As xEMRErrorMessage

    Public ReadOnly Property ClsNamespace() As String
        Get
            ClsNamespace = Me.mvarClsNamespace
        End Get
    End Property

    Public ReadOnly Property NamespacePrefix() As String
        Get
            NamespacePrefix = Me.mvarNamespacePrefix
        End Get
    End Property

    ''' <summary>
    ''' Creates the root only when none exists yet, so after LoadXMLNode the loaded element is kept
    ''' and no second root is added.
    ''' </summary>
    Private Sub InitElement()
        If Me.mvarXMLElement Is Nothing Then
            ' With the constructor's prefix the Else branch runs, giving the qualified name
            ' EMR:AddProceduresToDiagnoses; an empty prefix would give the bare schema name.
            If Me.mvarNamespacePrefix = "" Then
                Me.mvarXMLElement = Me.mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, Me.mvarClsSchemaName, Me.mvarClsNamespace)
            Else
                Me.mvarXMLElement = Me.mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, Me.mvarNamespacePrefix & ":" & Me.mvarClsSchemaName, Me.mvarClsNamespace)
            End If

            ' The new element becomes the document element, and XmlDocument accepts only one,
            ' which is why this sits inside the Nothing check.
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If

    End Sub

    ''' <summary>
    ''' Regenerates the children on every read and returns the element held in the field, so a
    ''' caller keeping the result sees it rewritten by later reads.
    ''' </summary>
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            Call Me.GenerateXML()
            xmlNode = Me.mvarXMLElement
        End Get
    End Property

    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
        Try
            With Me.mvarXMLDOM
                ' The old root goes first because the document can hold only one top element.
                If .DocumentElement IsNot Nothing Then
                    .RemoveChild(.DocumentElement)
                End If

                ' With a Nothing argument the document stays empty; LoadNodes then sets
                ' mvarXMLElement to Nothing and throws on the search, so the function returns
                ' False and the next access starts a fresh element.
                If Not objXMLNode Is Nothing Then
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If

                Call Me.LoadNodes()
            End With

            LoadXMLNode = True
        Catch ex As System.Exception

            LoadXMLNode = False
        End Try

    End Function

    Public Sub New()
        Call Me.InitDOM()

        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "AddProceduresToDiagnoses"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New System.Xml.XmlDocument()
    End Sub

    ''' <summary>
    ''' Rebuilds the root's child elements from the four child objects in the fixed order Instance,
    ''' RunMode, ErrorStatus, ErrorMessage.
    ''' </summary>
    Private Sub GenerateXML()
        Dim objNode As System.Xml.XmlNode
        Dim objChild As System.Xml.XmlNode
        Dim objAttr As System.Xml.XmlAttribute
        Dim objNodes As System.Xml.XmlNodeList

        Call Me.InitElement()
        '
        '   clear our XML nodes
        '
        objNodes = Me.mvarXMLElement.SelectNodes("./*")
        For Each objNode In objNodes
            Call Me.mvarXMLElement.RemoveChild(objNode)
        Next
        objNodes = Nothing

        If Me.mvareInstance Is Nothing Then
        Else
            ' The child element is built in this document with the fixed EMR prefix and the
            ' child's own ClsNamespace, then filled from the child's xmlNode rather than having
            ' that node inserted.
            objNode = Me.mvarXMLElement.AppendChild(Me.mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Instance", Me.mvareInstance.ClsNamespace))

            For Each objAttr In Me.mvareInstance.xmlNode.Attributes
                objNode.Attributes.SetNamedItem(objAttr.Clone())
            Next

            ' Each child node is deep-cloned and imported, so the copy belongs to this document
            ' and the child object's XML is left as it was.
            For Each objChild In Me.mvareInstance.xmlNode.ChildNodes
                objNode.AppendChild(Me.mvarXMLDOM.ImportNode(objChild.CloneNode(True), True))
            Next

            objNode = Nothing
        End If

        ' RunMode, ErrorStatus and ErrorMessage repeat the Instance steps; their place in this
        ' method fixes their order in the output.
        If Me.mvareRunMode Is Nothing Then
        Else
            objNode = Me.mvarXMLElement.AppendChild(Me.mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:RunMode", Me.mvareRunMode.ClsNamespace))

            For Each objAttr In Me.mvareRunMode.xmlNode.Attributes
                objNode.Attributes.SetNamedItem(objAttr.Clone())
            Next

            For Each objChild In Me.mvareRunMode.xmlNode.ChildNodes
                objNode.AppendChild(Me.mvarXMLDOM.ImportNode(objChild.CloneNode(True), True))
            Next

            objNode = Nothing
        End If

        If Me.mvareErrorStatus Is Nothing Then
        Else
            objNode = Me.mvarXMLElement.AppendChild(Me.mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorStatus", Me.mvareErrorStatus.ClsNamespace))

            For Each objAttr In Me.mvareErrorStatus.xmlNode.Attributes
                objNode.Attributes.SetNamedItem(objAttr.Clone())
            Next

            For Each objChild In Me.mvareErrorStatus.xmlNode.ChildNodes
                objNode.AppendChild(Me.mvarXMLDOM.ImportNode(objChild.CloneNode(True), True))
            Next

            objNode = Nothing
        End If

        If Me.mvareErrorMessage Is Nothing Then
        Else
            objNode = Me.mvarXMLElement.AppendChild(Me.mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorMessage", Me.mvareErrorMessage.ClsNamespace))

            For Each objAttr In Me.mvareErrorMessage.xmlNode.Attributes
                objNode.Attributes.SetNamedItem(objAttr.Clone())
            Next

            For Each objChild In Me.mvareErrorMessage.xmlNode.ChildNodes
                objNode.AppendChild(Me.mvarXMLDOM.ImportNode(objChild.CloneNode(True), True))
            Next

            objNode = Nothing
        End If

        objChild = Nothing
        objAttr = Nothing
    End Sub

    ''' <summary>
    ''' Points mvarXMLElement at the loaded root and brings the four child objects in line with the
    ''' EMR children that root contains.
    ''' </summary>
    Private Sub LoadNodes()
        Dim objNode As System.Xml.XmlNode
        Dim objChildren As System.Xml.XmlNodeList

        Me.mvarXMLElement = Me.mvarXMLDOM.DocumentElement

        With Me.mvarXMLElement
            ' The EMR prefix is resolved through the shared namespace manager, and only the first
            ' matching child is read.
            objNode = .SelectSingleNode("EMR:Instance", modxResponseEMR0011VBn40.NSManager)
            ' A child missing from the loaded XML drops whatever object it already had, so
            ' values from an earlier load or set in code do not appear in the next xmlNode
            ' output.
            If objNode Is Nothing Then
                Me.mvareInstance = Nothing
            Else
                ' An existing child object is reloaded in place, so a reference a caller already
                ' got from eInstance stays attached to this object.
                If Me.mvareInstance Is Nothing Then
                    Me.mvareInstance = New xEMRInstance()
                End If

                Call Me.mvareInstance.LoadXMLNode(objNode)

                objNode = Nothing
            End If

            objNode = .SelectSingleNode("EMR:RunMode", modxResponseEMR0011VBn40.NSManager)
            If objNode Is Nothing Then
                Me.mvareRunMode = Nothing
            Else
                If Me.mvareRunMode Is Nothing Then
                    Me.mvareRunMode = New xEMRRunMode()
                End If

                Call Me.mvareRunMode.LoadXMLNode(objNode)

                objNode = Nothing
            End If

            objNode = .SelectSingleNode("EMR:ErrorStatus", modxResponseEMR0011VBn40.NSManager)
            If objNode Is Nothing Then
                Me.mvareErrorStatus = Nothing
            Else
                If Me.mvareErrorStatus Is Nothing Then
                    Me.mvareErrorStatus = New xEMRErrorStatus()
                End If

                Call Me.mvareErrorStatus.LoadXMLNode(objNode)

                objNode = Nothing
            End If

            objNode = .SelectSingleNode("EMR:ErrorMessage", modxResponseEMR0011VBn40.NSManager)
            If objNode Is Nothing Then
                Me.mvareErrorMessage = Nothing
            Else
                If Me.mvareErrorMessage Is Nothing Then
                    Me.mvareErrorMessage = New xEMRErrorMessage()
                End If

                Call Me.mvareErrorMessage.LoadXMLNode(objNode)

                objNode = Nothing
            End If
        End With

        objChildren = Nothing
        objNode = Nothing
    End Sub

    ''' <summary>
    ''' Attribute properties work straight on the root; a missing attribute reads back as an empty
    ''' string.
    ''' </summary>
    Public Property aID() As Object
        Get
            InitElement()
            aID = Me.mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("ID", value)
        End Set
    End Property

    Public Property aClass() As Object
        Get
            InitElement()
            aClass = Me.mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Class", value)
        End Set
    End Property

    Public Property aAlias() As Object
        Get
            InitElement()
            aAlias = Me.mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Alias", value)
        End Set
    End Property

    Public Property aKey() As Object
        Get
            InitElement()
            aKey = Me.mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Key", value)
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other attribute properties, this setter checks the value against a fixed list
    ''' before storing it.
    ''' </summary>
    Public Property aKeyCase() As Object
        Get
            InitElement()
            aKeyCase = Me.mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal value As Object)
            InitElement()

            Select Case value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    ' The error is raised only when the module's validation flag is on; with it
                    ' off an unlisted value such as Camel is stored unchanged.
                    If modxResponseEMR0011VBn40.mvarSTValidations Then
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRAddProceduresToDiagnoses.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + Me.mvarXMLElement.LocalName)
                    End If
            End Select

            ' Reached for listed values, and for any value when validation is off.
            mvarXMLElement.SetAttribute("KeyCase", value)
        End Set
    End Property

    Public Property aType() As Object
        Get
            InitElement()
            aType = Me.mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Type", value)
        End Set
    End Property

    Public Property aSubtype() As Object
        Get
            InitElement()
            aSubtype = Me.mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", value)
        End Set
    End Property

    Public Property ahref() As Object
        Get
            InitElement()
            ahref = Me.mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("href", value)
        End Set
    End Property

    ''' <summary>
    ''' The getter creates an empty child on first read, so merely reading this property puts an
    ''' Instance element into the next xmlNode output.
    ''' </summary>
    Public Property eInstance() As xEMRInstance
        Get
            InitElement()
            If Me.mvareInstance Is Nothing Then
                Me.mvareInstance = New xEMRInstance()
            End If

            eInstance = Me.mvareInstance
        End Get
        Set(ByVal value As xEMRInstance)
            InitElement()
            ' Setting Nothing drops Instance from later output; a set object is kept by reference,
            ' so later changes to it appear in later output.
            Me.mvareInstance = value
        End Set
    End Property

    ''' <summary>
    ''' Same lazy creation as eInstance: reading adds a RunMode element to later output.
    ''' </summary>
    Public Property eRunMode() As xEMRRunMode
        Get
            InitElement()
            If Me.mvareRunMode Is Nothing Then
                Me.mvareRunMode = New xEMRRunMode()
            End If

            eRunMode = Me.mvareRunMode
        End Get
        Set(ByVal value As xEMRRunMode)
            InitElement()
            Me.mvareRunMode = value
        End Set
    End Property

    Public Property eErrorStatus() As xEMRErrorStatus
        Get
            InitElement()
            If Me.mvareErrorStatus Is Nothing Then
                Me.mvareErrorStatus = New xEMRErrorStatus()
            End If

            eErrorStatus = Me.mvareErrorStatus
        End Get
        Set(ByVal value As xEMRErrorStatus)
            InitElement()
            Me.mvareErrorStatus = value
        End Set
    End Property

    ''' <summary>
    ''' Same pattern for ErrorMessage: a read creates it, and setting Nothing leaves it out of the
    ''' output.
    ''' </summary>
    Public Property eErrorMessage() As xEMRErrorMessage
        Get
            InitElement()
            If Me.mvareErrorMessage Is Nothing Then
                Me.mvareErrorMessage = New xEMRErrorMessage()
            End If

            eErrorMessage = Me.mvareErrorMessage
        End Get
        Set(ByVal value As xEMRErrorMessage)
            InitElement()
            Me.mvareErrorMessage = value
        End Set
    End Property
End Class
