''' <summary>
''' Holds one DeleteTemplate XML element inside a private XmlDocument. Its attributes are read and
''' written directly on that element, while the four optional children (Instance, RunMode,
''' ErrorStatus, ErrorMessage) live as separate wrapper objects. Reading xmlNode turns those
''' wrappers back into child elements through GenerateXML. LoadXMLNode goes the other way: it
''' imports a foreign node, then LoadNodes rebuilds the wrappers from it. The root element is
''' created lazily by InitElement, so every member that touches it calls InitElement first.
''' </summary>
Public Class xEMRDeleteTemplate


''' <summary>
''' Prefix used only for the root element's name. Child names in GenerateXML are written with a
''' literal "EMR:", so changing this does not change them.
''' </summary>
Private mvarNamespacePrefix As String

Private mvarNamespace As String

Private mvarClsNamespace As String

	''' <summary>
	''' Local name of the root element. It is combined with the prefix in InitElement.
	''' </summary>
	Private mvarClsSchemaName As String


	''' <summary>
	''' The root element. It stays Nothing until InitElement creates it or LoadNodes takes the
	''' loaded document element.
	''' </summary>
	Private mvarXMLElement As System.Xml.XmlElement
	''' <summary>
	''' Every node is created through this document so it can be appended here. Nodes from elsewhere
	''' must be imported first.
	''' </summary>
	Private mvarXMLDOM As System.Xml.XmlDocument

	Private mvarIsEmpty As Boolean
	Private iStatus As Integer

    ''' <summary>
    ''' Wrapper for each optional child. Nothing means GenerateXML writes no element for that child.
    ''' </summary>
    Private mvareInstance As xEMRInstance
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
    ''' Creates the root only once and makes it the document element. With the default prefix "EMR",
    ''' the name becomes "EMR:DeleteTemplate" in the class namespace. An empty prefix gives plain
    ''' "DeleteTemplate".
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If

            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the children on every read, so the element returned reflects the current wrapper
    ''' state. Repeated reads replace the children instead of adding duplicates.
    ''' </summary>
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            Call GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property


    ''' <summary>
    ''' Replaces the whole document content with a deep import of the given node, then
    ''' resynchronises the wrappers from it. Any exception is swallowed and reported as False. Work
    ''' done before the exception is not undone.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
        Try


            With mvarXMLDOM
                If Not .DocumentElement Is Nothing Then
                    ' An XmlDocument allows only one document element, so the old root must go
                    ' before the new one is appended.
                    .RemoveChild(.DocumentElement)
                End If
                If Not objXMLNode Is Nothing Then
                    ' ImportNode is needed because the incoming node belongs to another document.
                    ' A deep import keeps all descendants.
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If

                Call LoadNodes()
            End With

            LoadXMLNode = True
        Catch ex As Exception
            LoadXMLNode = False
        End Try

    End Function


    ''' <summary>
    ''' Only the document is built here. The root element is created later, on first use.
    ''' </summary>
    Public Sub New()
        Call InitDOM()

        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"

        mvarClsSchemaName = "DeleteTemplate"

    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New System.Xml.XmlDocument
    End Sub

    ''' <summary>
    ''' Rewrites the root's element children from the wrappers, in a fixed order: Instance, RunMode,
    ''' ErrorStatus, ErrorMessage. For each wrapper it creates an element in that wrapper's
    ''' namespace, clones its attributes, and deep-imports its child nodes.
    ''' </summary>
    Private Sub GenerateXML()


        Call InitElement()

        Dim xNode As System.Xml.XmlNode
        Dim xTempNode As System.Xml.XmlNode
        Dim xAttribute As System.Xml.XmlAttribute

        Dim xChildNodes As System.Xml.XmlNodeList = mvarXMLElement.SelectNodes("./*")

        For Each xTempNode In xChildNodes
            mvarXMLElement.RemoveChild(xTempNode)
        Next xTempNode

        xChildNodes = Nothing


        ' If only eRunMode has been read or assigned, the output holds just a RunMode child. The
        ' wrappers that are still Nothing are skipped.
        If Not mvareInstance Is Nothing Then
            xNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
            ' The wrapper's own xmlNode is read here, so the wrapper regenerates its content
            ' first.
            For Each xAttribute In mvareInstance.xmlNode.Attributes

                xNode.Attributes.SetNamedItem(xAttribute.Clone)

            Next xAttribute

            For Each xTempNode In mvareInstance.xmlNode.ChildNodes
                xNode.AppendChild(mvarXMLDOM.ImportNode(xTempNode.CloneNode(True), True))
            Next xTempNode

            xNode = Nothing
        End If

        If Not mvareRunMode Is Nothing Then
            xNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
            For Each xAttribute In mvareRunMode.xmlNode.Attributes

                xNode.Attributes.SetNamedItem(xAttribute.Clone)

            Next xAttribute

            For Each xTempNode In mvareRunMode.xmlNode.ChildNodes
                xNode.AppendChild(mvarXMLDOM.ImportNode(xTempNode.CloneNode(True), True))
            Next xTempNode

            xNode = Nothing
        End If

        If Not mvareErrorStatus Is Nothing Then
            xNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
            For Each xAttribute In mvareErrorStatus.xmlNode.Attributes

                xNode.Attributes.SetNamedItem(xAttribute.Clone)

            Next xAttribute

            For Each xTempNode In mvareErrorStatus.xmlNode.ChildNodes
                xNode.AppendChild(mvarXMLDOM.ImportNode(xTempNode.CloneNode(True), True))
            Next xTempNode

            xNode = Nothing
        End If

        If Not mvareErrorMessage Is Nothing Then
            xNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
            For Each xAttribute In mvareErrorMessage.xmlNode.Attributes

                xNode.Attributes.SetNamedItem(xAttribute.Clone)

            Next xAttribute

            For Each xTempNode In mvareErrorMessage.xmlNode.ChildNodes
                xNode.AppendChild(mvarXMLDOM.ImportNode(xTempNode.CloneNode(True), True))
            Next xTempNode

            xNode = Nothing
        End If

        xTempNode = Nothing
        xAttribute = Nothing
    End Sub

    ''' <summary>
    ''' Points the root at the loaded document element and maps each known child element onto its
    ''' wrapper. The "EMR" prefix in the queries is resolved through NSManager, so matching depends
    ''' on the namespace there, not on the prefix text in the loaded XML.
    ''' </summary>
    Private Sub LoadNodes()


        mvarXMLElement = mvarXMLDOM.DocumentElement

        Dim xNode As System.Xml.XmlNode
        Dim xChildNodes As System.Xml.XmlNodeList

        ' SelectSingleNode returns only the first match. A second Instance element in the input is
        ' ignored.
        xNode = mvarXMLElement.SelectSingleNode("EMR:Instance", NSManager)
        If Not xNode Is Nothing Then
            ' Existing wrappers are reused. A child missing from the loaded XML drops any earlier
            ' wrapper, so GenerateXML does not write it.
            If mvareInstance Is Nothing Then
                mvareInstance = New xEMRInstance
            End If
            mvareInstance.LoadXMLNode(xNode)
            xNode = Nothing
        Else
            mvareInstance = Nothing
        End If

        xNode = mvarXMLElement.SelectSingleNode("EMR:RunMode", NSManager)
        If Not xNode Is Nothing Then
            If mvareRunMode Is Nothing Then
                mvareRunMode = New xEMRRunMode
            End If
            mvareRunMode.LoadXMLNode(xNode)
            xNode = Nothing
        Else
            mvareRunMode = Nothing
        End If

        xNode = mvarXMLElement.SelectSingleNode("EMR:ErrorStatus", NSManager)
        If Not xNode Is Nothing Then
            If mvareErrorStatus Is Nothing Then
                mvareErrorStatus = New xEMRErrorStatus
            End If
            mvareErrorStatus.LoadXMLNode(xNode)
            xNode = Nothing
        Else
            mvareErrorStatus = Nothing
        End If

        xNode = mvarXMLElement.SelectSingleNode("EMR:ErrorMessage", NSManager)
        If Not xNode Is Nothing Then
            If mvareErrorMessage Is Nothing Then
                mvareErrorMessage = New xEMRErrorMessage
            End If
            mvareErrorMessage.LoadXMLNode(xNode)
            xNode = Nothing
        Else
            mvareErrorMessage = Nothing
        End If

        xChildNodes = Nothing
        xNode = Nothing


    End Sub


    ''' <summary>
    ''' Each attribute property calls InitElement so there is an element to read from or write to.
    ''' GetAttribute returns an empty string when the attribute is absent.
    ''' </summary>
    Public Property aID() As Object
        Get
            Call InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("ID", value)
        End Set
    End Property
    Public Property aClass() As Object
        Get
            Call InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Class", value)
        End Set
    End Property
    Public Property aAlias() As Object
        Get
            Call InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Alias", value)
        End Set
    End Property
    Public Property aKey() As Object
        Get
            Call InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Key", value)
        End Set
    End Property
    Public Property aKeyCase() As Object
        Get
            Call InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            ' Only "Title", "Lower", "Upper" and "Mixed" are accepted silently. Any other value
            ' raises an error when mvarSTValidations is set; otherwise it is stored as given. For
            ' example, "Camel" with validation on raises a message naming the element's local
            ' name, DeleteTemplate.
            Select Case value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    If mvarSTValidations Then
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRDeleteTemplate.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select
            ' Reached for accepted values, and for any value when validation is off.
            mvarXMLElement.SetAttribute("KeyCase", value)
        End Set
    End Property
    Public Property aType() As Object
        Get
            Call InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Type", value)
        End Set
    End Property
    Public Property aSubtype() As Object
        Get
            Call InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Subtype", value)
        End Set
    End Property
    Public Property ahref() As Object
        Get
            Call InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("href", value)
        End Set
    End Property


    ''' <summary>
    ''' The getter creates an empty wrapper on first read, so merely reading it makes an Instance
    ''' element appear on the next xmlNode read. Assigning Nothing removes that child from the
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
        Set(ByVal value As xEMRInstance)
            Call InitElement()
            mvareInstance = value
        End Set
    End Property


    ''' <summary>
    ''' Same lazy creation as eInstance. A read alone is enough to add a RunMode element to the
    ''' generated XML.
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
    ''' Lazily creates the ErrorStatus wrapper. Assigning Nothing drops the ErrorStatus element from
    ''' the next generated output.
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
    ''' Lazily creates the ErrorMessage wrapper. As with the other children, the getter and the
    ''' setter both call InitElement so the root exists.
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


End Class
