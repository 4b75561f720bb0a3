' Wraps one XML element, named AddDocumentType with the EMR prefix in the class namespace, inside
' a private XmlDocument. Callers read and write its attributes and four optional child parts:
' Instance, RunMode, ErrorStatus and ErrorMessage. Attribute properties write straight onto the
' element. The child parts live only in wrapper fields until xmlNode is read, and that read
' rebuilds the element's children from them. LoadXMLNode works the other way: it imports a node as
' the new root, and LoadNodes hands each matching child to a wrapper. Every public accessor first
' calls InitElement, so the root exists before any attribute or part is touched.
Option Strict Off
Option Explicit On

Imports System.Xml

Public Class xEMRAddDocumentType
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	''' <summary>
	''' Root element of the wrapped document. It stays Nothing until InitElement creates it or
	''' LoadNodes points it at the loaded document element, and the attribute properties act on it
	''' directly.
	''' </summary>
	Private mvarXMLElement As XmlElement
	''' <summary>
	''' Private document that owns the root and every node built for it. Nodes taken from other
	''' documents are imported before they are attached here.
	''' </summary>
	Private mvarXMLDOM As XmlDocument
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer

	'local variable(s) to hold property value(s)
	Private mvareInstance As xEMRInstance
	''' <summary>
	''' Each part field that holds a wrapper becomes one child element on the next xmlNode read.
	''' Nothing means that part is left out of the output.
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
	''' Builds the root only when none exists. With the prefix set in New, the qualified name is
	''' "EMR" &amp; ":" &amp; "AddDocumentType", giving EMR:AddDocumentType in the class namespace;
	''' an empty prefix gives the bare AddDocumentType. The element is appended as the document
	''' element, and a document may hold only one, so this must not run while another root is
	''' present.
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
    ''' Each read regenerates the children from the current wrappers and then returns the live root
    ''' rather than a copy. Later changes to a wrapper show up only after another read, while edits
    ''' made to the returned element change this object's state directly.
    ''' </summary>
    Public ReadOnly Property xmlNode() As XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Replaces the current root with a deep import of objXMLNode, then rebinds the root field and
    ''' the part wrappers through LoadNodes. Any exception inside the Try is swallowed and reported
    ''' as False. Passing Nothing empties the document, so LoadNodes has no root to search and the
    ''' result is False; the next accessor then builds a fresh empty root through InitElement.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Try
            With mvarXMLDOM
                ' The old root has to go first, because the document accepts only one document
                ' element.
                If Not (.DocumentElement Is Nothing) Then _
                .RemoveChild(.DocumentElement)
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
    ''' Fixes the prefix, the namespace and the schema name. The root itself is not built here but
    ''' on first use, through InitElement.
    ''' </summary>
    Public Sub New()
        Call InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "AddDocumentType"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument
    End Sub

    ''' <summary>
    ''' Rebuilds the root's children in a fixed order: Instance, RunMode, ErrorStatus, ErrorMessage.
    ''' Each part becomes a new element carrying copies of the attributes and children of that
    ''' wrapper's own xmlNode. The wrapper's root element is not inserted itself, only its contents
    ''' under a new element.
    ''' </summary>
    Private Sub GenerateXML()
        InitElement()
        Dim oAllNodes As XmlNodeList
        ' Only element children are cleared. Attributes set through the a-properties survive each
        ' regeneration.
        oAllNodes = mvarXMLElement.SelectNodes("./*")
        Dim oRemNode As XmlNode
        For Each oRemNode In oAllNodes
            mvarXMLElement.RemoveChild(oRemNode)
        Next
        oAllNodes = Nothing
        Dim oNode As XmlNode
        Dim oCloneNode As XmlNode
        Dim oAttr As XmlAttribute
        If Not (mvareInstance Is Nothing) Then
            ' The element name always uses the EMR prefix, whatever prefix the wrapper has, while
            ' the namespace URI comes from the wrapper's ClsNamespace.
            oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
            For Each oAttr In mvareInstance.xmlNode.Attributes
                oNode.Attributes.SetNamedItem(oAttr.Clone)
            Next
            For Each oCloneNode In mvareInstance.xmlNode.ChildNodes
                ' CloneNode followed by ImportNode gives a node owned by this document, so the
                ' copy no longer tracks later edits to the wrapper.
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
    ''' Only the first matching element of each name is read. A part absent from the loaded XML
    ''' drops any wrapper set earlier, so that part is not emitted again on the next xmlNode
    ''' read. Existing wrappers are reused, not replaced.
    ''' </summary>
    Private Sub LoadNodes()

        ' From here the root field is the imported element, so the attribute properties return the
        ' loaded values. Each lookup below passes NSManager to resolve the EMR prefix.
        mvarXMLElement = mvarXMLDOM.DocumentElement
        Dim oNode As XmlNode
        Dim oAllNodes As XmlNodeList
        With mvarXMLElement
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
    ''' Reading returns the attribute text, or an empty string when the attribute is absent. Writing
    ''' goes straight onto the root, so the value appears in xmlNode without a rebuild. The other
    ''' a-properties follow the same pattern.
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
            ' The value is checked against the four allowed words. An unknown value raises an
            ' error only when mvarSTValidations is true; otherwise it is still written. For
            ' example, setting "Snake" with validations off stores KeyCase="Snake".
            Select Case value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    If mvarSTValidations Then
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRAddDocumentType.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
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
    ''' The getter creates an empty wrapper on first read, so merely reading eInstance makes an
    ''' empty Instance element appear on the next xmlNode read. The setter stores the reference as
    ''' given, and assigning Nothing drops the part from the output.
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
    ''' Same lazy creation as eInstance: a first read adds an empty RunMode part, and setting
    ''' Nothing removes it.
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
    ''' Reading creates and keeps an ErrorStatus wrapper, so the element is emitted from then on
    ''' unless Nothing is assigned.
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
    ''' A first read creates an ErrorMessage wrapper that GenerateXML will emit. The setter replaces
    ''' the reference without touching the XML until the next xmlNode read.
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
