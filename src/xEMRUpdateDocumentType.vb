' Holds an XML element, UpdateDocumentType with the EMR prefix in the class namespace, inside its
' own XmlDocument. It exposes that element's attributes and five optional child parts:
' DocumentTypeNew, Instance, RunMode, ErrorStatus and ErrorMessage. Attributes are written onto
' the element immediately. Child parts are kept as wrapper objects and turned into child elements
' only when xmlNode is read, which calls GenerateXML. LoadXMLNode reverses this: it imports a
' supplied node as the root and lets LoadNodes pass each found child to its wrapper. Accessors
' call InitElement first, so a root always exists before it is used.
Option Strict Off
Option Explicit On

Imports System.Xml

Public Class xEMRUpdateDocumentType
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	''' <summary>
	''' The live root. LoadNodes sets it to the imported document element, or InitElement creates it
	''' on first use. It is never replaced while a root exists.
	''' </summary>
	Private mvarXMLElement As XmlElement
	''' <summary>
	''' Document owning the root and every generated child. Anything from another document is
	''' imported before being appended.
	''' </summary>
	Private mvarXMLDOM As XmlDocument
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer

	'local variable(s) to hold property value(s)
	Private mvareDocumentTypeNew As xEMRDocumentTypeNew
	Private mvareInstance As xEMRInstance
	''' <summary>
	''' The part fields, from DocumentTypeNew through ErrorMessage, decide which children
	''' GenerateXML writes. A wrapper present means one element; Nothing means none.
	''' </summary>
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
	''' Runs its body only while no root is held. The name is the prefix, a colon and the schema
	''' name, so EMR and UpdateDocumentType give EMR:UpdateDocumentType. Without a prefix the plain
	''' schema name is used. Appending it makes it the document element, which the document allows
	''' only once.
	''' </summary>
	Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = CType(mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace), XmlElement)
            Else
                mvarXMLElement = CType(mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace), XmlElement)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    ''' <summary>
    ''' Not a plain read: every access rebuilds the children from the wrappers, then returns the
    ''' same root object that this instance keeps. Changes made through the result therefore alter
    ''' this instance.
    ''' </summary>
    Public ReadOnly Property xmlNode() As XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Swaps in a deep imported copy of objXMLNode as the root, then lets LoadNodes rebind the root
    ''' field and the wrappers. Errors thrown inside the Try come back as False. With Nothing, the
    ''' old root is removed and nothing replaces it, so LoadNodes cannot search and False is
    ''' returned. A later accessor creates a new empty root.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Try
            With mvarXMLDOM
                ' Removal must precede the append, since a second document element would be
                ' rejected.
                If Not (.DocumentElement Is Nothing) Then _
                .RemoveChild(.DocumentElement)
                ' The import copies the whole subtree into this document, and the caller keeps its
                ' node unchanged.
                If Not (objXMLNode Is Nothing) Then _
                .AppendChild(.ImportNode(objXMLNode, True))
                LoadNodes()
            End With
            LoadXMLNode = True
        Catch e As Exception
            LoadXMLNode = False
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Only sets the naming values. The element is created lazily by InitElement on the first
    ''' accessor call.
    ''' </summary>
    Public Sub New()
        Call InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "UpdateDocumentType"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument
    End Sub

    ''' <summary>
    ''' Writes the children in the order DocumentTypeNew, Instance, RunMode, ErrorStatus,
    ''' ErrorMessage, skipping any part held as Nothing. For each part, a fresh element is created,
    ''' given cloned attributes of the wrapper's xmlNode and imported copies of that node's
    ''' children.
    ''' </summary>
    Private Sub GenerateXML()
        InitElement()
        Dim oAllNodes As XmlNodeList
        oAllNodes = mvarXMLElement.SelectNodes("./*")
        Dim oRemNode As XmlNode
        For Each oRemNode In oAllNodes
            mvarXMLElement.RemoveChild(oRemNode)
        Next
        oAllNodes = Nothing
        Dim oNode As XmlNode
        Dim oCloneNode As XmlNode
        Dim oAttr As XmlAttribute
        If Not (mvareDocumentTypeNew Is Nothing) Then
            ' The child name is always EMR:DocumentTypeNew. The EMR prefix is fixed here, and only
            ' the namespace URI is taken from the wrapper.
            oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:DocumentTypeNew", mvareDocumentTypeNew.ClsNamespace))
            For Each oAttr In mvareDocumentTypeNew.xmlNode.Attributes
                oNode.Attributes.SetNamedItem(oAttr.Clone)
            Next
            For Each oCloneNode In mvareDocumentTypeNew.xmlNode.ChildNodes
                ' Importing a clone makes this document the owner, and the copy is detached from
                ' the wrapper's later state.
                oNode.AppendChild(mvarXMLDOM.ImportNode(oCloneNode.CloneNode(True), True))
            Next
            oNode = Nothing
        End If
        If Not (mvareInstance Is Nothing) Then
            oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
            For Each oAttr In mvareInstance.xmlNode.Attributes
                oNode.Attributes.SetNamedItem(oAttr.Clone)
            Next
            For Each oCloneNode In mvareInstance.xmlNode.ChildNodes
                oNode.AppendChild(mvarXMLDOM.ImportNode(oCloneNode.CloneNode(True), True))
            Next
            oNode = Nothing
        End If
        If Not (mvareRunMode Is Nothing) Then
            oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
            For Each oAttr In mvareRunMode.xmlNode.Attributes
                oNode.Attributes.SetNamedItem(oAttr.Clone)
            Next
            For Each oCloneNode In mvareRunMode.xmlNode.ChildNodes
                oNode.AppendChild(mvarXMLDOM.ImportNode(oCloneNode.CloneNode(True), True))
            Next
            oNode = Nothing
        End If
        If Not (mvareErrorStatus Is Nothing) Then
            oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
            For Each oAttr In mvareErrorStatus.xmlNode.Attributes
                oNode.Attributes.SetNamedItem(oAttr.Clone)
            Next
            For Each oCloneNode In mvareErrorStatus.xmlNode.ChildNodes
                oNode.AppendChild(mvarXMLDOM.ImportNode(oCloneNode.CloneNode(True), True))
            Next
            oNode = Nothing
        End If
        If Not (mvareErrorMessage Is Nothing) Then
            oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
            For Each oAttr In mvareErrorMessage.xmlNode.Attributes
                oNode.Attributes.SetNamedItem(oAttr.Clone)
            Next
            For Each oCloneNode In mvareErrorMessage.xmlNode.ChildNodes
                oNode.AppendChild(mvarXMLDOM.ImportNode(oCloneNode.CloneNode(True), True))
            Next
            oNode = Nothing
        End If
        oCloneNode = Nothing
        oAttr = Nothing
    End Sub

    ''' <summary>
    ''' Only the first element of each name is taken. Wrappers already present are reused and
    ''' reloaded. A part missing from the loaded XML drops whatever wrapper was set before, and it
    ''' is not written out again on the next xmlNode read.
    ''' </summary>
    Private Sub LoadNodes()

        ' Rebinds the root to the imported element. Attribute reads then reflect the loaded XML,
        ' and each child lookup uses NSManager to resolve the EMR prefix.
        mvarXMLElement = mvarXMLDOM.DocumentElement
        Dim oNode As XmlNode
        Dim oAllNodes As XmlNodeList
        With mvarXMLElement
            oNode = .SelectSingleNode("EMR:DocumentTypeNew", NSManager)
            If Not oNode Is Nothing Then
                If mvareDocumentTypeNew Is Nothing Then
                    mvareDocumentTypeNew = New xEMRDocumentTypeNew
                End If
                Call mvareDocumentTypeNew.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareDocumentTypeNew = Nothing
            End If

            oNode = .SelectSingleNode("EMR:Instance", NSManager)
            If Not oNode Is Nothing Then
                If mvareInstance Is Nothing Then
                    mvareInstance = New xEMRInstance
                End If
                Call mvareInstance.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareInstance = Nothing
            End If

            oNode = .SelectSingleNode("EMR:RunMode", NSManager)
            If Not oNode Is Nothing Then
                If mvareRunMode Is Nothing Then
                    mvareRunMode = New xEMRRunMode
                End If
                Call mvareRunMode.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareRunMode = Nothing
            End If

            oNode = .SelectSingleNode("EMR:ErrorStatus", NSManager)
            If Not oNode Is Nothing Then
                If mvareErrorStatus Is Nothing Then
                    mvareErrorStatus = New xEMRErrorStatus
                End If
                Call mvareErrorStatus.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareErrorStatus = Nothing
            End If

            oNode = .SelectSingleNode("EMR:ErrorMessage", NSManager)
            If Not oNode Is Nothing Then
                If mvareErrorMessage Is Nothing Then
                    mvareErrorMessage = New xEMRErrorMessage
                End If
                Call mvareErrorMessage.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareErrorMessage = Nothing
            End If
        End With
        oAllNodes = Nothing
        oNode = Nothing
    End Sub


    ''' <summary>
    ''' GetAttribute returns an empty string when ID is missing. Writing sets it on the root at
    ''' once, without waiting for xmlNode. The following a-properties behave alike.
    ''' </summary>
    Public Property aID() As Object
        Get
            Call InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(value As Object)
            Call InitElement()
            Call mvarXMLElement.SetAttribute("ID", value)
        End Set
    End Property


    Public Property aClass() As Object
        Get
            Call InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(value As Object)
            Call InitElement()
            Call mvarXMLElement.SetAttribute("Class", value)
        End Set
    End Property


    Public Property aAlias() As Object
        Get
            Call InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(value As Object)
            Call InitElement()
            Call mvarXMLElement.SetAttribute("Alias", value)
        End Set
    End Property


    Public Property aKey() As Object
        Get
            Call InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(value As Object)
            Call InitElement()
            Call mvarXMLElement.SetAttribute("Key", value)
        End Set
    End Property


    Public Property aKeyCase() As Object
        Get
            Call InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(value As Object)
            Call InitElement()
            ' Accepts Title, Lower, Upper or Mixed silently. Any other value raises an error only
            ' if mvarSTValidations is true, and its message names the root's local name,
            ' UpdateDocumentType. With validations off the value is stored anyway; for example,
            ' "Camel" is written as KeyCase="Camel".
            Select Case value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    If mvarSTValidations Then
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRUpdateDocumentType.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select
            Call mvarXMLElement.SetAttribute("KeyCase", value)
        End Set
    End Property

    Public Property aType() As Object
        Get
            Call InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(value As Object)
            Call InitElement()
            Call mvarXMLElement.SetAttribute("Type", value)
        End Set
    End Property


    Public Property aSubtype() As Object
        Get
            Call InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(value As Object)
            Call InitElement()
            Call mvarXMLElement.SetAttribute("Subtype", value)
        End Set
    End Property


    Public Property ahref() As Object
        Get
            Call InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(value As Object)
            Call InitElement()
            Call mvarXMLElement.SetAttribute("href", value)
        End Set
    End Property




    ''' <summary>
    ''' A first read creates an empty DocumentTypeNew wrapper, so the part is emitted from then on
    ''' even if nothing is filled in. Assigning Nothing removes it from the next generated output.
    ''' </summary>
    Public Property eDocumentTypeNew() As xEMRDocumentTypeNew
        Get
            InitElement()
            If mvareDocumentTypeNew Is Nothing Then
                mvareDocumentTypeNew = New xEMRDocumentTypeNew
            End If
            eDocumentTypeNew = mvareDocumentTypeNew
        End Get
        Set(value As xEMRDocumentTypeNew)
            InitElement()
            mvareDocumentTypeNew = value
        End Set
    End Property


    ''' <summary>
    ''' Same lazy pattern: reading creates the Instance wrapper if absent, and the setter keeps
    ''' whatever reference it is given, including Nothing.
    ''' </summary>
    Public Property eInstance() As xEMRInstance
        Get
            InitElement()
            If mvareInstance Is Nothing Then
                mvareInstance = New xEMRInstance
            End If
            eInstance = mvareInstance
        End Get
        Set(value As xEMRInstance)
            InitElement()
            mvareInstance = value
        End Set
    End Property


    ''' <summary>
    ''' Reading RunMode forces a wrapper into existence, which GenerateXML later turns into an
    ''' element. Setting it to Nothing suppresses that element.
    ''' </summary>
    Public Property eRunMode() As xEMRRunMode
        Get
            InitElement()
            If mvareRunMode Is Nothing Then
                mvareRunMode = New xEMRRunMode
            End If
            eRunMode = mvareRunMode
        End Get
        Set(value As xEMRRunMode)
            InitElement()
            mvareRunMode = value
        End Set
    End Property


    ''' <summary>
    ''' A getter call creates the ErrorStatus wrapper on demand. The setter only swaps the
    ''' reference, and the XML changes at the next xmlNode read.
    ''' </summary>
    Public Property eErrorStatus() As xEMRErrorStatus
        Get
            InitElement()
            If mvareErrorStatus Is Nothing Then
                mvareErrorStatus = New xEMRErrorStatus
            End If
            eErrorStatus = mvareErrorStatus
        End Get
        Set(value As xEMRErrorStatus)
            InitElement()
            mvareErrorStatus = value
        End Set
    End Property


    ''' <summary>
    ''' Creates the ErrorMessage wrapper on first read so callers can fill it in place. Setting
    ''' Nothing leaves the element out of the next rebuild.
    ''' </summary>
    Public Property eErrorMessage() As xEMRErrorMessage
        Get
            InitElement()
            If mvareErrorMessage Is Nothing Then
                mvareErrorMessage = New xEMRErrorMessage
            End If
            eErrorMessage = mvareErrorMessage
        End Get
        Set(value As xEMRErrorMessage)
            InitElement()
            mvareErrorMessage = value
        End Set
    End Property


End Class
