' Wraps one GetProcedures response element in a private XmlDocument and mirrors its seven optional
' child elements as child objects, each holding its own XML. LoadXMLNode imports a node as the
' document root, and LoadNodes hands each recognised child element to the matching child object.
' Reading xmlNode works the other way: GenerateXML clears the root's child elements and rebuilds
' them from whichever child objects are set, so edits made through child objects show only after
' that read. Attributes live directly on the root element, and every accessor first calls
' InitElement so a root exists even when nothing was loaded.
Option Strict Off
Option Explicit On

Imports System.Linq
Imports System.Xml

Public Class xEMRGetProcedures

    Dim mvarNamespacePrefix As String
    Dim mvarNamespace As String
    ''' <summary>
    ''' Exposed through ClsNamespace; GenerateXML reads the same property on each child object to
    ''' place that child's wrapper element in the child's namespace.
    ''' </summary>
    Dim mvarClsNamespace As String
    Dim mvarClsSchemaName As String
    ''' <summary>
    ''' Root element of mvarXMLDOM; Nothing until InitElement creates it or LoadNodes takes the
    ''' loaded document element.
    ''' </summary>
    Dim mvarXMLElement As System.Xml.XmlElement
    ''' <summary>
    ''' Private document that owns the root; a passed-in node and child objects' nodes are imported
    ''' into it before being attached.
    ''' </summary>
    Dim mvarXMLDOM As System.Xml.XmlDocument
    Dim mvarIsEmpty As Boolean

    Dim iStatus As Integer
    ''' <summary>
    ''' One object per optional child element; Nothing means the element is left out of generated
    ''' XML. LoadNodes fills or clears these, and the e-properties create them on first read.
    ''' </summary>
    Dim mvareProcedures As xEMRProcedures
    Dim mvareProceduresNamespace As xEMRProceduresNamespace
    Dim mvareInstance As xEMRInstance
    Dim mvareRunMode As xEMRRunMode
    Dim mvareErrorStatus As xEMRErrorStatus
    Dim mvareErrorMessage As xEMRErrorMessage
    Dim mvareQuery As xEMRQuery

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
    ''' Creates the root lazily, so a new object has no element until a property or xmlNode needs
    ''' one; with the values from New this gives EMR:GetProcedures in the class namespace, appended
    ''' as the document's root.
    ''' </summary>
    Private Sub InitElement()

        If (mvarXMLElement Is Nothing) Then

            If (mvarNamespacePrefix = "") Then
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If

            mvarXMLDOM.AppendChild(mvarXMLElement)

        End If

    End Sub

    ''' <summary>
    ''' Returns the live root after rebuilding its children, not a copy; child elements a caller
    ''' adds to it are discarded by the next read.
    ''' </summary>
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement

        Get

            GenerateXML()

            xmlNode = mvarXMLElement

        End Get

    End Property

    ''' <summary>
    ''' Replaces this object's content with a deep copy of objXMLNode. The old root is removed first
    ''' because an XmlDocument takes only one document element and AppendChild would throw. Any
    ''' exception, including one while reading children, is turned into a False result instead of
    ''' propagating.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean

        Try

            With mvarXMLDOM
                If (Not .DocumentElement Is Nothing) Then
                    .RemoveChild(.DocumentElement)
                End If
                ' With Nothing the document has no root, LoadNodes throws on the missing element
                ' and the result is False; mvarXMLElement is then Nothing, so the next InitElement
                ' builds a fresh empty root while the old child objects stay as they were.
                If (Not objXMLNode Is Nothing) Then
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If
                LoadNodes()
            End With

            LoadXMLNode = True

        Catch ex As Exception

            LoadXMLNode = False

        End Try

    End Function

    ''' <summary>
    ''' Sets the naming InitElement uses but creates no element yet.
    ''' </summary>
    Public Sub New()

        'Initialize DOM
        InitDOM()

        Me.mvarNamespacePrefix = "EMR"
        Me.mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        Me.mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        Me.mvarClsSchemaName = "GetProcedures"

    End Sub

    Private Sub InitDOM()

        mvarXMLDOM = New System.Xml.XmlDocument

    End Sub

    ''' <summary>
    ''' Only element children are removed, so attributes set through the a-properties survive each
    ''' rebuild. Each set child object gets a new wrapper element named here in that child's
    ''' ClsNamespace, receiving the child's attributes and deep-imported children; the child's own
    ''' root element is not copied, so its name does not affect the output. Output order follows the
    ''' blocks below, not the order of a loaded document.
    ''' </summary>
    Private Sub GenerateXML()

        'FIX 062511 - Initialize last XML element in case object was created through NEW
        InitElement()

        'Remove existing children from XML
        Dim xmlChildren As System.Xml.XmlNodeList = mvarXMLElement.SelectNodes("./*")
        For Each xmlChildNode As System.Xml.XmlNode In xmlChildren
            mvarXMLElement.RemoveChild(xmlChildNode)
        Next
        xmlChildren = Nothing

        'Generate and append XML for child objects
        Dim xmlChildEl As System.Xml.XmlNode
        Dim xmlChildElNode As System.Xml.XmlNode
        Dim xmlAttr As System.Xml.XmlAttribute

        ' Reading mvareProcedures.xmlNode runs that object's own GenerateXML, so nested objects
        ' are regenerated recursively; it happens twice here, once for attributes and once for
        ' children.
        If (Not mvareProcedures Is Nothing) Then
            xmlChildEl = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Procedures", mvareProcedures.ClsNamespace))
            For Each xmlAttr In mvareProcedures.xmlNode.Attributes
                xmlChildEl.Attributes.SetNamedItem(xmlAttr.Clone)
            Next
            For Each xmlChildElNode In mvareProcedures.xmlNode.ChildNodes
                ' Cloning and importing leaves the child object's document untouched, so later
                ' edits to the child reach this copy only on the next xmlNode read.
                xmlChildEl.AppendChild(mvarXMLDOM.ImportNode(xmlChildElNode.CloneNode(True), True))
            Next
            xmlChildEl = Nothing
        End If
        If (Not mvareProceduresNamespace Is Nothing) Then
            xmlChildEl = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ProceduresNamespace", mvareProceduresNamespace.ClsNamespace))
            For Each xmlAttr In mvareProceduresNamespace.xmlNode.Attributes
                xmlChildEl.Attributes.SetNamedItem(xmlAttr.Clone)
            Next
            For Each xmlChildElNode In mvareProceduresNamespace.xmlNode.ChildNodes
                xmlChildEl.AppendChild(mvarXMLDOM.ImportNode(xmlChildElNode.CloneNode(True), True))
            Next
            xmlChildEl = Nothing
        End If
        If (Not mvareInstance Is Nothing) Then
            xmlChildEl = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
            For Each xmlAttr In mvareInstance.xmlNode.Attributes
                xmlChildEl.Attributes.SetNamedItem(xmlAttr.Clone)
            Next
            For Each xmlChildElNode In mvareInstance.xmlNode.ChildNodes
                xmlChildEl.AppendChild(mvarXMLDOM.ImportNode(xmlChildElNode.CloneNode(True), True))
            Next
            xmlChildEl = Nothing
        End If
        If (Not mvareRunMode Is Nothing) Then
            xmlChildEl = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
            For Each xmlAttr In mvareRunMode.xmlNode.Attributes
                xmlChildEl.Attributes.SetNamedItem(xmlAttr.Clone)
            Next
            For Each xmlChildElNode In mvareRunMode.xmlNode.ChildNodes
                xmlChildEl.AppendChild(mvarXMLDOM.ImportNode(xmlChildElNode.CloneNode(True), True))
            Next
            xmlChildEl = Nothing
        End If
        If (Not mvareErrorStatus Is Nothing) Then
            xmlChildEl = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
            For Each xmlAttr In mvareErrorStatus.xmlNode.Attributes
                xmlChildEl.Attributes.SetNamedItem(xmlAttr.Clone)
            Next
            For Each xmlChildElNode In mvareErrorStatus.xmlNode.ChildNodes
                xmlChildEl.AppendChild(mvarXMLDOM.ImportNode(xmlChildElNode.CloneNode(True), True))
            Next
            xmlChildEl = Nothing
        End If
        If (Not mvareErrorMessage Is Nothing) Then
            xmlChildEl = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
            For Each xmlAttr In mvareErrorMessage.xmlNode.Attributes
                xmlChildEl.Attributes.SetNamedItem(xmlAttr.Clone)
            Next
            For Each xmlChildElNode In mvareErrorMessage.xmlNode.ChildNodes
                xmlChildEl.AppendChild(mvarXMLDOM.ImportNode(xmlChildElNode.CloneNode(True), True))
            Next
            xmlChildEl = Nothing
        End If
        ' The wrapper is EMR:Query in the namespace xEMRQuery reports through ClsNamespace, which
        ' is the same URI this class uses for its own root.
        If (Not mvareQuery Is Nothing) Then
            xmlChildEl = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Query", mvareQuery.ClsNamespace))
            For Each xmlAttr In mvareQuery.xmlNode.Attributes
                xmlChildEl.Attributes.SetNamedItem(xmlAttr.Clone)
            Next
            For Each xmlChildElNode In mvareQuery.xmlNode.ChildNodes
                xmlChildEl.AppendChild(mvarXMLDOM.ImportNode(xmlChildElNode.CloneNode(True), True))
            Next
            xmlChildEl = Nothing
        End If

        'Release object refs
        xmlChildElNode = Nothing
        xmlAttr = Nothing

    End Sub

    ''' <summary>
    ''' Reads child elements from the loaded root into the child objects. Existing child objects are
    ''' reused and reloaded. An element absent from the XML drops its object, so no content from an
    ''' earlier load or edit remains.
    ''' </summary>
    Private Sub LoadNodes()

        ' The imported root replaces any element InitElement made earlier.
        mvarXMLElement = mvarXMLDOM.DocumentElement

        Dim xmlParentEl As System.Xml.XmlElement
        Dim xmlNode As System.Xml.XmlNode
        Dim xmlNodeList As System.Xml.XmlNodeList
        Dim bIsEmpty As Boolean
        xmlParentEl = mvarXMLElement

        ' The EMR prefix must resolve through NSManager to the loaded elements' namespace, or the
        ' child is not found and its object is dropped; SelectSingleNode takes only the first
        ' match, so a repeated element is ignored.
        xmlNode = xmlParentEl.SelectSingleNode("EMR:Procedures", NSManager)
        If (Not xmlNode Is Nothing) Then
            If (mvareProcedures Is Nothing) Then
                mvareProcedures = New xEMRProcedures()
            End If
            ' A caller still holding the object from an earlier eProcedures read sees the reloaded
            ' content; the Boolean result is ignored, so a failing child load does not fail this
            ' one.
            mvareProcedures.LoadXMLNode(xmlNode)
            xmlNode = Nothing
        Else
            ' A reference a caller got earlier from eProcedures stays alive but no longer affects
            ' generated XML.
            mvareProcedures = Nothing
        End If
        xmlNode = xmlParentEl.SelectSingleNode("EMR:ProceduresNamespace", NSManager)
        If (Not xmlNode Is Nothing) Then
            If (mvareProceduresNamespace Is Nothing) Then
                mvareProceduresNamespace = New xEMRProceduresNamespace()
            End If
            mvareProceduresNamespace.LoadXMLNode(xmlNode)
            xmlNode = Nothing
        Else
            mvareProceduresNamespace = Nothing
        End If
        xmlNode = xmlParentEl.SelectSingleNode("EMR:Instance", NSManager)
        If (Not xmlNode Is Nothing) Then
            If (mvareInstance Is Nothing) Then
                mvareInstance = New xEMRInstance()
            End If
            mvareInstance.LoadXMLNode(xmlNode)
            xmlNode = Nothing
        Else
            mvareInstance = Nothing
        End If
        xmlNode = xmlParentEl.SelectSingleNode("EMR:RunMode", NSManager)
        If (Not xmlNode Is Nothing) Then
            If (mvareRunMode Is Nothing) Then
                mvareRunMode = New xEMRRunMode()
            End If
            mvareRunMode.LoadXMLNode(xmlNode)
            xmlNode = Nothing
        Else
            mvareRunMode = Nothing
        End If
        xmlNode = xmlParentEl.SelectSingleNode("EMR:ErrorStatus", NSManager)
        If (Not xmlNode Is Nothing) Then
            If (mvareErrorStatus Is Nothing) Then
                mvareErrorStatus = New xEMRErrorStatus()
            End If
            mvareErrorStatus.LoadXMLNode(xmlNode)
            xmlNode = Nothing
        Else
            mvareErrorStatus = Nothing
        End If
        xmlNode = xmlParentEl.SelectSingleNode("EMR:ErrorMessage", NSManager)
        If (Not xmlNode Is Nothing) Then
            If (mvareErrorMessage Is Nothing) Then
                mvareErrorMessage = New xEMRErrorMessage()
            End If
            mvareErrorMessage.LoadXMLNode(xmlNode)
            xmlNode = Nothing
        Else
            mvareErrorMessage = Nothing
        End If
        ' xEMRQuery.LoadXMLNode imports the node into its own document, so this document and the
        ' child object hold separate copies.
        xmlNode = xmlParentEl.SelectSingleNode("EMR:Query", NSManager)
        If (Not xmlNode Is Nothing) Then
            If (mvareQuery Is Nothing) Then
                mvareQuery = New xEMRQuery()
            End If
            mvareQuery.LoadXMLNode(xmlNode)
            xmlNode = Nothing
        Else
            mvareQuery = Nothing
        End If


        'Release object references
        xmlParentEl = Nothing
        xmlNodeList = Nothing
        xmlNode = Nothing

    End Sub

    ''' <summary>
    ''' GetAttribute returns an empty string, not Nothing, when the attribute is missing.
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
            InitElement()
            ' Only Title, Lower, Upper and Mixed pass. Any other value raises only when
            ' mvarSTValidations is set and is otherwise stored as given; for example Sentence
            ' raises vbObjectError + INVALIDENUMVALUE under validation and is written unchanged
            ' without it. Values arriving through LoadXMLNode are not checked.
            Select Case Value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    If mvarSTValidations Then
                        ' Err.Raise throws, so SetAttribute below is skipped and the old value
                        ' stays.
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGetProcedures.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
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
    ''' Reading creates an empty child when none exists, so eProcedures.aID can be set without a
    ''' null check; even a plain read therefore makes an empty Procedures element appear in the next
    ''' xmlNode output.
    ''' </summary>
    Public Property eProcedures() As xEMRProcedures

        Get

            InitElement()

            If (mvareProcedures Is Nothing) Then
                mvareProcedures = New xEMRProcedures()
            End If

            eProcedures = mvareProcedures

        End Get

        Set(ByVal Value As xEMRProcedures)

            ' The reference is stored without copying; Nothing removes the element from later
            ' output, and edits to the passed object appear whenever xmlNode is read.
            InitElement()
            mvareProcedures = Value

        End Set

    End Property

    Public Property eProceduresNamespace() As xEMRProceduresNamespace

        Get

            InitElement()

            If (mvareProceduresNamespace Is Nothing) Then
                mvareProceduresNamespace = New xEMRProceduresNamespace()
            End If

            eProceduresNamespace = mvareProceduresNamespace

        End Get

        Set(ByVal Value As xEMRProceduresNamespace)

            InitElement()
            mvareProceduresNamespace = Value

        End Set

    End Property

    Public Property eInstance() As xEMRInstance

        Get

            InitElement()

            If (mvareInstance Is Nothing) Then
                mvareInstance = New xEMRInstance()
            End If

            eInstance = mvareInstance

        End Get

        Set(ByVal Value As xEMRInstance)

            InitElement()
            mvareInstance = Value

        End Set

    End Property

    Public Property eRunMode() As xEMRRunMode

        Get

            InitElement()

            If (mvareRunMode Is Nothing) Then
                mvareRunMode = New xEMRRunMode()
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

            If (mvareErrorStatus Is Nothing) Then
                mvareErrorStatus = New xEMRErrorStatus()
            End If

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

            If (mvareErrorMessage Is Nothing) Then
                mvareErrorMessage = New xEMRErrorMessage()
            End If

            eErrorMessage = mvareErrorMessage

        End Get

        Set(ByVal Value As xEMRErrorMessage)

            InitElement()
            mvareErrorMessage = Value

        End Set

    End Property

    ''' <summary>
    ''' Same lazy creation as eProcedures; a new xEMRQuery has no Request or Response until one of
    ''' its own e-properties is read.
    ''' </summary>
    Public Property eQuery() As xEMRQuery

        Get

            InitElement()

            If (mvareQuery Is Nothing) Then
                mvareQuery = New xEMRQuery()
            End If

            eQuery = mvareQuery

        End Get

        Set(ByVal Value As xEMRQuery)

            InitElement()
            mvareQuery = Value

        End Set

    End Property

End Class
