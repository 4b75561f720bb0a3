' Wraps a GetUsersRoles XML element in a private XmlDocument and maps it to seven optional part
' objects (users roles, users roles namespace, instance, run mode, error status, error message,
' query) plus eight attributes on the element itself. Reading goes through LoadXMLNode, which
' imports a node as the document element, then LoadNodes, which fills or clears each part from its
' EMR child. Writing goes through the xmlNode property, which calls GenerateXML to rebuild the
' element's children from whichever parts are set. The attribute properties act directly on the
' element and are not touched by that rebuild, and each attribute and part property calls
' InitElement first so the element exists before use.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports VB = Microsoft.VisualBasic
Public Class xEMRGetUsersRoles
    ''' <summary>
    ''' Prefix placed before the schema name when the root element is created; the child elements
    ''' written by GenerateXML use a fixed EMR prefix instead of this field.
    ''' </summary>
    Private mvarNamespacePrefix As String

    Private mvarNamespace As String
    ''' <summary>
    ''' Namespace URI given to the root element and exposed through ClsNamespace.
    ''' </summary>
    Private mvarClsNamespace As String
    ''' <summary>
    ''' Local name of the root element, joined with the prefix as EMR:GetUsersRoles by InitElement.
    ''' </summary>
    Private mvarClsSchemaName As String

    ''' <summary>
    ''' Root element that the attribute properties read and write and that GenerateXML fills; it
    ''' stays Nothing until InitElement or LoadNodes assigns it.
    ''' </summary>
    Private mvarXMLElement As XmlElement
    ''' <summary>
    ''' Owning document for the root element and for every node this class creates; nodes from other
    ''' documents are imported before being appended.
    ''' </summary>
    Private mvarXMLDOM As XmlDocument
    'local variable(s) to hold property value(s)
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer
    ''' <summary>
    ''' Part objects; a field left as Nothing means the matching child element is omitted when XML
    ''' is generated.
    ''' </summary>
    Private mvareUsersRoles As xEMRUsersRoles
    Private mvareUsersRolesNamespace As xEMRUsersRolesNamespace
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
    ''' Creates the root element once, on first need, and makes it the document element. Later calls
    ''' do nothing, so values already set through the attribute properties persist. An empty prefix
    ''' would give an unprefixed element in the same namespace.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    ''' <summary>
    ''' Each read rebuilds the child elements from the current parts, so changes made to parts since
    ''' the last read show up, and the same element object is returned until a load replaces it.
    ''' </summary>
    Public ReadOnly Property xmlNode() As XmlElement
        Get
            '       Generates XML from the object structure.

            GenerateXML()

            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Replaces the document content with a deep copy of the given node and reloads the parts from
    ''' it. Any exception raised during the load is swallowed and reported as False. Passing Nothing
    ''' leaves the document without a root, so LoadNodes fails on the empty element and the result
    ''' is False.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Try
            With mvarXMLDOM
                '           Clear existing XMLDOM Document
                If Not .DocumentElement Is Nothing Then
                    ' An XmlDocument accepts only one document element, so the old root has to go
                    ' before the imported node can be appended.
                    .RemoveChild(.DocumentElement)
                End If

                '           Append argument node as document element
                If Not objXMLNode Is Nothing Then .AppendChild(.ImportNode(objXMLNode, True))

                '           Load object from XML.
                LoadNodes()
            End With

            LoadXMLNode = True
        Catch objException As System.Exception

            LoadXMLNode = False

        End Try
    End Function

    ''' <summary>
    ''' The DOM is created first, but the root element is not built here; it appears on the first
    ''' InitElement call, after these names are set.
    ''' </summary>
    Public Sub New()

        Call InitDOM()

        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"


        mvarClsSchemaName = "GetUsersRoles"

    End Sub

    Private Sub InitDOM()

        '   Create a new XMLDOMDocument.

        mvarXMLDOM = New XmlDocument

    End Sub

    ''' <summary>
    ''' Rebuilds the root's child elements in a fixed order: UsersRoles, UsersRolesNamespace,
    ''' Instance, RunMode, ErrorStatus, ErrorMessage, Query. Each part that is set contributes one
    ''' EMR-prefixed element in that part's own namespace, carrying copies of the attributes and
    ''' child nodes of the part's xmlNode. Attributes on the root itself are not removed here, so
    ''' values set through aID and the other attribute properties survive every rebuild.
    ''' </summary>
    Private Sub GenerateXML()

        Dim objNode As XmlNode
        Dim objChildNode As XmlNode
        Dim objNodeList As XmlNodeList
        Dim objAttribute As XmlAttribute
        Dim objNewNode As XmlNode

        Call InitElement()

        '   Clear all xml attributes and child elements.

        objNodeList = mvarXMLElement.SelectNodes("./*")
        For Each objNode In objNodeList
            mvarXMLElement.RemoveChild(objNode)
        Next objNode
        objNodeList = Nothing


        If Not mvareUsersRoles Is Nothing Then
            ' The wrapper element is created in this document with the part's ClsNamespace; only
            ' copies are attached, so the part's own tree is left unchanged.
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:UsersRoles", mvareUsersRoles.ClsNamespace))
            '           Apply the attributes from UsersRoles
            For Each objAttribute In mvareUsersRoles.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            '           Import and append any child nodes with all of the children.
            For Each objChildNode In mvareUsersRoles.xmlNode.ChildNodes
                ' CloneNode(True) followed by ImportNode deep-copies each child into this
                ' document, so later edits to the part do not alter this output until the next
                ' rebuild.
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If

        If Not mvareUsersRolesNamespace Is Nothing Then
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:UsersRolesNamespace", mvareUsersRolesNamespace.ClsNamespace))
            '           Apply the attributes from UsersRolesNamespace
            For Each objAttribute In mvareUsersRolesNamespace.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            '           Import and append any child nodes with all of the children.
            For Each objChildNode In mvareUsersRolesNamespace.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If

        If Not mvareInstance Is Nothing Then
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
            '           Apply the attributes from Instance
            For Each objAttribute In mvareInstance.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            '           Import and append any child nodes with all of the children.
            For Each objChildNode In mvareInstance.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If

        If Not mvareRunMode Is Nothing Then
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
            '           Apply the attributes from RunMode
            For Each objAttribute In mvareRunMode.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            '           Import and append any child nodes with all of the children.
            For Each objChildNode In mvareRunMode.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If

        If Not mvareErrorStatus Is Nothing Then
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
            '           Apply the attributes from ErrorStatus
            For Each objAttribute In mvareErrorStatus.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            '           Import and append any child nodes with all of the children.
            For Each objChildNode In mvareErrorStatus.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If

        If Not mvareErrorMessage Is Nothing Then
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
            '           Apply the attributes from ErrorMessage
            For Each objAttribute In mvareErrorMessage.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            '           Import and append any child nodes with all of the children.
            For Each objChildNode In mvareErrorMessage.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If

        ' Query is written last, so it is always the final child element when present.
        If Not mvareQuery Is Nothing Then
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Query", mvareQuery.ClsNamespace))
            '           Apply the attributes from Query
            For Each objAttribute In mvareQuery.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            '           Import and append any child nodes with all of the children.
            For Each objChildNode In mvareQuery.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If
        objChildNode = Nothing
        objAttribute = Nothing
    End Sub

    ''' <summary>
    ''' Loads each part from the matching EMR child of the document element. A part already present
    ''' is reused and reloaded. A part whose element is missing is cleared.
    ''' </summary>
    Private Sub LoadNodes()

        Dim objNode As XmlNode
        Dim objNodeList As XmlNodeList
        Dim objElement As XmlElement
        ' Points the root at the imported element so that later attribute reads and GenerateXML
        ' work on the loaded content, not on an earlier element.
        mvarXMLElement = mvarXMLDOM.DocumentElement

        objElement = mvarXMLElement
        With objElement
            ' The EMR prefix is resolved through NSManager; SelectSingleNode takes only the first
            ' match, so a second EMR:UsersRoles element is ignored.
            objNode = .SelectSingleNode("EMR:UsersRoles", NSManager)
            If Not objNode Is Nothing Then
                If mvareUsersRoles Is Nothing Then
                    mvareUsersRoles = New xEMRUsersRoles
                End If
                Call mvareUsersRoles.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                ' Clearing the field makes a later xmlNode read omit this element, while a caller
                ' still holding the old object keeps its copy.
                mvareUsersRoles = Nothing
            End If

            objNode = .SelectSingleNode("EMR:UsersRolesNamespace", NSManager)
            If Not objNode Is Nothing Then
                If mvareUsersRolesNamespace Is Nothing Then
                    mvareUsersRolesNamespace = New xEMRUsersRolesNamespace
                End If
                Call mvareUsersRolesNamespace.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareUsersRolesNamespace = Nothing
            End If

            objNode = .SelectSingleNode("EMR:Instance", NSManager)
            If Not objNode Is Nothing Then
                If mvareInstance Is Nothing Then
                    mvareInstance = New xEMRInstance
                End If
                Call mvareInstance.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareInstance = Nothing
            End If

            objNode = .SelectSingleNode("EMR:RunMode", NSManager)
            If Not objNode Is Nothing Then
                If mvareRunMode Is Nothing Then
                    mvareRunMode = New xEMRRunMode
                End If
                Call mvareRunMode.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareRunMode = Nothing
            End If

            objNode = .SelectSingleNode("EMR:ErrorStatus", NSManager)
            If Not objNode Is Nothing Then
                If mvareErrorStatus Is Nothing Then
                    mvareErrorStatus = New xEMRErrorStatus
                End If
                Call mvareErrorStatus.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareErrorStatus = Nothing
            End If

            objNode = .SelectSingleNode("EMR:ErrorMessage", NSManager)
            If Not objNode Is Nothing Then
                If mvareErrorMessage Is Nothing Then
                    mvareErrorMessage = New xEMRErrorMessage
                End If
                Call mvareErrorMessage.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareErrorMessage = Nothing
            End If

            ' With no EMR:Query child, for example in a reply that carries only error details, the
            ' field is cleared and no Query element is regenerated.
            objNode = .SelectSingleNode("EMR:Query", NSManager)
            If Not objNode Is Nothing Then
                If mvareQuery Is Nothing Then
                    mvareQuery = New xEMRQuery
                End If
                Call mvareQuery.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareQuery = Nothing
            End If

        End With

        objElement = Nothing

        objNodeList = Nothing
        objNode = Nothing

    End Sub

    ''' <summary>
    ''' Like the other attribute properties, it ensures the root exists, then reads or writes one
    ''' attribute directly on it. GetAttribute returns an empty string when the attribute is absent,
    ''' and under Option Strict Off the Object value is converted to a string for SetAttribute.
    ''' </summary>
    Public Property aID() As Object
        Get
            Call InitElement()

            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()

            mvarXMLElement.SetAttribute("ID", [Value])
        End Set
    End Property

    Public Property aClass() As Object
        Get
            Call InitElement()

            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()

            mvarXMLElement.SetAttribute("Class", [Value])
        End Set
    End Property

    Public Property aAlias() As Object
        Get
            Call InitElement()

            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()

            mvarXMLElement.SetAttribute("Alias", [Value])
        End Set
    End Property

    Public Property aKey() As Object
        Get
            Call InitElement()

            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()

            mvarXMLElement.SetAttribute("Key", [Value])
        End Set
    End Property

    Public Property aKeyCase() As Object
        Get
            Call InitElement()

            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()

            ' Only Title, Lower, Upper and Mixed match a case. Any other value, for example Camel,
            ' raises an error only when mvarSTValidations is true; otherwise it falls through and
            ' is stored as given.
            Select Case Value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If [mvarSTValidations] Then
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGetUsersRoles.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select

            ' Reached for every accepted value, and for a rejected one when no error was raised.
            mvarXMLElement.SetAttribute("KeyCase", [Value])
        End Set
    End Property

    Public Property aType() As Object
        Get
            Call InitElement()

            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()

            mvarXMLElement.SetAttribute("Type", [Value])
        End Set
    End Property

    Public Property aSubtype() As Object
        Get
            Call InitElement()

            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()

            mvarXMLElement.SetAttribute("Subtype", [Value])
        End Set
    End Property

    Public Property ahref() As Object
        Get
            Call InitElement()

            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()

            mvarXMLElement.SetAttribute("href", [Value])
        End Set
    End Property


    ''' <summary>
    ''' Reading creates an empty part when none is set, so merely reading this property makes the
    ''' next xmlNode read include an EMR:UsersRoles element. Assigning Nothing removes it from later
    ''' output.
    ''' </summary>
    Public Property eUsersRoles() As xEMRUsersRoles
        Get
            '    Load Property Value

            Call InitElement()

            If mvareUsersRoles Is Nothing Then
                mvareUsersRoles = New xEMRUsersRoles
            End If

            eUsersRoles = mvareUsersRoles
        End Get
        Set(ByVal Value As xEMRUsersRoles)

            Call InitElement()

            ' The caller's object is stored by reference, so later changes to it appear in the
            ' next generated XML.
            mvareUsersRoles = Value
        End Set
    End Property

    ''' <summary>
    ''' Same rule as eUsersRoles: a read creates an empty part, which then adds an
    ''' EMR:UsersRolesNamespace element on the next xmlNode read.
    ''' </summary>
    Public Property eUsersRolesNamespace() As xEMRUsersRolesNamespace
        Get
            '    Load Property Value

            Call InitElement()

            If mvareUsersRolesNamespace Is Nothing Then
                mvareUsersRolesNamespace = New xEMRUsersRolesNamespace
            End If

            eUsersRolesNamespace = mvareUsersRolesNamespace
        End Get
        Set(ByVal Value As xEMRUsersRolesNamespace)

            Call InitElement()

            mvareUsersRolesNamespace = Value
        End Set
    End Property

    ''' <summary>
    ''' Reading this on a fresh object adds an empty EMR:Instance element to the next generated XML.
    ''' </summary>
    Public Property eInstance() As xEMRInstance
        Get
            '    Load Property Value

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
    ''' A read creates an empty RunMode part when none exists; assigning Nothing drops EMR:RunMode
    ''' from later output.
    ''' </summary>
    Public Property eRunMode() As xEMRRunMode
        Get
            '    Load Property Value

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
    ''' Reading creates an empty part, so checking this property on a successful reply adds an
    ''' EMR:ErrorStatus element to the next xmlNode read.
    ''' </summary>
    Public Property eErrorStatus() As xEMRErrorStatus
        Get
            '    Load Property Value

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
    ''' Same read-creates-empty rule, applied to EMR:ErrorMessage.
    ''' </summary>
    Public Property eErrorMessage() As xEMRErrorMessage
        Get
            '    Load Property Value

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

    ''' <summary>
    ''' After reading eQuery, an EMR:Query element appears on the next xmlNode read even if nothing
    ''' in it was set.
    ''' </summary>
    Public Property eQuery() As xEMRQuery
        Get
            '    Load Property Value

            Call InitElement()

            If mvareQuery Is Nothing Then
                mvareQuery = New xEMRQuery
            End If

            eQuery = mvareQuery
        End Get
        Set(ByVal Value As xEMRQuery)

            Call InitElement()

            mvareQuery = Value
        End Set
    End Property

End Class
