''' <summary>
''' Wraps one XML element, DeleteGroup in the EMR prefix and class namespace, inside its own
''' XmlDocument, and exposes its attributes as properties and its four optional child elements as
''' typed child objects. Attribute properties write straight into the element, while child objects
''' live in fields and are written into the element only when xmlNode is read, which rebuilds the
''' child elements from each object's own xmlNode. Loading goes the other way: LoadXMLNode or the
''' xmlNode setter replace the document root, then LoadNodes rebinds the element and reloads or
''' drops each child object depending on whether its element is present. InitElement creates the
''' root on first use, so most members call it before touching the element.
''' </summary>
Public Class xEMRDeleteGroup
    
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    '
    Private mvarXMLElement As System.Xml.XMLElement
    Private mvarXMLDOM As System.Xml.XMLDocument
    '
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer
    '
    Private mvareInstance As xEMRInstance
    Private mvareRunMode As xEMRRunMode
    Private mvareErrorStatus As xEMRErrorStatus
    Private mvareErrorMessage As xEMRErrorMessage
    '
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
    ''' Runs only while no element exists, because a document can hold just one root and a second
    ''' AppendChild would fail. With the constructor's prefix the qualified name becomes
    ''' "EMR:DeleteGroup"; an empty prefix gives plain "DeleteGroup". Appending the element makes it
    ''' the DocumentElement, which LoadXMLNode and LoadNodes rely on.
    ''' </summary>
    Private Sub InitElement()
        Dim tmpNode As System.Xml.XMLNode
        '
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XMLNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XMLNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        Else
        End If
    End Sub
    
    ''' <summary>
    ''' The getter returns the live element after GenerateXML has rebuilt its children, so changes
    ''' made through eInstance and the other child properties appear only when this is read.
    ''' </summary>
    Public Property xmlNode() As System.Xml.XMLElement
        Get
            GenerateXML()
            '
            xmlNode = mvarXMLElement
        End Get
        Set(ByVal Value As System.Xml.XMLElement)
            ' Reading xmlNode here runs GenerateXML before the identity check; passing the element
            ' itself changes nothing further.
            If xmlNode Is Value Then
            ElseIf (mvarXMLElement.LocalName = Value.LocalName) And (mvarXMLElement.NamespaceURI = Value.NamespaceURI) Then
                ' Only an element with the same local name and namespace URI is accepted. The old
                ' root is removed first because the document allows one root, a deep clone of
                ' Value is imported into this document, and LoadNodes then rebinds the element
                ' field and the child objects.
                mvarXMLDOM.RemoveChild(mvarXMLElement)
                mvarXMLDOM.AppendChild(mvarXMLDOM.ImportNode(Value.CloneNode(True), True))
                LoadNodes()
            Else
                ' Any other element, for example one named RunMode, raises an error and leaves the
                ' current content unchanged.
                Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRDeleteGroup.xmlNode", mvarXMLElement.LocalName & ".LoadNode: invalid schema cast - cannot cast node " & Value.LocalName & " to " & mvarXMLElement.LocalName)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Replaces the whole document content with an imported deep copy of objXMLNode, without
    ''' checking its name. Then LoadNodes rebuilds the child objects from it. Any exception,
    ''' including one raised while a child loads, is caught and reported as False rather than
    ''' propagated.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XMLNode) As Boolean
        Dim objDOM As System.Xml.XMLDocument
        '
        Try
            objDOM = mvarXMLDOM
            '
            With objDOM
                If Not (.DocumentElement Is Nothing) Then
                    ' The existing root must be removed before importing, since the document
                    ' accepts only one root element.
                    Call .RemoveChild(.DocumentElement)
                End If
                If Not (objXMLNode Is Nothing) Then
                    Call .AppendChild(.ImportNode(objXMLNode, True))
                End If
            End With
            Call LoadNodes()
            '
            LoadXMLNode = True
        Catch ex As Exception
            LoadXMLNode = False
        End Try
    End Function
    
    ''' <summary>
    ''' Sets the prefix, namespaces and schema name used by InitElement; the element itself is not
    ''' created until a member first needs it.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Call InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "DeleteGroup"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New System.Xml.XMLDocument
    End Sub

    ''' <summary>
    ''' Rebuilds the element's children from the child-object fields, always in the order Instance,
    ''' RunMode, ErrorStatus, ErrorMessage. Attributes on the element are not touched, so values set
    ''' through aID and the other attribute properties survive each rebuild.
    ''' </summary>
    Private Sub GenerateXML()
        Dim tmpNode As System.Xml.XMLNode
        Dim tmpNodes As System.Xml.XMLNodeList
        Dim tmpChild As System.Xml.XMLNode
        Dim tmpAttr As System.Xml.XMLAttribute
        '
        Call InitElement()
        '
        'clear XML
        tmpNodes = mvarXMLElement.SelectNodes("./*")
        For Each tmpNode In tmpNodes
            mvarXMLElement.RemoveChild(tmpNode)
        Next
        tmpNodes = Nothing
        '
        If Not mvareInstance Is Nothing Then
            ' Each new child element is named with a fixed "EMR:" prefix but takes its namespace
            ' from the child object's ClsNamespace.
            tmpNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XMLNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
            For Each tmpAttr In mvareInstance.xmlNode.Attributes
                tmpNode.Attributes.SetNamedItem(tmpAttr.Clone())
            Next
            For Each tmpChild In mvareInstance.xmlNode.ChildNodes
                ' ImportNode is needed because the child object's nodes belong to a different
                ' XmlDocument; the deep clone leaves the child object's own tree unchanged.
                tmpNode.AppendChild(mvarXMLDOM.ImportNode(tmpChild.CloneNode(True), True))
            Next
            tmpNode = Nothing
        End If
        If Not mvareRunMode Is Nothing Then
            tmpNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XMLNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
            For Each tmpAttr In mvareRunMode.xmlNode.Attributes
                tmpNode.Attributes.SetNamedItem(tmpAttr.Clone())
            Next
            For Each tmpChild In mvareRunMode.xmlNode.ChildNodes
                tmpNode.AppendChild(mvarXMLDOM.ImportNode(tmpChild.CloneNode(True), True))
            Next
            tmpNode = Nothing
        End If
        If Not mvareErrorStatus Is Nothing Then
            tmpNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XMLNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
            For Each tmpAttr In mvareErrorStatus.xmlNode.Attributes
                tmpNode.Attributes.SetNamedItem(tmpAttr.Clone())
            Next
            For Each tmpChild In mvareErrorStatus.xmlNode.ChildNodes
                tmpNode.AppendChild(mvarXMLDOM.ImportNode(tmpChild.CloneNode(True), True))
            Next
            tmpNode = Nothing
        End If
        If Not mvareErrorMessage Is Nothing Then
            tmpNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XMLNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
            For Each tmpAttr In mvareErrorMessage.xmlNode.Attributes
                tmpNode.Attributes.SetNamedItem(tmpAttr.Clone())
            Next
            For Each tmpChild In mvareErrorMessage.xmlNode.ChildNodes
                tmpNode.AppendChild(mvarXMLDOM.ImportNode(tmpChild.CloneNode(True), True))
            Next
            tmpNode = Nothing
        End If
        '
        tmpChild = Nothing
        tmpAttr = Nothing
    End Sub

    ''' <summary>
    ''' Rebinds mvarXMLElement to the current DocumentElement, then looks up each of the four child
    ''' elements by prefixed name. The prefixes are resolved through the shared namespace manager,
    ''' and the first match wins if a child appears more than once.
    ''' </summary>
    Private Sub LoadNodes()
        Dim tmpNode As System.Xml.XMLNode
        Dim tmpNodes As System.Xml.XMLNodeList
        '
        mvarXMLElement = mvarXMLDOM.DocumentElement
        '
        With mvarXMLElement
            tmpNode = .SelectSingleNode("EMR:Instance", modxResponseEMR0011VBn40.NSManager)
            If Not tmpNode Is Nothing Then
                ' An existing child object is reused and reloaded. A child missing from the new
                ' XML drops its previous object and values.
                If mvareInstance Is Nothing Then
                    mvareInstance = New xEMRInstance
                End If
                Call mvareInstance.LoadXMLNode(tmpNode)
                tmpNode = Nothing
            Else
                mvareInstance = Nothing
            End If
            ' RunMode, ErrorStatus and ErrorMessage follow the same reuse-or-drop rule as
            ' Instance.
            tmpNode = .SelectSingleNode("EMR:RunMode", modxResponseEMR0011VBn40.NSManager)
            If Not tmpNode Is Nothing Then
                If mvareRunMode Is Nothing Then
                    mvareRunMode = New xEMRRunMode
                End If
                Call mvareRunMode.LoadXMLNode(tmpNode)
                tmpNode = Nothing
            Else
                mvareRunMode = Nothing
            End If
            tmpNode = .SelectSingleNode("EMR:ErrorStatus", modxResponseEMR0011VBn40.NSManager)
            If Not tmpNode Is Nothing Then
                If mvareErrorStatus Is Nothing Then
                    mvareErrorStatus = New xEMRErrorStatus
                End If
                Call mvareErrorStatus.LoadXMLNode(tmpNode)
                tmpNode = Nothing
            Else
                mvareErrorStatus = Nothing
            End If
            tmpNode = .SelectSingleNode("EMR:ErrorMessage", modxResponseEMR0011VBn40.NSManager)
            If Not tmpNode Is Nothing Then
                If mvareErrorMessage Is Nothing Then
                    mvareErrorMessage = New xEMRErrorMessage
                End If
                Call mvareErrorMessage.LoadXMLNode(tmpNode)
                tmpNode = Nothing
            Else
                mvareErrorMessage = Nothing
            End If
            '
        End With
        'cleanup
        tmpNodes = Nothing
        tmpNode = Nothing
    End Sub
    
    ''' <summary>
    ''' Each attribute property calls InitElement first, so attributes can be read or set before any
    ''' XML has been loaded. The Object value is converted to a String when it is passed to
    ''' SetAttribute.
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
    Public Property aKeyCase() As Object
        Get
            Call InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            ' Only Title, Lower, Upper and Mixed pass the check. Any other value, for example
            ' "Small", raises an error when the module's validation flag is on and is written
            ' unchanged when it is off.
            Select Case Value
            Case "Title", "Lower", "Upper", "Mixed"
            Case Else
                If modxResponseEMR0011VBn40.mvarSTValidations Then
                    Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRDeleteGroup.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                End If
            End Select
            mvarXMLElement.SetAttribute("KeyCase", Value)
        End Set
    End Property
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
    ''' The getter creates an empty child object when none exists, so merely reading eInstance makes
    ''' an Instance element appear at the next GenerateXML. Setting Nothing removes it from later
    ''' output.
    ''' </summary>
    Public Property eInstance() As xEMRInstance
        Get
            Call InitElement()
            If mvareInstance Is Nothing Then
                mvareInstance = New xEMRInstance
            End If
            eInstance = mvareInstance
        End Get
        Set(ByVal Value As xEMRInstance)
            Call InitElement()
            mvareInstance = Value
        End Set
    End Property
    
    ''' <summary>
    ''' Same lazy creation as eInstance: reading this adds a RunMode element to the next generated
    ''' XML.
    ''' </summary>
    Public Property eRunMode() As xEMRRunMode
        Get
            Call InitElement()
            If mvareRunMode Is Nothing Then
                mvareRunMode = New xEMRRunMode
            End If
            eRunMode = mvareRunMode
        End Get
        Set(ByVal Value As xEMRRunMode)
            Call InitElement()
            mvareRunMode = Value
        End Set
    End Property
    
    ''' <summary>
    ''' Reading this creates an ErrorStatus child object if missing, so the next xmlNode read will
    ''' include that element.
    ''' </summary>
    Public Property eErrorStatus() As xEMRErrorStatus
        Get
            Call InitElement()
            If mvareErrorStatus Is Nothing Then
                mvareErrorStatus = New xEMRErrorStatus
            End If
            eErrorStatus = mvareErrorStatus
        End Get
        Set(ByVal Value As xEMRErrorStatus)
            Call InitElement()
            mvareErrorStatus = Value
        End Set
    End Property
    
    ''' <summary>
    ''' Reading this creates an ErrorMessage child object if missing; assigning Nothing keeps the
    ''' element out of generated XML.
    ''' </summary>
    Public Property eErrorMessage() As xEMRErrorMessage
        Get
            Call InitElement()
            If mvareErrorMessage Is Nothing Then
                mvareErrorMessage = New xEMRErrorMessage
            End If
            eErrorMessage = mvareErrorMessage
        End Get
        Set(ByVal Value As xEMRErrorMessage)
            Call InitElement()
            mvareErrorMessage = Value
        End Set
    End Property
End Class
