Imports System.Xml

''' <summary>
''' Wraps one DeleteUser element held as the root of a private XmlDocument. The attribute properties
''' edit that element directly, while the four child objects are only written into it when xmlNode
''' is read.
''' </summary>
Public Class xEMRDeleteUser

    Private mvarNamespacePrefix As String = "EMR"
    Private mvarNamespace As String = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
    Private mvarClsNamespace As String = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
    Private mvarClsSchemaName As String = "DeleteUser"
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
    ''' Creates the root element at most once. With an empty prefix the element name is unqualified.
    ''' Otherwise it is "prefix:DeleteUser", both in the class namespace.
    ''' </summary>
    Private Sub InitElement()
        '/  If the private variable holding the element has not been created yet,
        '/  create it here
        If Me.mvarXMLElement Is Nothing Then
            If Me.mvarNamespacePrefix = "" Then
                Me.mvarXMLElement = Me.mvarXMLDOM.CreateNode(XmlNodeType.Element, Me.mvarClsSchemaName, Me.mvarClsNamespace)
            Else
                Me.mvarXMLElement = Me.mvarXMLDOM.CreateNode(XmlNodeType.Element, Me.mvarNamespacePrefix & ":" & Me.mvarClsSchemaName, Me.mvarClsNamespace)
            End If
            ' The element becomes the document root. A document holds only one root, so this must
            ' run only while mvarXMLElement is Nothing.
            Me.mvarXMLDOM.AppendChild(Me.mvarXMLElement)
        End If
    End Sub

    Private mvarXMLElement As XmlElement
    Private mvarXMLDOM As XmlDocument
    Private mvarIsEmpty As Boolean
    ''' <summary>
    ''' Every read rebuilds the child elements from the current child objects, so the returned
    ''' element always reflects the latest child state.
    ''' </summary>
    Public ReadOnly Property xmlNode() As XmlElement
        Get
            Me.GenerateXML()
            xmlNode = Me.mvarXMLElement
        End Get
    End Property
    ''' <summary>
    ''' Replaces the whole DOM with a copy of the given node, then refreshes the child objects from
    ''' it. It returns False instead of raising on any failure.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Dim objNewNode As XmlNode
        Try
            With Me.mvarXMLDOM
                '/  Completely remove the current DOM and replace it with the passed node
                If .DocumentElement IsNot Nothing Then
                    ' The old root must go first, or appending the imported node would give the
                    ' document a second root.
                    .RemoveChild(.DocumentElement)
                End If
                '/  Import the node into the DOM
                If Not objXMLNode Is Nothing Then
                    ' ImportNode with deep = True copies the node into this document, so the
                    ' caller's node is never changed by later edits.
                    objNewNode = .ImportNode(objXMLNode, True)
                    .AppendChild(objNewNode)
                End If
                '/  Load up the appropriate local variables
                Me.LoadNodes()
            End With
            LoadXMLNode = True
        Catch ex As Exception
            ' A Nothing argument also ends here. The DOM is left with no root, and LoadNodes fails
            ' on the missing element. The old root is already gone at that point.
            LoadXMLNode = False
        End Try
    End Function
    Public Sub New()
        '/   Construction also doesn't create any children
        '/   and only makes an XMLDOM in the private instance
        Me.InitDOM()
    End Sub

    Private Sub InitDOM()
        '/  Create a new DOM.
        Me.mvarXMLDOM = New XmlDocument
    End Sub
    Private Sub GenerateXML()
        Dim objXMLNodeList As XmlNodeList
        Dim objXMLChildNode As XmlNode
        Dim objXMLAttribute As XmlAttribute
        Dim objSourceNode As XmlNode
        Me.InitElement()
        '/   Remove any existing children that have been instantiated
        objXMLNodeList = Me.mvarXMLElement.SelectNodes("./*")
        For Each objXMLChildNode In objXMLNodeList
            Me.mvarXMLElement.RemoveChild(objXMLChildNode)
        Next
        '/   Destroy the nodelist whose sole purpose was to delete children
        objXMLNodeList = Nothing
        '/   For each instantiated child node, call the GenerateXml method.
        If Me.mvareInstance IsNot Nothing Then
            ' The element name always uses the "EMR" prefix, whatever mvarNamespacePrefix holds.
            ' The namespace comes from the child object.
            With Me.mvarXMLElement.AppendChild(Me.mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Instance", Me.mvareInstance.ClsNamespace))
                For Each objXMLAttribute In Me.mvareInstance.xmlNode.Attributes
                    .Attributes.SetNamedItem(objXMLAttribute.Clone())
                Next
                For Each objSourceNode In Me.mvareInstance.xmlNode.ChildNodes
                    .AppendChild(Me.mvarXMLDOM.ImportNode(objSourceNode.CloneNode(True), True))
                Next
            End With
        End If
        If Me.mvareRunMode IsNot Nothing Then
            With Me.mvarXMLElement.AppendChild(Me.mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:RunMode", Me.mvareRunMode.ClsNamespace))
                For Each objXMLAttribute In Me.mvareRunMode.xmlNode.Attributes
                    .Attributes.SetNamedItem(objXMLAttribute.Clone())
                Next
                For Each objSourceNode In Me.mvareRunMode.xmlNode.ChildNodes
                    .AppendChild(Me.mvarXMLDOM.ImportNode(objSourceNode.CloneNode(True), True))
                Next
            End With
        End If
        If Me.mvareErrorStatus IsNot Nothing Then
            With Me.mvarXMLElement.AppendChild(Me.mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorStatus", Me.mvareErrorStatus.ClsNamespace))
                For Each objXMLAttribute In Me.mvareErrorStatus.xmlNode.Attributes
                    .Attributes.SetNamedItem(objXMLAttribute.Clone())
                Next
                For Each objSourceNode In Me.mvareErrorStatus.xmlNode.ChildNodes
                    .AppendChild(Me.mvarXMLDOM.ImportNode(objSourceNode.CloneNode(True), True))
                Next
            End With
        End If
        If Me.mvareErrorMessage IsNot Nothing Then
            With Me.mvarXMLElement.AppendChild(Me.mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorMessage", Me.mvareErrorMessage.ClsNamespace))
                For Each objXMLAttribute In Me.mvareErrorMessage.xmlNode.Attributes
                    .Attributes.SetNamedItem(objXMLAttribute.Clone())
                Next
                For Each objSourceNode In Me.mvareErrorMessage.xmlNode.ChildNodes
                    .AppendChild(Me.mvarXMLDOM.ImportNode(objSourceNode.CloneNode(True), True))
                Next
            End With
        End If
        '/   Destroy the local variables
        objSourceNode = Nothing
        objXMLAttribute = Nothing
    End Sub

    Private Sub LoadNodes()
        Dim objXMLNode As XmlNode
        Dim objXMLNodeList As XmlNodeList
        Dim objXMLCurrentElement As XmlElement

        '/   the new XMLElement will be that passed in.
        Me.mvarXMLElement = Me.mvarXMLDOM.DocumentElement
        '/   If the new node has children with the same name as a child that exists for this object, set it's XML
        objXMLCurrentElement = Me.mvarXMLElement
        ' The "EMR" prefix here must resolve through NSManager. When a child is absent from the
        ' loaded node, the existing child object is dropped. Values from an earlier load or
        ' assignment therefore do not carry into the next GenerateXML.
        objXMLNode = objXMLCurrentElement.SelectSingleNode("EMR:Instance", NSManager)
        If objXMLNode IsNot Nothing Then
            If Me.mvareInstance Is Nothing Then
                Me.mvareInstance = New xEMRInstance
            End If
            Me.mvareInstance.LoadXMLNode(objXMLNode)
            objXMLNode = Nothing
        Else
            Me.mvareInstance = Nothing
        End If
        objXMLNode = objXMLCurrentElement.SelectSingleNode("EMR:RunMode", NSManager)
        If objXMLNode IsNot Nothing Then
            If Me.mvareRunMode Is Nothing Then
                Me.mvareRunMode = New xEMRRunMode
            End If
            Me.mvareRunMode.LoadXMLNode(objXMLNode)
            objXMLNode = Nothing
        Else
            Me.mvareRunMode = Nothing
        End If
        objXMLNode = objXMLCurrentElement.SelectSingleNode("EMR:ErrorStatus", NSManager)
        If objXMLNode IsNot Nothing Then
            If Me.mvareErrorStatus Is Nothing Then
                Me.mvareErrorStatus = New xEMRErrorStatus
            End If
            Me.mvareErrorStatus.LoadXMLNode(objXMLNode)
            objXMLNode = Nothing
        Else
            Me.mvareErrorStatus = Nothing
        End If
        objXMLNode = objXMLCurrentElement.SelectSingleNode("EMR:ErrorMessage", NSManager)
        If objXMLNode IsNot Nothing Then
            If Me.mvareErrorMessage Is Nothing Then
                Me.mvareErrorMessage = New xEMRErrorMessage
            End If
            Me.mvareErrorMessage.LoadXMLNode(objXMLNode)
            objXMLNode = Nothing
        Else
            Me.mvareErrorMessage = Nothing
        End If
        '/   Destroy the local variables
        objXMLCurrentElement = Nothing
        objXMLNodeList = Nothing
        objXMLNode = Nothing
    End Sub

    Private iStatus As Integer
    Public Property aID() As Object
        Get
            '/  If the private variable holding the element has not been created yet,
            '/  create it here
            InitElement()
            ' GetAttribute returns an empty string, not Nothing, when the attribute is missing.
            aID = Me.mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal objNewValue As Object)
            InitElement()
            Me.mvarXMLElement.SetAttribute("ID", objNewValue)
        End Set
    End Property
    Public Property aClass() As Object
        Get
            '/  If the private variable holding the element has not been created yet,
            '/  create it here
            InitElement()
            aClass = Me.mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal objNewValue As Object)
            InitElement()
            Me.mvarXMLElement.SetAttribute("Class", objNewValue)
        End Set
    End Property
    Public Property aAlias() As Object
        Get
            '/  If the private variable holding the element has not been created yet,
            '/  create it here
            InitElement()
            aAlias = Me.mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal objNewValue As Object)
            InitElement()
            Me.mvarXMLElement.SetAttribute("Alias", objNewValue)
        End Set
    End Property
    Public Property aKey() As Object
        Get
            '/  If the private variable holding the element has not been created yet,
            '/  create it here
            InitElement()
            aKey = Me.mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal objNewValue As Object)
            InitElement()
            Me.mvarXMLElement.SetAttribute("Key", objNewValue)
        End Set
    End Property
    Public Property aKeyCase() As Object
        Get
            '/  If the private variable holding the element has not been created yet,
            '/  create it here
            InitElement()
            aKeyCase = Me.mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal objNewValue As Object)
            InitElement()
            ' Only Title, Lower, Upper and Mixed are accepted without complaint.
            Select Case objNewValue
                Case "Title" ' Do nothing
                Case "Lower" ' Do nothing
                Case "Upper" ' Do nothing
                Case "Mixed" ' Do nothing
                Case Else
                    ' The raise happens only when mvarSTValidations is set. Otherwise an invalid
                    ' value is still stored by the next line.
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRDeleteUser" & ".aKeyCase", "Invalid enumeration value '" + objNewValue + "'" + " for element " + Me.mvarXMLElement.LocalName)
            End Select
            Me.mvarXMLElement.SetAttribute("KeyCase", objNewValue)
        End Set
    End Property
    Public Property aType() As Object
        Get
            '/  If the private variable holding the element has not been created yet,
            '/  create it here
            InitElement()
            aType = Me.mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal objNewValue As Object)
            InitElement()
            Me.mvarXMLElement.SetAttribute("Type", objNewValue)
        End Set
    End Property
    Public Property aSubtype() As Object
        Get
            '/  If the private variable holding the element has not been created yet,
            '/  create it here
            InitElement()
            aSubtype = Me.mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal objNewValue As Object)
            InitElement()
            Me.mvarXMLElement.SetAttribute("Subtype", objNewValue)
        End Set
    End Property
    Public Property ahref() As Object
        Get
            '/  If the private variable holding the element has not been created yet,
            '/  create it here
            InitElement()
            ahref = Me.mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal objNewValue As Object)
            InitElement()
            Me.mvarXMLElement.SetAttribute("href", objNewValue)
        End Set
    End Property
    Private mvareInstance As xEMRInstance
    ''' <summary>
    ''' Reading this property creates an empty child when none exists. That empty child is then
    ''' emitted as an EMR:Instance element on the next xmlNode read, so a read alone changes the
    ''' output.
    ''' </summary>
    Public Property eInstance() As xEMRInstance
        Get
            '/  If the sub-element has not been created, create it now
            InitElement()
            If Me.mvareInstance Is Nothing Then
                Me.mvareInstance = New xEMRInstance
            End If
            '/  return Now the object that is complete and ready for the user's purposes
            eInstance = Me.mvareInstance
        End Get
        Set(ByVal objNewValue As xEMRInstance)
            InitElement()
            ' Assigning Nothing drops the Instance element from the next generated XML.
            Me.mvareInstance = objNewValue
        End Set
    End Property
    Private mvareRunMode As xEMRRunMode
    Public Property eRunMode() As xEMRRunMode
        Get
            '/  If the sub-element has not been created, create it now
            InitElement()
            ' As with eInstance, a read alone adds an empty RunMode element to the output.
            If Me.mvareRunMode Is Nothing Then
                Me.mvareRunMode = New xEMRRunMode
            End If
            '/  return Now the object that is complete and ready for the user's purposes
            eRunMode = Me.mvareRunMode
        End Get
        Set(ByVal objNewValue As xEMRRunMode)
            InitElement()
            Me.mvareRunMode = objNewValue
        End Set
    End Property
    Private mvareErrorStatus As xEMRErrorStatus
    Public Property eErrorStatus() As xEMRErrorStatus
        Get
            '/  If the sub-element has not been created, create it now
            InitElement()
            ' As with eInstance, a read alone adds an empty ErrorStatus element to the output.
            If Me.mvareErrorStatus Is Nothing Then
                Me.mvareErrorStatus = New xEMRErrorStatus
            End If
            '/  return Now the object that is complete and ready for the user's purposes
            eErrorStatus = Me.mvareErrorStatus
        End Get
        Set(ByVal objNewValue As xEMRErrorStatus)
            InitElement()
            Me.mvareErrorStatus = objNewValue
        End Set
    End Property
    Private mvareErrorMessage As xEMRErrorMessage
    Public Property eErrorMessage() As xEMRErrorMessage
        Get
            '/  If the sub-element has not been created, create it now
            InitElement()
            ' As with eInstance, a read alone adds an empty ErrorMessage element to the output.
            If Me.mvareErrorMessage Is Nothing Then
                Me.mvareErrorMessage = New xEMRErrorMessage
            End If
            '/  return Now the object that is complete and ready for the user's purposes
            eErrorMessage = Me.mvareErrorMessage
        End Get
        Set(ByVal objNewValue As xEMRErrorMessage)
            InitElement()
            Me.mvareErrorMessage = objNewValue
        End Set
    End Property

End Class
