Option Strict Off
Option Explicit On


''' <summary>
''' Holds one response element in a private XmlDocument. Each result section lives in its own
''' object; the element's children are rebuilt from those objects on every read of xmlNode. The
''' element's attributes are stored on the element itself, so they persist across rebuilds.
''' </summary>
Partial Public Class xResponseEMR

    ''' <summary>
    ''' These naming values are fixed by New. InitElement reads the prefix, the class namespace and
    ''' the schema name when it first builds the root element.
    ''' </summary>
    Dim mvarNamespacePrefix As String
    Dim mvarNamespace As String
    ''' <summary>
    ''' InitElement passes this URI as the namespace in both of its branches. The root's namespace
    ''' is therefore the same whether or not a prefix is set. Only the root's qualified name changes
    ''' with the prefix.
    ''' </summary>
    Dim mvarClsNamespace As String
    ''' <summary>
    ''' This is the local part of the root's name. InitElement uses it alone when the prefix is
    ''' empty, and after the prefix and a colon otherwise. Section elements never use it, because
    ''' GenerateXML writes their names as literals.
    ''' </summary>
    Dim mvarClsSchemaName As String
    ''' <summary>
    ''' This is either Nothing or the document element of mvarXMLDOM. The attribute properties read
    ''' and write this element directly. GenerateXML removes only its child elements, so attributes
    ''' set here survive every rebuild.
    ''' </summary>
    Private mvarXMLElement As Xml.XmlElement

    ''' <summary>
    ''' This document owns the root and every node attached under it. A node from another document
    ''' has to be imported before it can be appended here.
    ''' </summary>
    Private mvarXMLDOM As xml.xmldocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer

    ''' <summary>
    ''' There is one field per optional result section. Nothing leaves the section out of the
    ''' generated XML. Any other value is written out, including an empty object created by a
    ''' getter. A new section needs a field, a block in GenerateXML, a lookup in LoadNodes and a
    ''' property; without the block it is never emitted, and without the lookup it is never loaded.
    ''' </summary>
    Private mvareAddProcedure As xEMRAddProcedure
    Private mvareUpdateProcedure As xEMRUpdateProcedure
    Private mvareDeleteProcedure As xEMRDeleteProcedure
    ''' <summary>
    ''' GetProcedure and GetProcedures are separate fields that produce two distinct elements,
    ''' EMR:GetProcedure and EMR:GetProcedures. Either one can be set, cleared or loaded without
    ''' affecting the other.
    ''' </summary>
    Private mvareGetProcedure As xEMRGetProcedure
    Private mvareGetProcedures As xEMRGetProcedures
    Private mvareAddDiagnosis As xEMRAddDiagnosis
    Private mvareUpdateDiagnosis As xEMRUpdateDiagnosis
    Private mvareDeleteDiagnosis As xEMRDeleteDiagnosis
    Private mvareGetDiagnosis As xEMRGetDiagnosis
    Private mvareGetDiagnoses As xEMRGetDiagnoses
    ''' <summary>
    ''' The three ProceduresToDiagnoses sections come as Add, Delete and Get, with no Update.
    ''' GenerateXML writes them after GetDiagnoses and before AddDocumentType, in this field order.
    ''' </summary>
    Private mvareAddProceduresToDiagnoses As xEMRAddProceduresToDiagnoses
    Private mvareDeleteProceduresToDiagnoses As xEMRDeleteProceduresToDiagnoses
    Private mvareGetProceduresToDiagnoses As xEMRGetProceduresToDiagnoses
    Private mvareAddDocumentType As xEMRAddDocumentType
    Private mvareUpdateDocumentType As xEMRUpdateDocumentType
    Private mvareDeleteDocumentType As xEMRDeleteDocumentType
    Private mvareGetDocumentType As xEMRGetDocumentType
    Private mvareGetDocumentTypes As xEMRGetDocumentTypes
    Private mvareAddTemplate As xEMRAddTemplate
    Private mvareUpdateTemplate As xEMRUpdateTemplate
    Private mvareDeleteTemplate As xEMRDeleteTemplate
    Private mvareGetTemplate As xEMRGetTemplate
    Private mvareGetTemplates As xEMRGetTemplates
    Private mvareAddClause As xEMRAddClause
    Private mvareUpdateClause As xEMRUpdateClause
    Private mvareDeleteClause As xEMRDeleteClause
    Private mvareGetClause As xEMRGetClause
    Private mvareGetClauses As xEMRGetClauses
    Private mvareAddPatient As xEMRAddPatient
    Private mvareUpdatePatient As xEMRUpdatePatient
    Private mvareDeletePatient As xEMRDeletePatient
    Private mvareGetPatient As xEMRGetPatient
    Private mvareGetPatients As xEMRGetPatients
    Private mvareAddGroup As xEMRAddGroup
    Private mvareUpdateGroup As xEMRUpdateGroup
    Private mvareDeleteGroup As xEMRDeleteGroup
    Private mvareGetGroup As xEMRGetGroup
    Private mvareGetGroups As xEMRGetGroups
    Private mvareAddDocument As xEMRAddDocument
    Private mvareUpdateDocument As xEMRUpdateDocument
    Private mvareDeleteDocument As xEMRDeleteDocument
    Private mvareGetDocument As xEMRGetDocument
    Private mvareGetDocuments As xEMRGetDocuments
    Private mvareAddUser As xEMRAddUser
    Private mvareUpdateUser As xEMRUpdateUser
    Private mvareDeleteUser As xEMRDeleteUser
    Private mvareGetUser As xEMRGetUser
    Private mvareGetUsers As xEMRGetUsers
    ''' <summary>
    ''' GetUsersRoles has no Add, Update or Delete counterpart. It sits between GetUsers and
    ''' GetReport in both GenerateXML and LoadNodes.
    ''' </summary>
    Private mvareGetUsersRoles As xEMRGetUsersRoles
    Private mvareGetReport As xEMRGetReport
    ''' <summary>
    ''' The three count sections are handled consecutively in this field order in both GenerateXML
    ''' and LoadNodes. They appear in the output directly before AddOtherDocument.
    ''' </summary>
    Private mvareGetDraftDocumentsCount As xEMRGetDraftDocumentsCount
    Private mvareGetTranscribedDocumentsCount As xEMRGetTranscribedDocumentsCount
    Private mvareGetPendingTranscribeDocumentsCount As xEMRGetPendingTranscribeDocumentsCount
    Private mvareAddOtherDocument As xEMRAddOtherDocument
    ''' <summary>
    ''' This is the last field, the last block GenerateXML writes and the last lookup LoadNodes
    ''' performs. Moving its block would change where the element lands in the output, but it would
    ''' not change how it loads.
    ''' </summary>
    Private mvareGetAddressDetails As xEMRGetAddressDetails

    ''' <summary>
    ''' This is the namespace URI the root element is created in. The constructor sets it and
    ''' nothing here changes it.
    ''' </summary>
    Public ReadOnly Property ClsNamespace() As String
        Get
            ' Reading this never touches the XML. It reports the value New stored, which
            ' InitElement also used for the root.
            ClsNamespace = mvarClsNamespace
        End Get
    End Property
    ''' <summary>
    ''' This prefix forms the root's qualified name together with the schema name. The constructor
    ''' sets it.
    ''' </summary>
    Public ReadOnly Property NamespacePrefix() As String
        Get
            ' With the non-empty value New stores, InitElement takes its prefixed branch. An empty
            ' or Nothing value would make it create an unprefixed root in the same namespace
            ' instead.
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property
    ''' <summary>
    ''' Builds the root lazily, so a new wrapper has no element until an attribute, a section or
    ''' xmlNode is touched. Once the root exists, calling this again changes nothing.
    ''' </summary>
    Private Sub InitElement()
        ' After LoadXMLNode this field already points at the imported root, so the check skips
        ' creation. Attribute and section calls then work on the loaded element, whatever its name
        ' or namespace.
        If mvarXMLElement Is Nothing Then
            ' Under Option Strict Off this is a VB string comparison, in which Nothing equals the
            ' empty string. A prefix left as Nothing therefore also takes this unprefixed branch.
            If mvarNamespacePrefix = "" Then
                ' A name with no colon gives the element an empty prefix. When serialized, the
                ' element carries a default namespace declaration for mvarClsNamespace instead of
                ' a prefixed one.
                mvarXMLElement = mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                ' With the constructor's values the qualified name is "Response" & ":" & "EMR",
                ' giving Response:EMR in the class namespace.
                mvarXMLElement = mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            ' AppendChild makes the new element the document element. An XmlDocument allows only
            ' one document element, so LoadXMLNode removes the old root before importing another.
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    ''' <summary>
    ''' Every read clears and rebuilds all section children, then returns the live root rather than
    ''' a copy. Section changes made afterwards appear only after the next read. Child elements
    ''' added directly to the returned element are discarded by that next read, but its attributes
    ''' are kept.
    ''' </summary>
    Public ReadOnly Property xmlNode() As Xml.XmlElement
        Get
            ' GenerateXML runs on every read. Two reads in a row each remove and re-copy all
            ' section children, and the second produces the same tree as long as no section
            ' changed in between. An exception from GenerateXML is not caught here, so it reaches
            ' the caller.
            GenerateXML()
            ' The element belongs to mvarXMLDOM, so its OwnerDocument is this private document. A
            ' caller that wants it inside another document has to import it there. Moving it
            ' directly would detach it from this wrapper's document and from later rebuilds.
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Replaces the root with an imported copy of objXMLNode, then fills the section objects from
    ''' its children. Because the node is imported, the caller's document is not touched and later
    ''' edits here do not reach it. Any exception becomes a False result and the exception itself is
    ''' not kept.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As Xml.XmlNode) As Boolean
        ' Passing an XmlDocument itself rather than its element makes ImportNode throw. The
        ' handler turns that into False, but only after the old root has already been removed.
        Try
            ' Passing back the element this wrapper returned from xmlNode also works. RemoveChild
            ' detaches it, and ImportNode still makes a fresh copy even though the source node
            ' came from this same document.
            With mvarXMLDOM
                ' The old root has to go first, because appending a second document element
                ' throws.
                If (Not .DocumentElement Is Nothing) Then .RemoveChild(.DocumentElement)

                ' A deep import copies the whole subtree into this document. The imported element
                ' becomes the root whatever its name or namespace, and nothing checks it. When
                ' objXMLNode is Nothing the document stays empty: LoadNodes then finds no root,
                ' its first lookup throws and the call returns False. The next InitElement then
                ' builds a fresh root.
                If (Not objXMLNode Is Nothing) Then .AppendChild(.ImportNode(objXMLNode, True))
                ' This must follow the import, because LoadNodes reads the new document element.
                LoadNodes()
            End With
            ' True means the removal, the import and every lookup finished. The Boolean results of
            ' the sections' own LoadXMLNode calls are not checked, so one of them failing still
            ' leaves this at True.
            LoadXMLNode = True
        Catch e As Exception
            ' On failure the state is whatever had been reached. The old root may already be gone.
            ' If a lookup throws partway through, earlier sections are reloaded while later ones
            ' keep their previous objects. Example: with objXMLNode Nothing, the first lookup
            ' throws and every section keeps its old object. The next xmlNode read then writes
            ' those sections under a fresh root that has none of the old attributes.
            LoadXMLNode = False
        End Try
    End Function


    ''' <summary>
    ''' Sets up the empty document and the naming values only. The root element waits for
    ''' InitElement.
    ''' </summary>
    Public Sub New()
        ' This has to run first, because every later step creates nodes through mvarXMLDOM.
        InitDOM()
        ' Being non-empty, this sends InitElement down its prefixed branch. It has no link to the
        ' EMR prefix that GenerateXML puts on section elements and that LoadNodes resolves through
        ' NSManager.
        mvarNamespacePrefix = "Response"         'initialize namespace prefix here (e.g. soap)
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"       'initialize namespace uri here
        ' This URI becomes the root's namespace, and ClsNamespace returns it. LoadXMLNode does not
        ' compare a loaded root against it, so after a load the root may be in a different
        ' namespace than this value reports.
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/"         'initialize class namespace uri here
        ' EMR is the root's local name here, while the same text serves as the prefix on section
        ' elements. The two are unrelated: renaming the root would not change the section prefix,
        ' and the reverse holds too.
        mvarClsSchemaName = "EMR"       'initialize schema name here (e.g. Envelope)
    End Sub

    ''' <summary>
    ''' New calls this before it sets any naming value. Each wrapper gets its own document, so the
    ''' roots and section copies of two wrappers never share an owner document.
    ''' </summary>
    Private Sub InitDOM()
        ' The new document has no document element. Either InitElement's AppendChild or
        ' LoadXMLNode's import supplies one later.
        mvarXMLDOM = New xml.xmldocument
    End Sub

    ''' <summary>
    ''' Writes each non-Nothing section as a child of the root in the fixed order of the blocks
    ''' below, whatever order the sections were set in. When no section is set, the root keeps only
    ''' its attributes and any non-element children.
    ''' </summary>
    Private Sub GenerateXML()

        Dim xmlCurrentNodeList As Xml.XmlNodeList
        Dim xmlCurrentNode As Xml.XmlNode, xmlLoopNode As Xml.XmlNode
        Dim xmlAttribute As Xml.XmlAttribute
        ' This runs first so that a wrapper that was never loaded or touched still has a root to
        ' fill. Without it mvarXMLElement would be Nothing and the SelectNodes call below would
        ' throw.
        InitElement()

        xmlCurrentNodeList = mvarXMLElement.SelectNodes("./*")
        For Each xmlCurrentNode In xmlCurrentNodeList
            ' A caller that kept a child element from an earlier xmlNode read still holds it after
            ' this removal. It is detached from the root, however, and later rebuilds do not
            ' update it.
            mvarXMLElement.RemoveChild(xmlCurrentNode)
        Next
        xmlCurrentNodeList = Nothing

        ' Every block follows one pattern. A new element named EMR:<section>, in the section's
        ' ClsNamespace, receives copies of the attributes and children of the section's own
        ' xmlNode. The section's own element is never moved, so the section keeps its nodes and
        ' this root shares no node with it.
        If Not mvareAddProcedure Is Nothing Then
            ' The prefix written here is always EMR, whatever the section uses itself. Only the
            ' namespace URI comes from the section.
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:AddProcedure", mvareAddProcedure.ClsNamespace))
                For Each xmlAttribute In mvareAddProcedure.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareAddProcedure.xmlNode.ChildNodes
                    ' The deep copy is imported into mvarXMLDOM, so the appended nodes belong to
                    ' this document and the section's nodes in its own document stay where they
                    ' are.
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        ' Order example: when UpdateProcedure and AddProcedure are both set, AddProcedure is
        ' written first even if UpdateProcedure was assigned earlier, because this block runs
        ' second.
        If Not mvareUpdateProcedure Is Nothing Then
            ' The section's ClsNamespace decides the written element's namespace. If it differs
            ' from the URI NSManager maps EMR to, the element is still written, but LoadNodes will
            ' not find it when this output is loaded back. That section is then cleared.
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:UpdateProcedure", mvareUpdateProcedure.ClsNamespace))
                ' Each block reads the section's xmlNode property twice, once here for the
                ' attributes and once below for the children. Whatever that property does on a
                ' read therefore runs twice per block.
                For Each xmlAttribute In mvareUpdateProcedure.xmlNode.Attributes
                    ' SetNamedItem replaces an attribute of the same name rather than adding a
                    ' second one. The new element is freshly created, so in practice each source
                    ' attribute appears once.
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareUpdateProcedure.xmlNode.ChildNodes
                    ' ChildNodes includes text, comment and other non-element children as well as
                    ' elements, so mixed content is copied along with child elements.
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        ' A DeleteProcedure object created only by reading eDeleteProcedure still passes this
        ' test. It yields an EMR:DeleteProcedure element holding whatever that new object's
        ' xmlNode contains.
        If Not mvareDeleteProcedure Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:DeleteProcedure", mvareDeleteProcedure.ClsNamespace))
                For Each xmlAttribute In mvareDeleteProcedure.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareDeleteProcedure.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareGetProcedure Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:GetProcedure", mvareGetProcedure.ClsNamespace))
                For Each xmlAttribute In mvareGetProcedure.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareGetProcedure.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        ' This block writes GetProcedures separately from GetProcedure above. When both fields are
        ' set, both elements appear, with GetProcedure first.
        If Not mvareGetProcedures Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:GetProcedures", mvareGetProcedures.ClsNamespace))
                For Each xmlAttribute In mvareGetProcedures.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareGetProcedures.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        ' The diagnosis blocks follow the five procedure blocks. In the output, each procedure
        ' section therefore comes before each diagnosis section, whatever order they were set in.
        If Not mvareAddDiagnosis Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:AddDiagnosis", mvareAddDiagnosis.ClsNamespace))
                For Each xmlAttribute In mvareAddDiagnosis.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareAddDiagnosis.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareUpdateDiagnosis Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:UpdateDiagnosis", mvareUpdateDiagnosis.ClsNamespace))
                For Each xmlAttribute In mvareUpdateDiagnosis.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareUpdateDiagnosis.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareDeleteDiagnosis Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:DeleteDiagnosis", mvareDeleteDiagnosis.ClsNamespace))
                For Each xmlAttribute In mvareDeleteDiagnosis.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareDeleteDiagnosis.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareGetDiagnosis Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:GetDiagnosis", mvareGetDiagnosis.ClsNamespace))
                For Each xmlAttribute In mvareGetDiagnosis.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareGetDiagnosis.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        ' GetDiagnoses is the last of the diagnosis group. The three link sections that follow are
        ' copied independently of the procedure and diagnosis blocks above.
        If Not mvareGetDiagnoses Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:GetDiagnoses", mvareGetDiagnoses.ClsNamespace))
                For Each xmlAttribute In mvareGetDiagnoses.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareGetDiagnoses.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        ' Nothing here relates this section's contents to the procedure or diagnosis sections.
        ' Each block copies its own object alone, so a link section can be written with no
        ' procedure or diagnosis section present.
        If Not mvareAddProceduresToDiagnoses Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:AddProceduresToDiagnoses", mvareAddProceduresToDiagnoses.ClsNamespace))
                For Each xmlAttribute In mvareAddProceduresToDiagnoses.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareAddProceduresToDiagnoses.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareDeleteProceduresToDiagnoses Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:DeleteProceduresToDiagnoses", mvareDeleteProceduresToDiagnoses.ClsNamespace))
                For Each xmlAttribute In mvareDeleteProceduresToDiagnoses.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareDeleteProceduresToDiagnoses.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareGetProceduresToDiagnoses Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:GetProceduresToDiagnoses", mvareGetProceduresToDiagnoses.ClsNamespace))
                For Each xmlAttribute In mvareGetProceduresToDiagnoses.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareGetProceduresToDiagnoses.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        ' Document types come before templates and clauses. Within each entity group the blocks
        ' keep the order Add, Update, Delete, Get, then the plural Get.
        If Not mvareAddDocumentType Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:AddDocumentType", mvareAddDocumentType.ClsNamespace))
                For Each xmlAttribute In mvareAddDocumentType.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareAddDocumentType.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareUpdateDocumentType Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:UpdateDocumentType", mvareUpdateDocumentType.ClsNamespace))
                For Each xmlAttribute In mvareUpdateDocumentType.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareUpdateDocumentType.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareDeleteDocumentType Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:DeleteDocumentType", mvareDeleteDocumentType.ClsNamespace))
                For Each xmlAttribute In mvareDeleteDocumentType.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareDeleteDocumentType.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareGetDocumentType Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:GetDocumentType", mvareGetDocumentType.ClsNamespace))
                For Each xmlAttribute In mvareGetDocumentType.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareGetDocumentType.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareGetDocumentTypes Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:GetDocumentTypes", mvareGetDocumentTypes.ClsNamespace))
                For Each xmlAttribute In mvareGetDocumentTypes.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareGetDocumentTypes.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        ' Templates are written after all five document-type blocks. Setting eAddTemplate alone
        ' gives a root with a single EMR:AddTemplate child.
        If Not mvareAddTemplate Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:AddTemplate", mvareAddTemplate.ClsNamespace))
                For Each xmlAttribute In mvareAddTemplate.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareAddTemplate.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareUpdateTemplate Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:UpdateTemplate", mvareUpdateTemplate.ClsNamespace))
                For Each xmlAttribute In mvareUpdateTemplate.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareUpdateTemplate.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareDeleteTemplate Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:DeleteTemplate", mvareDeleteTemplate.ClsNamespace))
                For Each xmlAttribute In mvareDeleteTemplate.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareDeleteTemplate.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareGetTemplate Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:GetTemplate", mvareGetTemplate.ClsNamespace))
                For Each xmlAttribute In mvareGetTemplate.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareGetTemplate.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareGetTemplates Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:GetTemplates", mvareGetTemplates.ClsNamespace))
                For Each xmlAttribute In mvareGetTemplates.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareGetTemplates.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        ' Clause sections follow the template group and precede the patient group. Their order is
        ' fixed by the position of these blocks, not by field or property order.
        If Not mvareAddClause Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:AddClause", mvareAddClause.ClsNamespace))
                For Each xmlAttribute In mvareAddClause.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareAddClause.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareUpdateClause Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:UpdateClause", mvareUpdateClause.ClsNamespace))
                For Each xmlAttribute In mvareUpdateClause.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareUpdateClause.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareDeleteClause Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:DeleteClause", mvareDeleteClause.ClsNamespace))
                For Each xmlAttribute In mvareDeleteClause.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareDeleteClause.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareGetClause Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:GetClause", mvareGetClause.ClsNamespace))
                For Each xmlAttribute In mvareGetClause.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareGetClause.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareGetClauses Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:GetClauses", mvareGetClauses.ClsNamespace))
                For Each xmlAttribute In mvareGetClauses.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareGetClauses.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        ' The patient group begins here. A GetPatient and a GetPatients section set together are
        ' written as two siblings, GetPatient first.
        If Not mvareAddPatient Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:AddPatient", mvareAddPatient.ClsNamespace))
                For Each xmlAttribute In mvareAddPatient.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareAddPatient.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareUpdatePatient Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:UpdatePatient", mvareUpdatePatient.ClsNamespace))
                For Each xmlAttribute In mvareUpdatePatient.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareUpdatePatient.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareDeletePatient Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:DeletePatient", mvareDeletePatient.ClsNamespace))
                For Each xmlAttribute In mvareDeletePatient.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareDeletePatient.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareGetPatient Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:GetPatient", mvareGetPatient.ClsNamespace))
                For Each xmlAttribute In mvareGetPatient.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareGetPatient.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareGetPatients Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:GetPatients", mvareGetPatients.ClsNamespace))
                For Each xmlAttribute In mvareGetPatients.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareGetPatients.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        ' Group sections follow patients and precede documents. This block writes AddGroup from
        ' its own object alone.
        If Not mvareAddGroup Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:AddGroup", mvareAddGroup.ClsNamespace))
                For Each xmlAttribute In mvareAddGroup.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareAddGroup.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareUpdateGroup Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:UpdateGroup", mvareUpdateGroup.ClsNamespace))
                For Each xmlAttribute In mvareUpdateGroup.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareUpdateGroup.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareDeleteGroup Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:DeleteGroup", mvareDeleteGroup.ClsNamespace))
                For Each xmlAttribute In mvareDeleteGroup.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareDeleteGroup.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareGetGroup Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:GetGroup", mvareGetGroup.ClsNamespace))
                For Each xmlAttribute In mvareGetGroup.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareGetGroup.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareGetGroups Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:GetGroups", mvareGetGroups.ClsNamespace))
                For Each xmlAttribute In mvareGetGroups.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareGetGroups.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        ' AddDocument is written here with the document group. AddOtherDocument is a different
        ' field and is written much later, after the count sections.
        If Not mvareAddDocument Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:AddDocument", mvareAddDocument.ClsNamespace))
                For Each xmlAttribute In mvareAddDocument.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareAddDocument.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareUpdateDocument Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:UpdateDocument", mvareUpdateDocument.ClsNamespace))
                For Each xmlAttribute In mvareUpdateDocument.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareUpdateDocument.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareDeleteDocument Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:DeleteDocument", mvareDeleteDocument.ClsNamespace))
                For Each xmlAttribute In mvareDeleteDocument.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareDeleteDocument.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareGetDocument Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:GetDocument", mvareGetDocument.ClsNamespace))
                For Each xmlAttribute In mvareGetDocument.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareGetDocument.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareGetDocuments Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:GetDocuments", mvareGetDocuments.ClsNamespace))
                For Each xmlAttribute In mvareGetDocuments.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareGetDocuments.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        ' The user group starts here and runs through GetUsersRoles. GetReport and the count
        ' sections follow it.
        If Not mvareAddUser Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:AddUser", mvareAddUser.ClsNamespace))
                For Each xmlAttribute In mvareAddUser.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareAddUser.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareUpdateUser Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:UpdateUser", mvareUpdateUser.ClsNamespace))
                For Each xmlAttribute In mvareUpdateUser.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareUpdateUser.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareDeleteUser Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:DeleteUser", mvareDeleteUser.ClsNamespace))
                For Each xmlAttribute In mvareDeleteUser.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareDeleteUser.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareGetUser Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:GetUser", mvareGetUser.ClsNamespace))
                For Each xmlAttribute In mvareGetUser.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareGetUser.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareGetUsers Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:GetUsers", mvareGetUsers.ClsNamespace))
                For Each xmlAttribute In mvareGetUsers.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareGetUsers.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareGetUsersRoles Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:GetUsersRoles", mvareGetUsersRoles.ClsNamespace))
                For Each xmlAttribute In mvareGetUsersRoles.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareGetUsersRoles.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        ' GetReport stands alone between the user group and the three count sections.
        If Not mvareGetReport Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:GetReport", mvareGetReport.ClsNamespace))
                For Each xmlAttribute In mvareGetReport.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareGetReport.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        ' An exception in any block leaves the root partly rebuilt, for example one thrown while
        ' reading a section's xmlNode. The old children are already gone, sections above are
        ' appended, and those below are missing. The exception then propagates out of the xmlNode
        ' property.
        If Not mvareGetDraftDocumentsCount Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:GetDraftDocumentsCount", mvareGetDraftDocumentsCount.ClsNamespace))
                For Each xmlAttribute In mvareGetDraftDocumentsCount.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareGetDraftDocumentsCount.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareGetTranscribedDocumentsCount Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:GetTranscribedDocumentsCount", mvareGetTranscribedDocumentsCount.ClsNamespace))
                For Each xmlAttribute In mvareGetTranscribedDocumentsCount.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareGetTranscribedDocumentsCount.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        If Not mvareGetPendingTranscribeDocumentsCount Is Nothing Then
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:GetPendingTranscribeDocumentsCount", mvareGetPendingTranscribeDocumentsCount.ClsNamespace))
                For Each xmlAttribute In mvareGetPendingTranscribeDocumentsCount.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareGetPendingTranscribeDocumentsCount.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        ' The output position follows this block order. AddOtherDocument is written after the
        ' count sections and away from the other document sections.
        If Not mvareAddOtherDocument Is Nothing Then
            ' The section's ClsNamespace is read just once per block, when the element is created.
            ' Its attributes and children then come from the section's xmlNode.
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:AddOtherDocument", mvareAddOtherDocument.ClsNamespace))
                For Each xmlAttribute In mvareAddOtherDocument.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareAddOtherDocument.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        ' GetAddressDetails is the last section written, so it always ends up as the root's final
        ' section element.
        If Not mvareGetAddressDetails Is Nothing Then
            ' As in every block, the prefix is EMR and the namespace comes from the section. A
            ' loaded GetAddressDetails therefore round-trips only when that namespace matches
            ' NSManager's EMR URI.
            With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:GetAddressDetails", mvareGetAddressDetails.ClsNamespace))
                For Each xmlAttribute In mvareGetAddressDetails.xmlNode.Attributes
                    .Attributes.SetNamedItem(xmlAttribute.Clone())
                Next
                For Each xmlLoopNode In mvareGetAddressDetails.xmlNode.ChildNodes
                    .AppendChild(mvarXMLDOM.ImportNode(xmlLoopNode.CloneNode(True), True))
                Next
            End With
        End If

        ' Clearing these locals does not affect the built tree. The appended elements stay under
        ' mvarXMLElement until the next GenerateXML removes them.
        xmlLoopNode = Nothing
        xmlAttribute = Nothing
    End Sub

    ''' <summary>
    ''' Rebinds the root to the loaded document element, then loads every section found under it.
    ''' Sections missing from the loaded XML are cleared. A section set before the load drops
    ''' its object and is not written out again by the next GenerateXML.
    ''' </summary>
    Private Sub LoadNodes()
        ' This must come before the lookups, which search under this element. A Nothing root makes
        ' the first lookup throw.
        mvarXMLElement = mvarXMLDOM.DocumentElement
        ' One local is reused for all lookups. It is reassigned at each SelectSingleNode call, so
        ' a stale value from one section never leaks into the next.
        Dim xmlCurrentNode As Xml.XmlNode
        Dim xmlChildNodes As Xml.XmlNodeList
        ' Each lookup below searches direct children of this element. A section nested deeper, for
        ' example under an extra wrapper element, is not found, and its field becomes Nothing.
        With mvarXMLElement
            ' The EMR prefix is resolved through NSManager, so matching is by the namespace URI
            ' that NSManager maps EMR to, not by the prefix in the loaded text. A prefix NSManager
            ' does not define makes SelectSingleNode throw, and LoadXMLNode turns that into False.
            ' Only direct children are searched, and only the first match is used, so a repeated
            ' section element is ignored.
            xmlCurrentNode = .SelectSingleNode("EMR:AddProcedure", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                ' An existing section object is reloaded in place rather than replaced, so callers
                ' holding a reference keep the same instance.
                If (mvareAddProcedure Is Nothing) Then mvareAddProcedure = New xEMRAddProcedure()
                ' The node passed in lives in mvarXMLDOM. What the section keeps from it depends
                ' on the section's own LoadXMLNode, and a False result from that call is ignored
                ' here.
                mvareAddProcedure.LoadXMLNode(xmlCurrentNode)
            Else
                ' Clearing the field detaches any object a caller obtained earlier through
                ' eAddProcedure. Later changes through that reference no longer reach this
                ' wrapper's output.
                mvareAddProcedure = Nothing
            End If
            xmlCurrentNode = Nothing

            ' Example: a loaded root whose only element child is EMR:UpdateProcedure leaves
            ' AddProcedure Nothing and fills UpdateProcedure. The next xmlNode read writes just
            ' that one section.
            xmlCurrentNode = .SelectSingleNode("EMR:UpdateProcedure", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareUpdateProcedure Is Nothing) Then mvareUpdateProcedure = New xEMRUpdateProcedure()
                mvareUpdateProcedure.LoadXMLNode(xmlCurrentNode)
            Else
                mvareUpdateProcedure = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:DeleteProcedure", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareDeleteProcedure Is Nothing) Then mvareDeleteProcedure = New xEMRDeleteProcedure()
                mvareDeleteProcedure.LoadXMLNode(xmlCurrentNode)
            Else
                mvareDeleteProcedure = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:GetProcedure", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareGetProcedure Is Nothing) Then mvareGetProcedure = New xEMRGetProcedure()
                mvareGetProcedure.LoadXMLNode(xmlCurrentNode)
            Else
                mvareGetProcedure = Nothing
            End If
            xmlCurrentNode = Nothing

            ' XPath matches names exactly. A loaded element written as EMR:getprocedures,
            ' differing only in case, is not found, so this field is cleared.
            xmlCurrentNode = .SelectSingleNode("EMR:GetProcedures", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareGetProcedures Is Nothing) Then mvareGetProcedures = New xEMRGetProcedures()
                mvareGetProcedures.LoadXMLNode(xmlCurrentNode)
            Else
                mvareGetProcedures = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:AddDiagnosis", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareAddDiagnosis Is Nothing) Then mvareAddDiagnosis = New xEMRAddDiagnosis()
                mvareAddDiagnosis.LoadXMLNode(xmlCurrentNode)
            Else
                mvareAddDiagnosis = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:UpdateDiagnosis", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareUpdateDiagnosis Is Nothing) Then mvareUpdateDiagnosis = New xEMRUpdateDiagnosis()
                mvareUpdateDiagnosis.LoadXMLNode(xmlCurrentNode)
            Else
                mvareUpdateDiagnosis = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:DeleteDiagnosis", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareDeleteDiagnosis Is Nothing) Then mvareDeleteDiagnosis = New xEMRDeleteDiagnosis()
                mvareDeleteDiagnosis.LoadXMLNode(xmlCurrentNode)
            Else
                mvareDeleteDiagnosis = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:GetDiagnosis", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareGetDiagnosis Is Nothing) Then mvareGetDiagnosis = New xEMRGetDiagnosis()
                mvareGetDiagnosis.LoadXMLNode(xmlCurrentNode)
            Else
                mvareGetDiagnosis = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:GetDiagnoses", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareGetDiagnoses Is Nothing) Then mvareGetDiagnoses = New xEMRGetDiagnoses()
                mvareGetDiagnoses.LoadXMLNode(xmlCurrentNode)
            Else
                mvareGetDiagnoses = Nothing
            End If
            xmlCurrentNode = Nothing

            ' Lookups run in the same order as GenerateXML's blocks. The order here has no effect
            ' on output, though, since each lookup is independent and GenerateXML alone decides
            ' positions.
            xmlCurrentNode = .SelectSingleNode("EMR:AddProceduresToDiagnoses", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareAddProceduresToDiagnoses Is Nothing) Then mvareAddProceduresToDiagnoses = New xEMRAddProceduresToDiagnoses()
                mvareAddProceduresToDiagnoses.LoadXMLNode(xmlCurrentNode)
            Else
                mvareAddProceduresToDiagnoses = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:DeleteProceduresToDiagnoses", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareDeleteProceduresToDiagnoses Is Nothing) Then mvareDeleteProceduresToDiagnoses = New xEMRDeleteProceduresToDiagnoses()
                mvareDeleteProceduresToDiagnoses.LoadXMLNode(xmlCurrentNode)
            Else
                mvareDeleteProceduresToDiagnoses = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:GetProceduresToDiagnoses", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareGetProceduresToDiagnoses Is Nothing) Then mvareGetProceduresToDiagnoses = New xEMRGetProceduresToDiagnoses()
                mvareGetProceduresToDiagnoses.LoadXMLNode(xmlCurrentNode)
            Else
                mvareGetProceduresToDiagnoses = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:AddDocumentType", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareAddDocumentType Is Nothing) Then mvareAddDocumentType = New xEMRAddDocumentType()
                mvareAddDocumentType.LoadXMLNode(xmlCurrentNode)
            Else
                mvareAddDocumentType = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:UpdateDocumentType", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareUpdateDocumentType Is Nothing) Then mvareUpdateDocumentType = New xEMRUpdateDocumentType()
                mvareUpdateDocumentType.LoadXMLNode(xmlCurrentNode)
            Else
                mvareUpdateDocumentType = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:DeleteDocumentType", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareDeleteDocumentType Is Nothing) Then mvareDeleteDocumentType = New xEMRDeleteDocumentType()
                mvareDeleteDocumentType.LoadXMLNode(xmlCurrentNode)
            Else
                mvareDeleteDocumentType = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:GetDocumentType", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareGetDocumentType Is Nothing) Then mvareGetDocumentType = New xEMRGetDocumentType()
                mvareGetDocumentType.LoadXMLNode(xmlCurrentNode)
            Else
                mvareGetDocumentType = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:GetDocumentTypes", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareGetDocumentTypes Is Nothing) Then mvareGetDocumentTypes = New xEMRGetDocumentTypes()
                mvareGetDocumentTypes.LoadXMLNode(xmlCurrentNode)
            Else
                mvareGetDocumentTypes = Nothing
            End If
            xmlCurrentNode = Nothing

            ' If a template section was assigned before the load, and the loaded XML has an
            ' EMR:AddTemplate child, that same assigned object is reloaded and keeps its identity.
            xmlCurrentNode = .SelectSingleNode("EMR:AddTemplate", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareAddTemplate Is Nothing) Then mvareAddTemplate = New xEMRAddTemplate()
                mvareAddTemplate.LoadXMLNode(xmlCurrentNode)
            Else
                mvareAddTemplate = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:UpdateTemplate", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareUpdateTemplate Is Nothing) Then mvareUpdateTemplate = New xEMRUpdateTemplate()
                mvareUpdateTemplate.LoadXMLNode(xmlCurrentNode)
            Else
                mvareUpdateTemplate = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:DeleteTemplate", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareDeleteTemplate Is Nothing) Then mvareDeleteTemplate = New xEMRDeleteTemplate()
                mvareDeleteTemplate.LoadXMLNode(xmlCurrentNode)
            Else
                mvareDeleteTemplate = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:GetTemplate", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareGetTemplate Is Nothing) Then mvareGetTemplate = New xEMRGetTemplate()
                mvareGetTemplate.LoadXMLNode(xmlCurrentNode)
            Else
                mvareGetTemplate = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:GetTemplates", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareGetTemplates Is Nothing) Then mvareGetTemplates = New xEMRGetTemplates()
                mvareGetTemplates.LoadXMLNode(xmlCurrentNode)
            Else
                mvareGetTemplates = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:AddClause", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareAddClause Is Nothing) Then mvareAddClause = New xEMRAddClause()
                mvareAddClause.LoadXMLNode(xmlCurrentNode)
            Else
                mvareAddClause = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:UpdateClause", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareUpdateClause Is Nothing) Then mvareUpdateClause = New xEMRUpdateClause()
                mvareUpdateClause.LoadXMLNode(xmlCurrentNode)
            Else
                mvareUpdateClause = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:DeleteClause", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareDeleteClause Is Nothing) Then mvareDeleteClause = New xEMRDeleteClause()
                mvareDeleteClause.LoadXMLNode(xmlCurrentNode)
            Else
                mvareDeleteClause = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:GetClause", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareGetClause Is Nothing) Then mvareGetClause = New xEMRGetClause()
                mvareGetClause.LoadXMLNode(xmlCurrentNode)
            Else
                mvareGetClause = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:GetClauses", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareGetClauses Is Nothing) Then mvareGetClauses = New xEMRGetClauses()
                mvareGetClauses.LoadXMLNode(xmlCurrentNode)
            Else
                mvareGetClauses = Nothing
            End If
            xmlCurrentNode = Nothing

            ' Patient sections found here are reloaded into existing objects where present. A new
            ' object is created only when the field was Nothing before the load.
            xmlCurrentNode = .SelectSingleNode("EMR:AddPatient", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareAddPatient Is Nothing) Then mvareAddPatient = New xEMRAddPatient()
                mvareAddPatient.LoadXMLNode(xmlCurrentNode)
            Else
                mvareAddPatient = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:UpdatePatient", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareUpdatePatient Is Nothing) Then mvareUpdatePatient = New xEMRUpdatePatient()
                mvareUpdatePatient.LoadXMLNode(xmlCurrentNode)
            Else
                mvareUpdatePatient = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:DeletePatient", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareDeletePatient Is Nothing) Then mvareDeletePatient = New xEMRDeletePatient()
                mvareDeletePatient.LoadXMLNode(xmlCurrentNode)
            Else
                mvareDeletePatient = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:GetPatient", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareGetPatient Is Nothing) Then mvareGetPatient = New xEMRGetPatient()
                mvareGetPatient.LoadXMLNode(xmlCurrentNode)
            Else
                mvareGetPatient = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:GetPatients", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareGetPatients Is Nothing) Then mvareGetPatients = New xEMRGetPatients()
                mvareGetPatients.LoadXMLNode(xmlCurrentNode)
            Else
                mvareGetPatients = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:AddGroup", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareAddGroup Is Nothing) Then mvareAddGroup = New xEMRAddGroup()
                mvareAddGroup.LoadXMLNode(xmlCurrentNode)
            Else
                mvareAddGroup = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:UpdateGroup", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareUpdateGroup Is Nothing) Then mvareUpdateGroup = New xEMRUpdateGroup()
                mvareUpdateGroup.LoadXMLNode(xmlCurrentNode)
            Else
                mvareUpdateGroup = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:DeleteGroup", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareDeleteGroup Is Nothing) Then mvareDeleteGroup = New xEMRDeleteGroup()
                mvareDeleteGroup.LoadXMLNode(xmlCurrentNode)
            Else
                mvareDeleteGroup = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:GetGroup", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareGetGroup Is Nothing) Then mvareGetGroup = New xEMRGetGroup()
                mvareGetGroup.LoadXMLNode(xmlCurrentNode)
            Else
                mvareGetGroup = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:GetGroups", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareGetGroups Is Nothing) Then mvareGetGroups = New xEMRGetGroups()
                mvareGetGroups.LoadXMLNode(xmlCurrentNode)
            Else
                mvareGetGroups = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:AddDocument", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareAddDocument Is Nothing) Then mvareAddDocument = New xEMRAddDocument()
                mvareAddDocument.LoadXMLNode(xmlCurrentNode)
            Else
                mvareAddDocument = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:UpdateDocument", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareUpdateDocument Is Nothing) Then mvareUpdateDocument = New xEMRUpdateDocument()
                mvareUpdateDocument.LoadXMLNode(xmlCurrentNode)
            Else
                mvareUpdateDocument = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:DeleteDocument", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareDeleteDocument Is Nothing) Then mvareDeleteDocument = New xEMRDeleteDocument()
                mvareDeleteDocument.LoadXMLNode(xmlCurrentNode)
            Else
                mvareDeleteDocument = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:GetDocument", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareGetDocument Is Nothing) Then mvareGetDocument = New xEMRGetDocument()
                mvareGetDocument.LoadXMLNode(xmlCurrentNode)
            Else
                mvareGetDocument = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:GetDocuments", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareGetDocuments Is Nothing) Then mvareGetDocuments = New xEMRGetDocuments()
                mvareGetDocuments.LoadXMLNode(xmlCurrentNode)
            Else
                mvareGetDocuments = Nothing
            End If
            xmlCurrentNode = Nothing

            ' For a section that throws inside its own LoadXMLNode, the exception leaves LoadNodes
            ' at this point. The remaining lookups below do not run, and their fields keep their
            ' pre-load objects.
            xmlCurrentNode = .SelectSingleNode("EMR:AddUser", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareAddUser Is Nothing) Then mvareAddUser = New xEMRAddUser()
                mvareAddUser.LoadXMLNode(xmlCurrentNode)
            Else
                mvareAddUser = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:UpdateUser", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareUpdateUser Is Nothing) Then mvareUpdateUser = New xEMRUpdateUser()
                mvareUpdateUser.LoadXMLNode(xmlCurrentNode)
            Else
                mvareUpdateUser = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:DeleteUser", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareDeleteUser Is Nothing) Then mvareDeleteUser = New xEMRDeleteUser()
                mvareDeleteUser.LoadXMLNode(xmlCurrentNode)
            Else
                mvareDeleteUser = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:GetUser", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareGetUser Is Nothing) Then mvareGetUser = New xEMRGetUser()
                mvareGetUser.LoadXMLNode(xmlCurrentNode)
            Else
                mvareGetUser = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:GetUsers", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareGetUsers Is Nothing) Then mvareGetUsers = New xEMRGetUsers()
                mvareGetUsers.LoadXMLNode(xmlCurrentNode)
            Else
                mvareGetUsers = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:GetUsersRoles", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareGetUsersRoles Is Nothing) Then mvareGetUsersRoles = New xEMRGetUsersRoles()
                mvareGetUsersRoles.LoadXMLNode(xmlCurrentNode)
            Else
                mvareGetUsersRoles = Nothing
            End If
            xmlCurrentNode = Nothing

            ' An object that LoadNodes creates here is the one eGetReport returns afterwards. The
            ' getter sees a non-Nothing field and creates nothing new.
            xmlCurrentNode = .SelectSingleNode("EMR:GetReport", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareGetReport Is Nothing) Then mvareGetReport = New xEMRGetReport()
                mvareGetReport.LoadXMLNode(xmlCurrentNode)
            Else
                mvareGetReport = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:GetDraftDocumentsCount", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareGetDraftDocumentsCount Is Nothing) Then mvareGetDraftDocumentsCount = New xEMRGetDraftDocumentsCount()
                mvareGetDraftDocumentsCount.LoadXMLNode(xmlCurrentNode)
            Else
                mvareGetDraftDocumentsCount = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:GetTranscribedDocumentsCount", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareGetTranscribedDocumentsCount Is Nothing) Then mvareGetTranscribedDocumentsCount = New xEMRGetTranscribedDocumentsCount()
                mvareGetTranscribedDocumentsCount.LoadXMLNode(xmlCurrentNode)
            Else
                mvareGetTranscribedDocumentsCount = Nothing
            End If
            xmlCurrentNode = Nothing

            xmlCurrentNode = .SelectSingleNode("EMR:GetPendingTranscribeDocumentsCount", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareGetPendingTranscribeDocumentsCount Is Nothing) Then mvareGetPendingTranscribeDocumentsCount = New xEMRGetPendingTranscribeDocumentsCount()
                mvareGetPendingTranscribeDocumentsCount.LoadXMLNode(xmlCurrentNode)
            Else
                mvareGetPendingTranscribeDocumentsCount = Nothing
            End If
            xmlCurrentNode = Nothing

            ' AddOtherDocument is looked up separately from AddDocument. A loaded root that holds
            ' both elements fills both fields.
            xmlCurrentNode = .SelectSingleNode("EMR:AddOtherDocument", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareAddOtherDocument Is Nothing) Then mvareAddOtherDocument = New xEMRAddOtherDocument()
                mvareAddOtherDocument.LoadXMLNode(xmlCurrentNode)
            Else
                mvareAddOtherDocument = Nothing
            End If
            xmlCurrentNode = Nothing

            ' This is the final lookup. When it succeeds, the whole LoadXMLNode call returns True,
            ' whatever the sections' own results were.
            xmlCurrentNode = .SelectSingleNode("EMR:GetAddressDetails", NSManager)
            If Not (xmlCurrentNode Is Nothing) Then
                If (mvareGetAddressDetails Is Nothing) Then mvareGetAddressDetails = New xEMRGetAddressDetails()
                mvareGetAddressDetails.LoadXMLNode(xmlCurrentNode)
            Else
                mvareGetAddressDetails = Nothing
            End If
            xmlCurrentNode = Nothing

        End With
        xmlChildNodes = Nothing
        xmlCurrentNode = Nothing
    End Sub

    ''' <summary>
    ''' Attribute names are written without a namespace. An absent attribute reads as an empty
    ''' string, not Nothing. With Option Strict Off the setter converts Value to String at run time;
    ''' a value with no String conversion raises InvalidCastException.
    ''' </summary>
    Public Property aID() As Object
        Get
            ' After LoadXMLNode this reads the imported root, so attribute values come from the
            ' loaded XML. On a fresh wrapper the call first creates the empty root.
            InitElement()
            ' GetAttribute matches the unqualified name exactly. An attribute loaded as id, or
            ' with a namespace prefix, is not seen, and this returns an empty string.
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            ' The value is stored on the root and in no field, so it survives GenerateXML. It is
            ' lost when LoadXMLNode replaces the root, and replaced by whatever the loaded root
            ' carries.
            mvarXMLElement.SetAttribute("ID", Value)
        End Set
    End Property
    Public Property aClass() As Object
        Get
            InitElement()
            ' Class is read from the root like ID. Setting it through the element returned by
            ' xmlNode has the same effect, because that element is this root.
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
            ' An Alias value set before a failed LoadXMLNode is gone once the old root has been
            ' removed. A later InitElement root starts without attributes.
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
            ' Key is stored as plain text. Nothing here checks uniqueness or format, so duplicate
            ' or empty values are written as given.
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Key", Value)
        End Set
    End Property
    ''' <summary>
    ''' The getter returns whatever is stored, including values written while validation was off.
    ''' Only the setter checks.
    ''' </summary>
    Public Property aKeyCase() As Object
        Get
            InitElement()
            ' The getter does not call the validation check, so a loaded KeyCase of any value is
            ' returned unchanged.
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            ' The accepted values are Title, Lower, Upper and Mixed. The empty branches exist only
            ' to let those four through.
            Select Case Value
                Case "Title"

                Case "Lower"

                Case "Upper"

                Case "Mixed"

                Case Else
                    ' Any other value raises vbObjectError + 4 only when mvarSTValidations is set.
                    ' The raise happens before SetAttribute, so a rejected value is never stored.
                    ' With validation off, the value is stored unchecked.
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xResponseEMR.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            ' A value that matched one of the four cases reaches this line and is written to the
            ' KeyCase attribute on the root. With validation off, any other value does too.
            mvarXMLElement.SetAttribute("KeyCase", Value)
        End Set
    End Property
    Public Property aType() As Object
        Get
            InitElement()
            ' Type and Subtype are independent attributes. Nothing ties a Subtype value to a Type
            ' value.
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
            ' Setting Subtype on a wrapper that has only been loaded changes the imported root
            ' directly. The change shows up in the next xmlNode result.
            mvarXMLElement.SetAttribute("Subtype", Value)
        End Set
    End Property
    Public Property ahref() As Object
        Get
            InitElement()
            ' href is spelled in lower case, unlike the other attribute names. Since GetAttribute
            ' matches case exactly, an HREF attribute in loaded XML reads as empty here.
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("href", Value)
        End Set
    End Property

    ''' <summary>
    ''' Reading creates an empty section when none exists. From then on GenerateXML writes it out,
    ''' so even an inspecting read adds EMR:AddProcedure to the output. Setting Nothing drops the
    ''' section from the next generated XML.
    ''' </summary>
    Public Property eAddProcedure() As xEMRAddProcedure
        Get
            ' This only ensures the root exists. The section reaches the root only when
            ' GenerateXML runs.
            InitElement()
            If (mvareAddProcedure Is Nothing) Then mvareAddProcedure = New xEMRAddProcedure()
            ' The live field is returned, so edits made through it appear in the next xmlNode read
            ' without calling the setter again.
            eAddProcedure = mvareAddProcedure
        End Get
        Set(ByVal Value As xEMRAddProcedure)
            InitElement()
            ' The object is stored by reference, not copied. Changes made later through the
            ' caller's reference appear in the next generated XML.
            mvareAddProcedure = Value
        End Set
    End Property
    ''' <summary>
    ''' This follows the same rule as eAddProcedure: a read creates and enables EMR:UpdateProcedure,
    ''' and Nothing removes it.
    ''' </summary>
    Public Property eUpdateProcedure() As xEMRUpdateProcedure
        Get
            InitElement()
            If (mvareUpdateProcedure Is Nothing) Then mvareUpdateProcedure = New xEMRUpdateProcedure()
            eUpdateProcedure = mvareUpdateProcedure
        End Get
        Set(ByVal Value As xEMRUpdateProcedure)
            InitElement()
            ' Assigning a section taken from another wrapper makes both wrappers hold the same
            ' object. Each writes its own copy of it, so a change through either reference shows
            ' in both outputs.
            mvareUpdateProcedure = Value
        End Set
    End Property
    Public Property eDeleteProcedure() As xEMRDeleteProcedure
        Get
            InitElement()
            ' Example: reading eDeleteProcedure just to look at a value, on a wrapper that had no
            ' such section, makes the next xmlNode read emit an EMR:DeleteProcedure element.
            If (mvareDeleteProcedure Is Nothing) Then mvareDeleteProcedure = New xEMRDeleteProcedure()
            eDeleteProcedure = mvareDeleteProcedure
        End Get
        Set(ByVal Value As xEMRDeleteProcedure)
            InitElement()
            ' Setting Nothing after a load clears the section, and the next xmlNode read removes
            ' its element from the root.
            mvareDeleteProcedure = Value
        End Set
    End Property
    Public Property eGetProcedure() As xEMRGetProcedure
        Get
            InitElement()
            If (mvareGetProcedure Is Nothing) Then mvareGetProcedure = New xEMRGetProcedure()
            eGetProcedure = mvareGetProcedure
        End Get
        Set(ByVal Value As xEMRGetProcedure)
            InitElement()
            ' The setter does not check the value's contents or namespace. GenerateXML later takes
            ' the written element's namespace from the object's ClsNamespace.
            mvareGetProcedure = Value
        End Set
    End Property
    Public Property eGetProcedures() As xEMRGetProcedures
        Get
            InitElement()
            If (mvareGetProcedures Is Nothing) Then mvareGetProcedures = New xEMRGetProcedures()
            eGetProcedures = mvareGetProcedures
        End Get
        Set(ByVal Value As xEMRGetProcedures)
            InitElement()
            mvareGetProcedures = Value
        End Set
    End Property
    Public Property eAddDiagnosis() As xEMRAddDiagnosis
        Get
            InitElement()
            If (mvareAddDiagnosis Is Nothing) Then mvareAddDiagnosis = New xEMRAddDiagnosis()
            eAddDiagnosis = mvareAddDiagnosis
        End Get
        Set(ByVal Value As xEMRAddDiagnosis)
            InitElement()
            ' After this assignment the section stays set until LoadXMLNode runs or Nothing is
            ' assigned. A load whose XML lacks EMR:AddDiagnosis clears it.
            mvareAddDiagnosis = Value
        End Set
    End Property
    Public Property eUpdateDiagnosis() As xEMRUpdateDiagnosis
        Get
            InitElement()
            If (mvareUpdateDiagnosis Is Nothing) Then mvareUpdateDiagnosis = New xEMRUpdateDiagnosis()
            eUpdateDiagnosis = mvareUpdateDiagnosis
        End Get
        Set(ByVal Value As xEMRUpdateDiagnosis)
            InitElement()
            ' InitElement runs even when Value is Nothing, so clearing a section on a fresh
            ' wrapper still creates the empty root.
            mvareUpdateDiagnosis = Value
        End Set
    End Property
    Public Property eDeleteDiagnosis() As xEMRDeleteDiagnosis
        Get
            InitElement()
            If (mvareDeleteDiagnosis Is Nothing) Then mvareDeleteDiagnosis = New xEMRDeleteDiagnosis()
            eDeleteDiagnosis = mvareDeleteDiagnosis
        End Get
        Set(ByVal Value As xEMRDeleteDiagnosis)
            InitElement()
            ' Suppose a section is set here and a later LoadXMLNode has an EMR:DeleteDiagnosis
            ' child. The load reloads this very object in place, replacing the data that was set.
            mvareDeleteDiagnosis = Value
        End Set
    End Property
    Public Property eGetDiagnosis() As xEMRGetDiagnosis
        Get
            InitElement()
            If (mvareGetDiagnosis Is Nothing) Then mvareGetDiagnosis = New xEMRGetDiagnosis()
            eGetDiagnosis = mvareGetDiagnosis
        End Get
        Set(ByVal Value As xEMRGetDiagnosis)
            InitElement()
            ' A section set here is dropped by a later LoadXMLNode whose XML lacks
            ' EMR:GetDiagnosis. To survive, the assignment has to come after the load.
            mvareGetDiagnosis = Value
        End Set
    End Property
    Public Property eGetDiagnoses() As xEMRGetDiagnoses
        Get
            InitElement()
            If (mvareGetDiagnoses Is Nothing) Then mvareGetDiagnoses = New xEMRGetDiagnoses()
            eGetDiagnoses = mvareGetDiagnoses
        End Get
        Set(ByVal Value As xEMRGetDiagnoses)
            InitElement()
            mvareGetDiagnoses = Value
        End Set
    End Property
    ''' <summary>
    ''' A read alone enables EMR:AddProceduresToDiagnoses in the output.
    ''' </summary>
    Public Property eAddProceduresToDiagnoses() As xEMRAddProceduresToDiagnoses
        Get
            InitElement()
            If (mvareAddProceduresToDiagnoses Is Nothing) Then mvareAddProceduresToDiagnoses = New xEMRAddProceduresToDiagnoses()
            eAddProceduresToDiagnoses = mvareAddProceduresToDiagnoses
        End Get
        Set(ByVal Value As xEMRAddProceduresToDiagnoses)
            InitElement()
            mvareAddProceduresToDiagnoses = Value
        End Set
    End Property
    Public Property eDeleteProceduresToDiagnoses() As xEMRDeleteProceduresToDiagnoses
        Get
            InitElement()
            If (mvareDeleteProceduresToDiagnoses Is Nothing) Then mvareDeleteProceduresToDiagnoses = New xEMRDeleteProceduresToDiagnoses()
            eDeleteProceduresToDiagnoses = mvareDeleteProceduresToDiagnoses
        End Get
        Set(ByVal Value As xEMRDeleteProceduresToDiagnoses)
            InitElement()
            ' Assigning an object here has no effect on AddProceduresToDiagnoses or
            ' GetProceduresToDiagnoses. Each link section has its own field and block.
            mvareDeleteProceduresToDiagnoses = Value
        End Set
    End Property
    Public Property eGetProceduresToDiagnoses() As xEMRGetProceduresToDiagnoses
        Get
            InitElement()
            If (mvareGetProceduresToDiagnoses Is Nothing) Then mvareGetProceduresToDiagnoses = New xEMRGetProceduresToDiagnoses()
            eGetProceduresToDiagnoses = mvareGetProceduresToDiagnoses
        End Get
        Set(ByVal Value As xEMRGetProceduresToDiagnoses)
            InitElement()
            mvareGetProceduresToDiagnoses = Value
        End Set
    End Property
    Public Property eAddDocumentType() As xEMRAddDocumentType
        Get
            InitElement()
            If (mvareAddDocumentType Is Nothing) Then mvareAddDocumentType = New xEMRAddDocumentType()
            eAddDocumentType = mvareAddDocumentType
        End Get
        Set(ByVal Value As xEMRAddDocumentType)
            InitElement()
            ' The stored object is not copied. Replacing it later with a different object makes
            ' the next read write the new one, and the old object stays unchanged.
            mvareAddDocumentType = Value
        End Set
    End Property
    Public Property eUpdateDocumentType() As xEMRUpdateDocumentType
        Get
            InitElement()
            If (mvareUpdateDocumentType Is Nothing) Then mvareUpdateDocumentType = New xEMRUpdateDocumentType()
            eUpdateDocumentType = mvareUpdateDocumentType
        End Get
        Set(ByVal Value As xEMRUpdateDocumentType)
            InitElement()
            mvareUpdateDocumentType = Value
        End Set
    End Property
    Public Property eDeleteDocumentType() As xEMRDeleteDocumentType
        Get
            InitElement()
            If (mvareDeleteDocumentType Is Nothing) Then mvareDeleteDocumentType = New xEMRDeleteDocumentType()
            eDeleteDocumentType = mvareDeleteDocumentType
        End Get
        Set(ByVal Value As xEMRDeleteDocumentType)
            InitElement()
            mvareDeleteDocumentType = Value
        End Set
    End Property
    Public Property eGetDocumentType() As xEMRGetDocumentType
        Get
            InitElement()
            If (mvareGetDocumentType Is Nothing) Then mvareGetDocumentType = New xEMRGetDocumentType()
            eGetDocumentType = mvareGetDocumentType
        End Get
        Set(ByVal Value As xEMRGetDocumentType)
            InitElement()
            ' Reading and then assigning Nothing returns the wrapper to not writing
            ' EMR:GetDocumentType, even if the read had created an empty section.
            mvareGetDocumentType = Value
        End Set
    End Property
    Public Property eGetDocumentTypes() As xEMRGetDocumentTypes
        Get
            InitElement()
            If (mvareGetDocumentTypes Is Nothing) Then mvareGetDocumentTypes = New xEMRGetDocumentTypes()
            eGetDocumentTypes = mvareGetDocumentTypes
        End Get
        Set(ByVal Value As xEMRGetDocumentTypes)
            InitElement()
            mvareGetDocumentTypes = Value
        End Set
    End Property
    Public Property eAddTemplate() As xEMRAddTemplate
        Get
            InitElement()
            If (mvareAddTemplate Is Nothing) Then mvareAddTemplate = New xEMRAddTemplate()
            eAddTemplate = mvareAddTemplate
        End Get
        Set(ByVal Value As xEMRAddTemplate)
            InitElement()
            ' The setter accepts any xEMRAddTemplate, including one already loaded elsewhere. Its
            ' current contents are copied at the next xmlNode read, not at assignment.
            mvareAddTemplate = Value
        End Set
    End Property
    Public Property eUpdateTemplate() As xEMRUpdateTemplate
        Get
            InitElement()
            If (mvareUpdateTemplate Is Nothing) Then mvareUpdateTemplate = New xEMRUpdateTemplate()
            eUpdateTemplate = mvareUpdateTemplate
        End Get
        Set(ByVal Value As xEMRUpdateTemplate)
            InitElement()
            mvareUpdateTemplate = Value
        End Set
    End Property
    Public Property eDeleteTemplate() As xEMRDeleteTemplate
        Get
            InitElement()
            If (mvareDeleteTemplate Is Nothing) Then mvareDeleteTemplate = New xEMRDeleteTemplate()
            eDeleteTemplate = mvareDeleteTemplate
        End Get
        Set(ByVal Value As xEMRDeleteTemplate)
            InitElement()
            mvareDeleteTemplate = Value
        End Set
    End Property
    Public Property eGetTemplate() As xEMRGetTemplate
        Get
            InitElement()
            If (mvareGetTemplate Is Nothing) Then mvareGetTemplate = New xEMRGetTemplate()
            eGetTemplate = mvareGetTemplate
        End Get
        Set(ByVal Value As xEMRGetTemplate)
            InitElement()
            mvareGetTemplate = Value
        End Set
    End Property
    Public Property eGetTemplates() As xEMRGetTemplates
        Get
            InitElement()
            If (mvareGetTemplates Is Nothing) Then mvareGetTemplates = New xEMRGetTemplates()
            eGetTemplates = mvareGetTemplates
        End Get
        Set(ByVal Value As xEMRGetTemplates)
            InitElement()
            mvareGetTemplates = Value
        End Set
    End Property
    Public Property eAddClause() As xEMRAddClause
        Get
            InitElement()
            If (mvareAddClause Is Nothing) Then mvareAddClause = New xEMRAddClause()
            eAddClause = mvareAddClause
        End Get
        Set(ByVal Value As xEMRAddClause)
            InitElement()
            ' Like the other setters this only stores the reference. The XML under the root is
            ' left alone until GenerateXML runs.
            mvareAddClause = Value
        End Set
    End Property
    Public Property eUpdateClause() As xEMRUpdateClause
        Get
            InitElement()
            If (mvareUpdateClause Is Nothing) Then mvareUpdateClause = New xEMRUpdateClause()
            eUpdateClause = mvareUpdateClause
        End Get
        Set(ByVal Value As xEMRUpdateClause)
            InitElement()
            mvareUpdateClause = Value
        End Set
    End Property
    Public Property eDeleteClause() As xEMRDeleteClause
        Get
            InitElement()
            If (mvareDeleteClause Is Nothing) Then mvareDeleteClause = New xEMRDeleteClause()
            eDeleteClause = mvareDeleteClause
        End Get
        Set(ByVal Value As xEMRDeleteClause)
            InitElement()
            mvareDeleteClause = Value
        End Set
    End Property
    Public Property eGetClause() As xEMRGetClause
        Get
            InitElement()
            If (mvareGetClause Is Nothing) Then mvareGetClause = New xEMRGetClause()
            eGetClause = mvareGetClause
        End Get
        Set(ByVal Value As xEMRGetClause)
            InitElement()
            mvareGetClause = Value
        End Set
    End Property
    Public Property eGetClauses() As xEMRGetClauses
        Get
            InitElement()
            If (mvareGetClauses Is Nothing) Then mvareGetClauses = New xEMRGetClauses()
            eGetClauses = mvareGetClauses
        End Get
        Set(ByVal Value As xEMRGetClauses)
            InitElement()
            mvareGetClauses = Value
        End Set
    End Property
    Public Property eAddPatient() As xEMRAddPatient
        Get
            InitElement()
            If (mvareAddPatient Is Nothing) Then mvareAddPatient = New xEMRAddPatient()
            eAddPatient = mvareAddPatient
        End Get
        Set(ByVal Value As xEMRAddPatient)
            InitElement()
            ' A patient section assigned here is written after the clause sections and before the
            ' group sections, whatever moment it was assigned.
            mvareAddPatient = Value
        End Set
    End Property
    Public Property eUpdatePatient() As xEMRUpdatePatient
        Get
            InitElement()
            If (mvareUpdatePatient Is Nothing) Then mvareUpdatePatient = New xEMRUpdatePatient()
            eUpdatePatient = mvareUpdatePatient
        End Get
        Set(ByVal Value As xEMRUpdatePatient)
            InitElement()
            mvareUpdatePatient = Value
        End Set
    End Property
    Public Property eDeletePatient() As xEMRDeletePatient
        Get
            InitElement()
            If (mvareDeletePatient Is Nothing) Then mvareDeletePatient = New xEMRDeletePatient()
            eDeletePatient = mvareDeletePatient
        End Get
        Set(ByVal Value As xEMRDeletePatient)
            InitElement()
            mvareDeletePatient = Value
        End Set
    End Property
    Public Property eGetPatient() As xEMRGetPatient
        Get
            InitElement()
            If (mvareGetPatient Is Nothing) Then mvareGetPatient = New xEMRGetPatient()
            eGetPatient = mvareGetPatient
        End Get
        Set(ByVal Value As xEMRGetPatient)
            InitElement()
            mvareGetPatient = Value
        End Set
    End Property
    Public Property eGetPatients() As xEMRGetPatients
        Get
            InitElement()
            If (mvareGetPatients Is Nothing) Then mvareGetPatients = New xEMRGetPatients()
            eGetPatients = mvareGetPatients
        End Get
        Set(ByVal Value As xEMRGetPatients)
            InitElement()
            mvareGetPatients = Value
        End Set
    End Property
    Public Property eAddGroup() As xEMRAddGroup
        Get
            InitElement()
            If (mvareAddGroup Is Nothing) Then mvareAddGroup = New xEMRAddGroup()
            eAddGroup = mvareAddGroup
        End Get
        Set(ByVal Value As xEMRAddGroup)
            InitElement()
            ' After LoadXMLNode this setter still works on the loaded state. The assigned object
            ' replaces the one LoadNodes filled, and the loaded data is dropped from the next
            ' output.
            mvareAddGroup = Value
        End Set
    End Property
    Public Property eUpdateGroup() As xEMRUpdateGroup
        Get
            InitElement()
            If (mvareUpdateGroup Is Nothing) Then mvareUpdateGroup = New xEMRUpdateGroup()
            eUpdateGroup = mvareUpdateGroup
        End Get
        Set(ByVal Value As xEMRUpdateGroup)
            InitElement()
            mvareUpdateGroup = Value
        End Set
    End Property
    Public Property eDeleteGroup() As xEMRDeleteGroup
        Get
            InitElement()
            If (mvareDeleteGroup Is Nothing) Then mvareDeleteGroup = New xEMRDeleteGroup()
            eDeleteGroup = mvareDeleteGroup
        End Get
        Set(ByVal Value As xEMRDeleteGroup)
            InitElement()
            mvareDeleteGroup = Value
        End Set
    End Property
    Public Property eGetGroup() As xEMRGetGroup
        Get
            InitElement()
            If (mvareGetGroup Is Nothing) Then mvareGetGroup = New xEMRGetGroup()
            eGetGroup = mvareGetGroup
        End Get
        Set(ByVal Value As xEMRGetGroup)
            InitElement()
            mvareGetGroup = Value
        End Set
    End Property
    Public Property eGetGroups() As xEMRGetGroups
        Get
            InitElement()
            If (mvareGetGroups Is Nothing) Then mvareGetGroups = New xEMRGetGroups()
            eGetGroups = mvareGetGroups
        End Get
        Set(ByVal Value As xEMRGetGroups)
            InitElement()
            mvareGetGroups = Value
        End Set
    End Property
    Public Property eAddDocument() As xEMRAddDocument
        Get
            InitElement()
            If (mvareAddDocument Is Nothing) Then mvareAddDocument = New xEMRAddDocument()
            eAddDocument = mvareAddDocument
        End Get
        Set(ByVal Value As xEMRAddDocument)
            InitElement()
            ' AddDocument and AddOtherDocument are set through separate properties. Setting one
            ' leaves the other as it was.
            mvareAddDocument = Value
        End Set
    End Property
    Public Property eUpdateDocument() As xEMRUpdateDocument
        Get
            InitElement()
            If (mvareUpdateDocument Is Nothing) Then mvareUpdateDocument = New xEMRUpdateDocument()
            eUpdateDocument = mvareUpdateDocument
        End Get
        Set(ByVal Value As xEMRUpdateDocument)
            InitElement()
            mvareUpdateDocument = Value
        End Set
    End Property
    Public Property eDeleteDocument() As xEMRDeleteDocument
        Get
            InitElement()
            If (mvareDeleteDocument Is Nothing) Then mvareDeleteDocument = New xEMRDeleteDocument()
            eDeleteDocument = mvareDeleteDocument
        End Get
        Set(ByVal Value As xEMRDeleteDocument)
            InitElement()
            mvareDeleteDocument = Value
        End Set
    End Property
    Public Property eGetDocument() As xEMRGetDocument
        Get
            InitElement()
            If (mvareGetDocument Is Nothing) Then mvareGetDocument = New xEMRGetDocument()
            eGetDocument = mvareGetDocument
        End Get
        Set(ByVal Value As xEMRGetDocument)
            InitElement()
            mvareGetDocument = Value
        End Set
    End Property
    Public Property eGetDocuments() As xEMRGetDocuments
        Get
            InitElement()
            If (mvareGetDocuments Is Nothing) Then mvareGetDocuments = New xEMRGetDocuments()
            eGetDocuments = mvareGetDocuments
        End Get
        Set(ByVal Value As xEMRGetDocuments)
            InitElement()
            mvareGetDocuments = Value
        End Set
    End Property
    Public Property eAddUser() As xEMRAddUser
        Get
            InitElement()
            If (mvareAddUser Is Nothing) Then mvareAddUser = New xEMRAddUser()
            eAddUser = mvareAddUser
        End Get
        Set(ByVal Value As xEMRAddUser)
            InitElement()
            ' The setter runs InitElement first, so a wrapper whose only action is this assignment
            ' still has a root by the time GenerateXML copies the section into it.
            mvareAddUser = Value
        End Set
    End Property
    Public Property eUpdateUser() As xEMRUpdateUser
        Get
            InitElement()
            If (mvareUpdateUser Is Nothing) Then mvareUpdateUser = New xEMRUpdateUser()
            eUpdateUser = mvareUpdateUser
        End Get
        Set(ByVal Value As xEMRUpdateUser)
            InitElement()
            mvareUpdateUser = Value
        End Set
    End Property
    Public Property eDeleteUser() As xEMRDeleteUser
        Get
            InitElement()
            If (mvareDeleteUser Is Nothing) Then mvareDeleteUser = New xEMRDeleteUser()
            eDeleteUser = mvareDeleteUser
        End Get
        Set(ByVal Value As xEMRDeleteUser)
            InitElement()
            mvareDeleteUser = Value
        End Set
    End Property
    Public Property eGetUser() As xEMRGetUser
        Get
            InitElement()
            If (mvareGetUser Is Nothing) Then mvareGetUser = New xEMRGetUser()
            eGetUser = mvareGetUser
        End Get
        Set(ByVal Value As xEMRGetUser)
            InitElement()
            mvareGetUser = Value
        End Set
    End Property
    Public Property eGetUsers() As xEMRGetUsers
        Get
            InitElement()
            If (mvareGetUsers Is Nothing) Then mvareGetUsers = New xEMRGetUsers()
            eGetUsers = mvareGetUsers
        End Get
        Set(ByVal Value As xEMRGetUsers)
            InitElement()
            mvareGetUsers = Value
        End Set
    End Property
    Public Property eGetUsersRoles() As xEMRGetUsersRoles
        Get
            InitElement()
            If (mvareGetUsersRoles Is Nothing) Then mvareGetUsersRoles = New xEMRGetUsersRoles()
            eGetUsersRoles = mvareGetUsersRoles
        End Get
        Set(ByVal Value As xEMRGetUsersRoles)
            InitElement()
            ' GetUsersRoles is written right after GetUsers when both are set, whichever was
            ' assigned first.
            mvareGetUsersRoles = Value
        End Set
    End Property
    Public Property eGetReport() As xEMRGetReport
        Get
            InitElement()
            If (mvareGetReport Is Nothing) Then mvareGetReport = New xEMRGetReport()
            eGetReport = mvareGetReport
        End Get
        Set(ByVal Value As xEMRGetReport)
            InitElement()
            ' A GetReport set here lands before the three count sections in the output.
            mvareGetReport = Value
        End Set
    End Property
    ''' <summary>
    ''' The three count sections follow the same rule: a read creates the section and GenerateXML
    ''' writes it out.
    ''' </summary>
    Public Property eGetDraftDocumentsCount() As xEMRGetDraftDocumentsCount
        Get
            InitElement()
            If (mvareGetDraftDocumentsCount Is Nothing) Then mvareGetDraftDocumentsCount = New xEMRGetDraftDocumentsCount()
            eGetDraftDocumentsCount = mvareGetDraftDocumentsCount
        End Get
        Set(ByVal Value As xEMRGetDraftDocumentsCount)
            InitElement()
            ' Clearing one count section leaves the other two in place. Each has its own field and
            ' block.
            mvareGetDraftDocumentsCount = Value
        End Set
    End Property
    Public Property eGetTranscribedDocumentsCount() As xEMRGetTranscribedDocumentsCount
        Get
            InitElement()
            If (mvareGetTranscribedDocumentsCount Is Nothing) Then mvareGetTranscribedDocumentsCount = New xEMRGetTranscribedDocumentsCount()
            eGetTranscribedDocumentsCount = mvareGetTranscribedDocumentsCount
        End Get
        Set(ByVal Value As xEMRGetTranscribedDocumentsCount)
            InitElement()
            mvareGetTranscribedDocumentsCount = Value
        End Set
    End Property
    Public Property eGetPendingTranscribeDocumentsCount() As xEMRGetPendingTranscribeDocumentsCount
        Get
            InitElement()
            If (mvareGetPendingTranscribeDocumentsCount Is Nothing) Then mvareGetPendingTranscribeDocumentsCount = New xEMRGetPendingTranscribeDocumentsCount()
            eGetPendingTranscribeDocumentsCount = mvareGetPendingTranscribeDocumentsCount
        End Get
        Set(ByVal Value As xEMRGetPendingTranscribeDocumentsCount)
            InitElement()
            ' This is the last of the three count sections in the output, directly before
            ' AddOtherDocument when that is set.
            mvareGetPendingTranscribeDocumentsCount = Value
        End Set
    End Property
    Public Property eAddOtherDocument() As xEMRAddOtherDocument
        Get
            InitElement()
            If (mvareAddOtherDocument Is Nothing) Then mvareAddOtherDocument = New xEMRAddOtherDocument()
            eAddOtherDocument = mvareAddOtherDocument
        End Get
        Set(ByVal Value As xEMRAddOtherDocument)
            InitElement()
            ' AddOtherDocument's element is written after the count sections, not next to
            ' AddDocument. Only GetAddressDetails can follow it.
            mvareAddOtherDocument = Value
        End Set
    End Property
    ''' <summary>
    ''' A read alone enables EMR:GetAddressDetails, which is always written last.
    ''' </summary>
    Public Property eGetAddressDetails() As xEMRGetAddressDetails
        Get
            InitElement()
            If (mvareGetAddressDetails Is Nothing) Then mvareGetAddressDetails = New xEMRGetAddressDetails()
            eGetAddressDetails = mvareGetAddressDetails
        End Get
        Set(ByVal Value As xEMRGetAddressDetails)
            InitElement()
            ' Setting Nothing removes EMR:GetAddressDetails from the end of the output on the next
            ' read. The sections before it keep their positions.
            mvareGetAddressDetails = Value
        End Set
    End Property
End Class
