Option Strict Off
Option Explicit On

Imports System.Xml


''' <summary>
''' Wraps one GetDocument element held in a private XmlDocument. Child elements live as typed
''' wrapper objects and become XML only when xmlNode is read. Attributes are stored directly on the
''' element.
''' </summary>
Public Class xEMRGetDocument
    ''' <summary>
    ''' Set once in New and read only by InitElement, so it affects only the root's qualified name.
    ''' Every child element GenerateXML writes keeps the literal EMR: prefix, so changing this value
    ''' would make the root's prefix differ from its children's.
    ''' </summary>
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    ''' <summary>
    ''' Namespace URI the root is created in and the value ClsNamespace returns. It is fixed in New
    ''' and never reassigned.
    ''' </summary>
    Private mvarClsNamespace As String
    ''' <summary>
    ''' Local name of the root. InitElement joins it to the prefix, so with the values from New the
    ''' root is EMR:GetDocument.
    ''' </summary>
    Private mvarClsSchemaName As String
    ''' <summary>
    ''' The element every attribute property and GenerateXML works on. InitElement creates it when
    ''' it is Nothing, and LoadNodes points it at the imported document element. After a load that
    ''' imported nothing, that leaves it Nothing until the next InitElement.
    ''' </summary>
    Private mvarXMLElement As System.Xml.XmlElement
    ''' <summary>
    ''' Owns the root and every child node GenerateXML creates. Nodes that come from a wrapper's own
    ''' document are imported into it before being appended, because an XmlDocument accepts only
    ''' nodes it owns.
    ''' </summary>
    Private mvarXMLDOM As System.Xml.XmlDocument
    Dim mvarIsEmpty As Boolean
    Private iStatus As Integer
    ''' <summary>
    ''' One field per known child element, twenty-five in all, declared in the order GenerateXML
    ''' writes them and LoadNodes reads them. A field left Nothing means that element is absent.
    ''' Each field is filled either lazily by its e property getter or by LoadNodes from loaded XML.
    ''' </summary>
    Private mvareDocumentID As xEMRDocumentID
    Private mvareDocumentTitle As xEMRDocumentTitle
    Private mvareDocumentType As xEMRDocumentType
    Private mvareDocumentCategory As xEMRDocumentCategory
    Private mvareMedicalRecordNumber As xEMRMedicalRecordNumber
    Private mvarePatientName As xEMRPatientName
    Private mvarePatientID As xEMRPatientID
    Private mvareProcedure As xEMRProcedure
    Private mvareFirstName As xEMRFirstName
    Private mvareLastName As xEMRLastName
    Private mvareMiddleName As xEMRMiddleName
    Private mvareDocumentProcedures As xEMRDocumentProcedures
    Private mvareDocument As xEMRDocument
    Private mvareExtension As xEMRExtension
    Private mvareHasAudio As xEMRHasAudio
    Private mvareTranscription As xEMRTranscription
    Private mvareSignature As xEMRSignature
    Private mvareInstance As xEMRInstance
    Private mvareCreatedDate As xEMRCreatedDate
    Private mvareCreatedBy As xEMRCreatedBy
    Private mvareUpdatedDate As xEMRUpdatedDate
    Private mvareUpdatedBy As xEMRUpdatedBy
    Private mvareRunMode As xEMRRunMode
    Private mvareErrorStatus As xEMRErrorStatus
    Private mvareErrorMessage As xEMRErrorMessage

    ''' <summary>
    ''' Namespace URI of the root element. Child wrappers expose the same property, and GenerateXML
    ''' uses it as each child element's namespace.
    ''' </summary>
    Public ReadOnly Property ClsNamespace() As String
        Get
            ClsNamespace = mvarClsNamespace
        End Get
    End Property

    ''' <summary>
    ''' Used only for the root element's name. Child element names always use the literal EMR
    ''' prefix.
    ''' </summary>
    Public ReadOnly Property NamespacePrefix() As String
        Get
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property

    ''' <summary>
    ''' Creates the root element once, on first use. Later calls do nothing, including calls made
    ''' after LoadNodes has pointed mvarXMLElement at a loaded element. With prefix EMR the element
    ''' is named EMR:GetDocument. An empty prefix gives an unprefixed GetDocument in the same
    ''' namespace.
    ''' </summary>
    Private Sub InitElement()
        ' Nothing here means either a new object or a load that found no document element. In both
        ' cases a new root is built with no attributes and no children.
        If mvarXMLElement Is Nothing Then
            ' In Visual Basic a Nothing string compares equal to "", so a Nothing prefix also
            ' takes the unprefixed branch.
            If mvarNamespacePrefix = "" Then
                ' CreateNode with a namespace URI puts the element in that namespace even without
                ' a prefix, so the serialized root carries a default namespace declaration instead
                ' of a prefixed one.
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                ' CreateNode splits the qualified name at the colon and binds that prefix to
                ' mvarClsNamespace. The serialized root therefore declares the prefix itself, with
                ' no help from an enclosing document.
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            ' This becomes the document element, which is why LoadXMLNode has to remove it before
            ' importing another.
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    ''' <summary>
    ''' Every read rebuilds the root's element children from the wrapper fields before returning it.
    ''' Changes made directly to the children of an element returned earlier are therefore discarded
    ''' on the next read. Attributes on the root are kept.
    ''' </summary>
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            ' GenerateXML calls InitElement too, so reading xmlNode on a new object returns an
            ' empty root rather than Nothing. Each read rebuilds every non-Nothing child,
            ' including one read of each wrapper's own xmlNode per attribute pass and per child
            ' pass.
            GenerateXML
            ' The element stays owned by mvarXMLDOM. To place it in another document a caller must
            ' import it, because appending it directly throws a wrong-document exception.
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Replaces this object's content with a deep copy of objXMLNode and refreshes the child
    ''' wrappers from it. Returns True on success and False on any exception. The node is imported,
    ''' so the caller's node stays in its own document. objXMLNode is never reassigned.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
        ' Nothing in this Try is rolled back on failure. If the import throws after the old root
        ' was removed, a False result leaves the document with no root. For example, passing an
        ' XmlDocument itself makes ImportNode throw, because document nodes cannot be imported.
        Try
            With mvarXMLDOM
                If Not .DocumentElement Is Nothing Then
                    ' An XmlDocument holds a single document element, so the old one must go
                    ' before the import. Otherwise AppendChild would throw and the load would
                    ' return False.
                    .RemoveChild(.DocumentElement)
                End If
                ' The element's name is not checked. Loading an element with a different name
                ' makes it the root, and later xmlNode reads return it under that name, since
                ' InitElement never renames an existing element.
                If Not objXMLNode Is Nothing Then
                    '-- Do this to ensure that we don't get 'Wrong Document' exceptions
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If

                ' This still runs when objXMLNode is Nothing. With no document element, LoadNodes
                ' fails on its first query and the exception is caught, so the call returns False
                ' and leaves the document empty. The next InitElement then builds a fresh, empty
                ' GetDocument element.
                LoadNodes
            End With
            ' True means only that the import and the child queries ran without throwing. The
            ' results of the child wrappers' own loads are not checked in LoadNodes.
            LoadXMLNode = True
        Catch objException As System.Exception
            ' Any exception from the import or from LoadNodes lands here. Wrappers that were
            ' filled before the exception keep what they loaded.
            LoadXMLNode = False
        End Try
    End Function

    ''' <summary>
    ''' InitDOM runs first so the document exists. The root element is created only later by
    ''' InitElement, after the prefix and names below are set.
    ''' </summary>
    Public Sub New()
        ' Explicit call to the Object constructor, which Visual Basic would otherwise insert
        ' itself. It sets no state of this class.
        MyBase.New

        InitDOM

        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        ' The root is bound to this URI in InitElement, and it is what ClsNamespace reports to
        ' callers.
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        ' Joined with the prefix in InitElement to name the root. A loaded root keeps whatever
        ' name it had.
        mvarClsSchemaName = "GetDocument"
    End Sub

    ''' <summary>
    ''' Called only from New, so each instance owns exactly one XmlDocument for its whole lifetime.
    ''' LoadXMLNode swaps the root inside that document rather than replacing the document.
    ''' </summary>
    Private Sub InitDOM()
        mvarXMLDOM = New System.Xml.XmlDocument
    End Sub

    ''' <summary>
    ''' Writes the children in this fixed order, DocumentID through ErrorMessage, whatever order
    ''' they were set or loaded in. A field left Nothing produces no element. An empty wrapper still
    ''' produces an empty element.
    ''' </summary>
    Private Sub GenerateXML()
        Dim objXMLChildNodes As System.Xml.XmlNodeList
        Dim objXMLChildNode As System.Xml.XmlNode
        Dim objXMLChildNode2 As System.Xml.XmlNode
        Dim objXMLAttribute As System.Xml.XmlAttribute

        ' The root has to exist before its children can be cleared and rebuilt. On a new object
        ' this call creates it, with no attributes.
        InitElement

        '-- Remove any existing child nodes
        objXMLChildNodes = mvarXMLElement.SelectNodes("./*")
        For Each objXMLChildNode In objXMLChildNodes
            mvarXMLElement.RemoveChild(objXMLChildNode)
        Next
        objXMLChildNodes = Nothing

        ' Worked example: a root loaded with two EMR:Procedure children and one EMR:Note child
        ' comes out of this method with one Procedure element and no Note. LoadNodes kept only the
        ' first Procedure, and Note has no field.
        If Not mvareDocumentID Is Nothing Then
            ' The child is named with the literal EMR prefix but placed in the namespace its
            ' wrapper reports. The prefix here does not follow mvarNamespacePrefix.
            objXMLChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:DocumentID", mvareDocumentID.ClsNamespace))
            ' The wrapper's root attributes are cloned one by one onto the new child. The wrapper
            ' root's own element name plays no part, because the literal name above is used
            ' instead.
            For Each objXMLAttribute In mvareDocumentID.xmlNode.Attributes
                objXMLChildNode.Attributes.SetNamedItem(objXMLAttribute.Clone)
            Next
            ' The wrapper's child nodes are copied into this document, so the wrapper's own nodes
            ' are not moved.
            For Each objXMLChildNode2 In mvareDocumentID.xmlNode.ChildNodes
                ' CloneNode copies the subtree, and ImportNode then makes a deep copy owned by
                ' mvarXMLDOM. AppendChild needs that ownership and would refuse a node from the
                ' wrapper's document.
                objXMLChildNode.AppendChild(mvarXMLDOM.ImportNode(objXMLChildNode2.CloneNode(True), True))
            Next
            ' The same variable is reused for every block, so it is cleared here before the next
            ' child is built.
            objXMLChildNode = Nothing
        End If

        ' Same pattern as DocumentID: literal element name, the wrapper's namespace, cloned
        ' attributes and imported children. The blocks below differ only in name and field, so a
        ' change to one usually has to be repeated in all twenty-five and mirrored in LoadNodes.
        If Not mvareDocumentTitle Is Nothing Then
            objXMLChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:DocumentTitle", mvareDocumentTitle.ClsNamespace))
            For Each objXMLAttribute In mvareDocumentTitle.xmlNode.Attributes
                objXMLChildNode.Attributes.SetNamedItem(objXMLAttribute.Clone)
            Next
            For Each objXMLChildNode2 In mvareDocumentTitle.xmlNode.ChildNodes
                objXMLChildNode.AppendChild(mvarXMLDOM.ImportNode(objXMLChildNode2.CloneNode(True), True))
            Next
            objXMLChildNode = Nothing
        End If

        If Not mvareDocumentType Is Nothing Then
            objXMLChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:DocumentType", mvareDocumentType.ClsNamespace))
            For Each objXMLAttribute In mvareDocumentType.xmlNode.Attributes
                objXMLChildNode.Attributes.SetNamedItem(objXMLAttribute.Clone)
            Next
            For Each objXMLChildNode2 In mvareDocumentType.xmlNode.ChildNodes
                objXMLChildNode.AppendChild(mvarXMLDOM.ImportNode(objXMLChildNode2.CloneNode(True), True))
            Next
            objXMLChildNode = Nothing
        End If

        If Not mvareDocumentCategory Is Nothing Then
            objXMLChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:DocumentCategory", mvareDocumentCategory.ClsNamespace))
            For Each objXMLAttribute In mvareDocumentCategory.xmlNode.Attributes
                objXMLChildNode.Attributes.SetNamedItem(objXMLAttribute.Clone)
            Next
            For Each objXMLChildNode2 In mvareDocumentCategory.xmlNode.ChildNodes
                objXMLChildNode.AppendChild(mvarXMLDOM.ImportNode(objXMLChildNode2.CloneNode(True), True))
            Next
            objXMLChildNode = Nothing
        End If

        ' If only eDocumentID and eMedicalRecordNumber have been read or set, the root gets
        ' exactly two children: DocumentID first, then MedicalRecordNumber. The order the
        ' properties were touched in makes no difference.
        If Not mvareMedicalRecordNumber Is Nothing Then
            objXMLChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:MedicalRecordNumber", mvareMedicalRecordNumber.ClsNamespace))
            For Each objXMLAttribute In mvareMedicalRecordNumber.xmlNode.Attributes
                objXMLChildNode.Attributes.SetNamedItem(objXMLAttribute.Clone)
            Next
            For Each objXMLChildNode2 In mvareMedicalRecordNumber.xmlNode.ChildNodes
                objXMLChildNode.AppendChild(mvarXMLDOM.ImportNode(objXMLChildNode2.CloneNode(True), True))
            Next
            objXMLChildNode = Nothing
        End If

        ' The literal name written here must match the name LoadNodes queries. Otherwise a round
        ' trip through xmlNode and LoadXMLNode would silently drop this child.
        If Not mvarePatientName Is Nothing Then
            objXMLChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:PatientName", mvarePatientName.ClsNamespace))
            For Each objXMLAttribute In mvarePatientName.xmlNode.Attributes
                objXMLChildNode.Attributes.SetNamedItem(objXMLAttribute.Clone)
            Next
            For Each objXMLChildNode2 In mvarePatientName.xmlNode.ChildNodes
                objXMLChildNode.AppendChild(mvarXMLDOM.ImportNode(objXMLChildNode2.CloneNode(True), True))
            Next
            objXMLChildNode = Nothing
        End If

        ' PatientName and PatientID are separate fields and separate elements. Setting or clearing
        ' one neither produces nor removes the other.
        If Not mvarePatientID Is Nothing Then
            objXMLChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:PatientID", mvarePatientID.ClsNamespace))
            For Each objXMLAttribute In mvarePatientID.xmlNode.Attributes
                objXMLChildNode.Attributes.SetNamedItem(objXMLAttribute.Clone)
            Next
            For Each objXMLChildNode2 In mvarePatientID.xmlNode.ChildNodes
                objXMLChildNode.AppendChild(mvarXMLDOM.ImportNode(objXMLChildNode2.CloneNode(True), True))
            Next
            objXMLChildNode = Nothing
        End If

        If Not mvareProcedure Is Nothing Then
            objXMLChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Procedure", mvareProcedure.ClsNamespace))
            For Each objXMLAttribute In mvareProcedure.xmlNode.Attributes
                objXMLChildNode.Attributes.SetNamedItem(objXMLAttribute.Clone)
            Next
            For Each objXMLChildNode2 In mvareProcedure.xmlNode.ChildNodes
                objXMLChildNode.AppendChild(mvarXMLDOM.ImportNode(objXMLChildNode2.CloneNode(True), True))
            Next
            objXMLChildNode = Nothing
        End If

        ' FirstName, LastName and MiddleName are written in that order, after Procedure and before
        ' DocumentProcedures, however the e properties were set.
        If Not mvareFirstName Is Nothing Then
            objXMLChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:FirstName", mvareFirstName.ClsNamespace))
            For Each objXMLAttribute In mvareFirstName.xmlNode.Attributes
                objXMLChildNode.Attributes.SetNamedItem(objXMLAttribute.Clone)
            Next
            For Each objXMLChildNode2 In mvareFirstName.xmlNode.ChildNodes
                objXMLChildNode.AppendChild(mvarXMLDOM.ImportNode(objXMLChildNode2.CloneNode(True), True))
            Next
            objXMLChildNode = Nothing
        End If

        If Not mvareLastName Is Nothing Then
            objXMLChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:LastName", mvareLastName.ClsNamespace))
            For Each objXMLAttribute In mvareLastName.xmlNode.Attributes
                objXMLChildNode.Attributes.SetNamedItem(objXMLAttribute.Clone)
            Next
            For Each objXMLChildNode2 In mvareLastName.xmlNode.ChildNodes
                objXMLChildNode.AppendChild(mvarXMLDOM.ImportNode(objXMLChildNode2.CloneNode(True), True))
            Next
            objXMLChildNode = Nothing
        End If

        If Not mvareMiddleName Is Nothing Then
            objXMLChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:MiddleName", mvareMiddleName.ClsNamespace))
            For Each objXMLAttribute In mvareMiddleName.xmlNode.Attributes
                objXMLChildNode.Attributes.SetNamedItem(objXMLAttribute.Clone)
            Next
            For Each objXMLChildNode2 In mvareMiddleName.xmlNode.ChildNodes
                objXMLChildNode.AppendChild(mvarXMLDOM.ImportNode(objXMLChildNode2.CloneNode(True), True))
            Next
            objXMLChildNode = Nothing
        End If

        ' ImportNode is called deep, so whatever the wrapper holds below its root, nested elements
        ' included, is copied whole under this element.
        If Not mvareDocumentProcedures Is Nothing Then
            objXMLChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:DocumentProcedures", mvareDocumentProcedures.ClsNamespace))
            For Each objXMLAttribute In mvareDocumentProcedures.xmlNode.Attributes
                objXMLChildNode.Attributes.SetNamedItem(objXMLAttribute.Clone)
            Next
            For Each objXMLChildNode2 In mvareDocumentProcedures.xmlNode.ChildNodes
                objXMLChildNode.AppendChild(mvarXMLDOM.ImportNode(objXMLChildNode2.CloneNode(True), True))
            Next
            objXMLChildNode = Nothing
        End If

        ' The name EMR:Document is distinct from DocumentID, DocumentTitle and DocumentProcedures.
        ' Each gets its own element, and none stands in for another.
        If Not mvareDocument Is Nothing Then
            objXMLChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Document", mvareDocument.ClsNamespace))
            For Each objXMLAttribute In mvareDocument.xmlNode.Attributes
                objXMLChildNode.Attributes.SetNamedItem(objXMLAttribute.Clone)
            Next
            For Each objXMLChildNode2 In mvareDocument.xmlNode.ChildNodes
                objXMLChildNode.AppendChild(mvarXMLDOM.ImportNode(objXMLChildNode2.CloneNode(True), True))
            Next
            objXMLChildNode = Nothing
        End If

        ' Like every block, this creates the element even when the wrapper has no attributes and
        ' no children. A wrapper obtained only by reading eExtension therefore yields an empty
        ' EMR:Extension.
        If Not mvareExtension Is Nothing Then
            objXMLChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Extension", mvareExtension.ClsNamespace))
            For Each objXMLAttribute In mvareExtension.xmlNode.Attributes
                objXMLChildNode.Attributes.SetNamedItem(objXMLAttribute.Clone)
            Next
            For Each objXMLChildNode2 In mvareExtension.xmlNode.ChildNodes
                objXMLChildNode.AppendChild(mvarXMLDOM.ImportNode(objXMLChildNode2.CloneNode(True), True))
            Next
            objXMLChildNode = Nothing
        End If

        If Not mvareHasAudio Is Nothing Then
            objXMLChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:HasAudio", mvareHasAudio.ClsNamespace))
            For Each objXMLAttribute In mvareHasAudio.xmlNode.Attributes
                objXMLChildNode.Attributes.SetNamedItem(objXMLAttribute.Clone)
            Next
            For Each objXMLChildNode2 In mvareHasAudio.xmlNode.ChildNodes
                objXMLChildNode.AppendChild(mvarXMLDOM.ImportNode(objXMLChildNode2.CloneNode(True), True))
            Next
            objXMLChildNode = Nothing
        End If

        If Not mvareTranscription Is Nothing Then
            objXMLChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Transcription", mvareTranscription.ClsNamespace))
            For Each objXMLAttribute In mvareTranscription.xmlNode.Attributes
                objXMLChildNode.Attributes.SetNamedItem(objXMLAttribute.Clone)
            Next
            For Each objXMLChildNode2 In mvareTranscription.xmlNode.ChildNodes
                objXMLChildNode.AppendChild(mvarXMLDOM.ImportNode(objXMLChildNode2.CloneNode(True), True))
            Next
            objXMLChildNode = Nothing
        End If

        ' Child nodes are imported exactly as the wrapper holds them. Nothing here trims, escapes
        ' again or re-encodes their text.
        If Not mvareSignature Is Nothing Then
            objXMLChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Signature", mvareSignature.ClsNamespace))
            For Each objXMLAttribute In mvareSignature.xmlNode.Attributes
                objXMLChildNode.Attributes.SetNamedItem(objXMLAttribute.Clone)
            Next
            For Each objXMLChildNode2 In mvareSignature.xmlNode.ChildNodes
                objXMLChildNode.AppendChild(mvarXMLDOM.ImportNode(objXMLChildNode2.CloneNode(True), True))
            Next
            objXMLChildNode = Nothing
        End If

        If Not mvareInstance Is Nothing Then
            objXMLChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
            For Each objXMLAttribute In mvareInstance.xmlNode.Attributes
                objXMLChildNode.Attributes.SetNamedItem(objXMLAttribute.Clone)
            Next
            For Each objXMLChildNode2 In mvareInstance.xmlNode.ChildNodes
                objXMLChildNode.AppendChild(mvarXMLDOM.ImportNode(objXMLChildNode2.CloneNode(True), True))
            Next
            objXMLChildNode = Nothing
        End If

        ' Date children are copied as the wrapper's nodes. No date format is checked or converted
        ' at this level.
        If Not mvareCreatedDate Is Nothing Then
            objXMLChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:CreatedDate", mvareCreatedDate.ClsNamespace))
            For Each objXMLAttribute In mvareCreatedDate.xmlNode.Attributes
                objXMLChildNode.Attributes.SetNamedItem(objXMLAttribute.Clone)
            Next
            For Each objXMLChildNode2 In mvareCreatedDate.xmlNode.ChildNodes
                objXMLChildNode.AppendChild(mvarXMLDOM.ImportNode(objXMLChildNode2.CloneNode(True), True))
            Next
            objXMLChildNode = Nothing
        End If

        If Not mvareCreatedBy Is Nothing Then
            objXMLChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:CreatedBy", mvareCreatedBy.ClsNamespace))
            For Each objXMLAttribute In mvareCreatedBy.xmlNode.Attributes
                objXMLChildNode.Attributes.SetNamedItem(objXMLAttribute.Clone)
            Next
            For Each objXMLChildNode2 In mvareCreatedBy.xmlNode.ChildNodes
                objXMLChildNode.AppendChild(mvarXMLDOM.ImportNode(objXMLChildNode2.CloneNode(True), True))
            Next
            objXMLChildNode = Nothing
        End If

        If Not mvareUpdatedDate Is Nothing Then
            objXMLChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:UpdatedDate", mvareUpdatedDate.ClsNamespace))
            For Each objXMLAttribute In mvareUpdatedDate.xmlNode.Attributes
                objXMLChildNode.Attributes.SetNamedItem(objXMLAttribute.Clone)
            Next
            For Each objXMLChildNode2 In mvareUpdatedDate.xmlNode.ChildNodes
                objXMLChildNode.AppendChild(mvarXMLDOM.ImportNode(objXMLChildNode2.CloneNode(True), True))
            Next
            objXMLChildNode = Nothing
        End If

        If Not mvareUpdatedBy Is Nothing Then
            objXMLChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:UpdatedBy", mvareUpdatedBy.ClsNamespace))
            For Each objXMLAttribute In mvareUpdatedBy.xmlNode.Attributes
                objXMLChildNode.Attributes.SetNamedItem(objXMLAttribute.Clone)
            Next
            For Each objXMLChildNode2 In mvareUpdatedBy.xmlNode.ChildNodes
                objXMLChildNode.AppendChild(mvarXMLDOM.ImportNode(objXMLChildNode2.CloneNode(True), True))
            Next
            objXMLChildNode = Nothing
        End If

        If Not mvareRunMode Is Nothing Then
            objXMLChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
            For Each objXMLAttribute In mvareRunMode.xmlNode.Attributes
                objXMLChildNode.Attributes.SetNamedItem(objXMLAttribute.Clone)
            Next
            For Each objXMLChildNode2 In mvareRunMode.xmlNode.ChildNodes
                objXMLChildNode.AppendChild(mvarXMLDOM.ImportNode(objXMLChildNode2.CloneNode(True), True))
            Next
            objXMLChildNode = Nothing
        End If

        ' ErrorStatus and ErrorMessage are the last two blocks, so in the output they follow every
        ' data element.
        If Not mvareErrorStatus Is Nothing Then
            objXMLChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
            For Each objXMLAttribute In mvareErrorStatus.xmlNode.Attributes
                objXMLChildNode.Attributes.SetNamedItem(objXMLAttribute.Clone)
            Next
            For Each objXMLChildNode2 In mvareErrorStatus.xmlNode.ChildNodes
                objXMLChildNode.AppendChild(mvarXMLDOM.ImportNode(objXMLChildNode2.CloneNode(True), True))
            Next
            objXMLChildNode = Nothing
        End If

        If Not mvareErrorMessage Is Nothing Then
            objXMLChildNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
            For Each objXMLAttribute In mvareErrorMessage.xmlNode.Attributes
                objXMLChildNode.Attributes.SetNamedItem(objXMLAttribute.Clone)
            Next
            For Each objXMLChildNode2 In mvareErrorMessage.xmlNode.ChildNodes
                objXMLChildNode.AppendChild(mvarXMLDOM.ImportNode(objXMLChildNode2.CloneNode(True), True))
            Next
            objXMLChildNode = Nothing
        End If

        objXMLChildNode2 = Nothing
        objXMLAttribute = Nothing
    End Sub

    ''' <summary>
    ''' Fills a wrapper for each known child of the loaded root. A wrapper whose element is absent
    ''' from the loaded XML is cleared. Its value from an earlier load or assignment is not written
    ''' out again by GenerateXML.
    ''' </summary>
    Private Sub LoadNodes()
        Dim objChildNode As System.Xml.XmlNode
        Dim objChildNodes As System.Xml.XmlNodeList

        ' From here on, mvarXMLElement is the imported element, so the attribute properties read
        ' and write the loaded attributes.
        mvarXMLElement = mvarXMLDOM.DocumentElement

        With mvarXMLElement
            ' Each query looks only at direct children of the root and takes the first match. Any
            ' later element with the same name is ignored.
            objChildNode = .SelectSingleNode("EMR:DocumentID", NSManager)
            ' The query above tests the namespace URI that NSManager binds to EMR, not the prefix
            ' written in the loaded text. A child spelled with another prefix but the same URI is
            ' still found, while an unprefixed child in no namespace is not. Without a binding for
            ' EMR in NSManager, the query throws and LoadXMLNode returns False.
            If Not objChildNode Is Nothing Then
                ' An existing wrapper is loaded in place rather than replaced. Objects that
                ' callers already hold from the e properties therefore see the loaded content.
                If mvareDocumentID Is Nothing Then
                    mvareDocumentID = New xEMRDocumentID
                End If
                ' The wrapper's True or False result is discarded. A child that fails to load
                ' still leaves this load returning True, and the wrapper holds whatever its own
                ' load left behind.
                mvareDocumentID.LoadXMLNode(objChildNode)
                objChildNode = Nothing
            Else
                ' A caller still holding the old wrapper keeps a working object, but it is no
                ' longer attached here. Its later changes do not reach xmlNode unless it is
                ' assigned back through eDocumentID.
                mvareDocumentID = Nothing
            End If

            objChildNode = .SelectSingleNode("EMR:DocumentTitle", NSManager)
            If Not objChildNode Is Nothing Then
                If mvareDocumentTitle Is Nothing Then
                    mvareDocumentTitle = New xEMRDocumentTitle
                End If
                ' The node passed down belongs to mvarXMLDOM. Whether the wrapper copies or keeps
                ' it is up to the wrapper's own LoadXMLNode.
                mvareDocumentTitle.LoadXMLNode(objChildNode)
                objChildNode = Nothing
            Else
                mvareDocumentTitle = Nothing
            End If

            objChildNode = .SelectSingleNode("EMR:DocumentType", NSManager)
            If Not objChildNode Is Nothing Then
                If mvareDocumentType Is Nothing Then
                    mvareDocumentType = New xEMRDocumentType
                End If
                mvareDocumentType.LoadXMLNode(objChildNode)
                objChildNode = Nothing
            Else
                mvareDocumentType = Nothing
            End If

            objChildNode = .SelectSingleNode("EMR:DocumentCategory", NSManager)
            If Not objChildNode Is Nothing Then
                If mvareDocumentCategory Is Nothing Then
                    mvareDocumentCategory = New xEMRDocumentCategory
                End If
                mvareDocumentCategory.LoadXMLNode(objChildNode)
                objChildNode = Nothing
            Else
                mvareDocumentCategory = Nothing
            End If

            objChildNode = .SelectSingleNode("EMR:MedicalRecordNumber", NSManager)
            If Not objChildNode Is Nothing Then
                If mvareMedicalRecordNumber Is Nothing Then
                    mvareMedicalRecordNumber = New xEMRMedicalRecordNumber
                End If
                mvareMedicalRecordNumber.LoadXMLNode(objChildNode)
                objChildNode = Nothing
            Else
                mvareMedicalRecordNumber = Nothing
            End If

            objChildNode = .SelectSingleNode("EMR:PatientName", NSManager)
            If Not objChildNode Is Nothing Then
                If mvarePatientName Is Nothing Then
                    mvarePatientName = New xEMRPatientName
                End If
                ' Loaded in place: if a caller assigned its own object through ePatientName before
                ' this load, that same object now holds the loaded PatientName content.
                mvarePatientName.LoadXMLNode(objChildNode)
                objChildNode = Nothing
            Else
                mvarePatientName = Nothing
            End If

            objChildNode = .SelectSingleNode("EMR:PatientID", NSManager)
            If Not objChildNode Is Nothing Then
                If mvarePatientID Is Nothing Then
                    mvarePatientID = New xEMRPatientID
                End If
                mvarePatientID.LoadXMLNode(objChildNode)
                objChildNode = Nothing
            Else
                mvarePatientID = Nothing
            End If

            objChildNode = .SelectSingleNode("EMR:Procedure", NSManager)
            If Not objChildNode Is Nothing Then
                If mvareProcedure Is Nothing Then
                    mvareProcedure = New xEMRProcedure
                End If
                mvareProcedure.LoadXMLNode(objChildNode)
                objChildNode = Nothing
            Else
                mvareProcedure = Nothing
            End If

            objChildNode = .SelectSingleNode("EMR:FirstName", NSManager)
            If Not objChildNode Is Nothing Then
                If mvareFirstName Is Nothing Then
                    mvareFirstName = New xEMRFirstName
                End If
                mvareFirstName.LoadXMLNode(objChildNode)
                objChildNode = Nothing
            Else
                mvareFirstName = Nothing
            End If

            objChildNode = .SelectSingleNode("EMR:LastName", NSManager)
            If Not objChildNode Is Nothing Then
                If mvareLastName Is Nothing Then
                    mvareLastName = New xEMRLastName
                End If
                mvareLastName.LoadXMLNode(objChildNode)
                objChildNode = Nothing
            Else
                mvareLastName = Nothing
            End If

            objChildNode = .SelectSingleNode("EMR:MiddleName", NSManager)
            If Not objChildNode Is Nothing Then
                If mvareMiddleName Is Nothing Then
                    mvareMiddleName = New xEMRMiddleName
                End If
                mvareMiddleName.LoadXMLNode(objChildNode)
                objChildNode = Nothing
            Else
                mvareMiddleName = Nothing
            End If

            ' Only the first DocumentProcedures element is handed to its wrapper, and the wrapper
            ' receives the whole subtree beneath it. Reading the nested items is the wrapper's
            ' job, not this class's.
            objChildNode = .SelectSingleNode("EMR:DocumentProcedures", NSManager)
            If Not objChildNode Is Nothing Then
                If mvareDocumentProcedures Is Nothing Then
                    mvareDocumentProcedures = New xEMRDocumentProcedures
                End If
                mvareDocumentProcedures.LoadXMLNode(objChildNode)
                objChildNode = Nothing
            Else
                mvareDocumentProcedures = Nothing
            End If

            ' An XPath name test compares the whole local name, so EMR:Document does not match
            ' EMR:DocumentID or EMR:DocumentProcedures.
            objChildNode = .SelectSingleNode("EMR:Document", NSManager)
            If Not objChildNode Is Nothing Then
                If mvareDocument Is Nothing Then
                    mvareDocument = New xEMRDocument
                End If
                mvareDocument.LoadXMLNode(objChildNode)
                objChildNode = Nothing
            Else
                mvareDocument = Nothing
            End If

            objChildNode = .SelectSingleNode("EMR:Extension", NSManager)
            If Not objChildNode Is Nothing Then
                If mvareExtension Is Nothing Then
                    mvareExtension = New xEMRExtension
                End If
                mvareExtension.LoadXMLNode(objChildNode)
                objChildNode = Nothing
            Else
                mvareExtension = Nothing
            End If

            objChildNode = .SelectSingleNode("EMR:HasAudio", NSManager)
            If Not objChildNode Is Nothing Then
                If mvareHasAudio Is Nothing Then
                    mvareHasAudio = New xEMRHasAudio
                End If
                mvareHasAudio.LoadXMLNode(objChildNode)
                objChildNode = Nothing
            Else
                mvareHasAudio = Nothing
            End If

            objChildNode = .SelectSingleNode("EMR:Transcription", NSManager)
            If Not objChildNode Is Nothing Then
                If mvareTranscription Is Nothing Then
                    mvareTranscription = New xEMRTranscription
                End If
                mvareTranscription.LoadXMLNode(objChildNode)
                objChildNode = Nothing
            Else
                mvareTranscription = Nothing
            End If

            objChildNode = .SelectSingleNode("EMR:Signature", NSManager)
            If Not objChildNode Is Nothing Then
                If mvareSignature Is Nothing Then
                    mvareSignature = New xEMRSignature
                End If
                mvareSignature.LoadXMLNode(objChildNode)
                objChildNode = Nothing
            Else
                mvareSignature = Nothing
            End If

            objChildNode = .SelectSingleNode("EMR:Instance", NSManager)
            If Not objChildNode Is Nothing Then
                If mvareInstance Is Nothing Then
                    mvareInstance = New xEMRInstance
                End If
                mvareInstance.LoadXMLNode(objChildNode)
                objChildNode = Nothing
            Else
                mvareInstance = Nothing
            End If

            objChildNode = .SelectSingleNode("EMR:CreatedDate", NSManager)
            If Not objChildNode Is Nothing Then
                If mvareCreatedDate Is Nothing Then
                    mvareCreatedDate = New xEMRCreatedDate
                End If
                mvareCreatedDate.LoadXMLNode(objChildNode)
                objChildNode = Nothing
            Else
                mvareCreatedDate = Nothing
            End If

            objChildNode = .SelectSingleNode("EMR:CreatedBy", NSManager)
            If Not objChildNode Is Nothing Then
                If mvareCreatedBy Is Nothing Then
                    mvareCreatedBy = New xEMRCreatedBy
                End If
                mvareCreatedBy.LoadXMLNode(objChildNode)
                objChildNode = Nothing
            Else
                mvareCreatedBy = Nothing
            End If

            objChildNode = .SelectSingleNode("EMR:UpdatedDate", NSManager)
            If Not objChildNode Is Nothing Then
                If mvareUpdatedDate Is Nothing Then
                    mvareUpdatedDate = New xEMRUpdatedDate
                End If
                mvareUpdatedDate.LoadXMLNode(objChildNode)
                objChildNode = Nothing
            Else
                mvareUpdatedDate = Nothing
            End If

            objChildNode = .SelectSingleNode("EMR:UpdatedBy", NSManager)
            If Not objChildNode Is Nothing Then
                If mvareUpdatedBy Is Nothing Then
                    mvareUpdatedBy = New xEMRUpdatedBy
                End If
                mvareUpdatedBy.LoadXMLNode(objChildNode)
                objChildNode = Nothing
            Else
                mvareUpdatedBy = Nothing
            End If

            objChildNode = .SelectSingleNode("EMR:RunMode", NSManager)
            If Not objChildNode Is Nothing Then
                If mvareRunMode Is Nothing Then
                    mvareRunMode = New xEMRRunMode
                End If
                mvareRunMode.LoadXMLNode(objChildNode)
                objChildNode = Nothing
            Else
                mvareRunMode = Nothing
            End If

            objChildNode = .SelectSingleNode("EMR:ErrorStatus", NSManager)
            If Not objChildNode Is Nothing Then
                If mvareErrorStatus Is Nothing Then
                    mvareErrorStatus = New xEMRErrorStatus
                End If
                mvareErrorStatus.LoadXMLNode(objChildNode)
                objChildNode = Nothing
            Else
                mvareErrorStatus = Nothing
            End If

            objChildNode = .SelectSingleNode("EMR:ErrorMessage", NSManager)
            If Not objChildNode Is Nothing Then
                If mvareErrorMessage Is Nothing Then
                    mvareErrorMessage = New xEMRErrorMessage
                End If
                ' This is the last query. A loaded child element whose name is none of the
                ' twenty-five queried here is never read, and the next rebuild removes it.
                mvareErrorMessage.LoadXMLNode(objChildNode)
                objChildNode = Nothing
            Else
                mvareErrorMessage = Nothing
            End If

        End With

        objChildNodes = Nothing
        objChildNode = Nothing
    End Sub

    ''' <summary>
    ''' Attribute properties work on the root element directly and are untouched by GenerateXML.
    ''' GetAttribute returns an empty string, not Nothing, when the attribute is absent.
    ''' </summary>
    Public Property aID() As Object
        Get
            ' Every attribute getter calls InitElement, so reading an attribute on a new object
            ' creates an empty root as a side effect. An absent attribute reads back as an empty
            ' string.
            InitElement
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value As Object)
            InitElement
            ' Value is converted implicitly from Object to String, which Option Strict Off allows.
            mvarXMLElement.SetAttribute("ID", Value)
        End Set
    End Property

    ''' <summary>
    ''' Class, Alias, Key, Type, Subtype and href follow the same pattern as aID. Values are not
    ''' validated, and each lands on the root element, never on a child.
    ''' </summary>
    Public Property aClass() As Object
        Get
            InitElement
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal Value As Object)
            InitElement
            mvarXMLElement.SetAttribute("Class", Value)
        End Set
    End Property

    Public Property aAlias() As Object
        Get
            InitElement
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal Value As Object)
            InitElement
            mvarXMLElement.SetAttribute("Alias", Value)
        End Set
    End Property

    ''' <summary>
    ''' Key and KeyCase are independent attributes. Setting Key neither checks nor changes KeyCase.
    ''' </summary>
    Public Property aKey() As Object
        Get
            InitElement
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal Value As Object)
            InitElement
            mvarXMLElement.SetAttribute("Key", Value)
        End Set
    End Property

    ''' <summary>
    ''' The getter returns whatever is stored. That includes values written while validation was off
    ''' and values that came in through LoadXMLNode, which are never checked against the four names.
    ''' </summary>
    Public Property aKeyCase() As Object
        Get
            InitElement
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            ' InitElement runs before the check so that the error message below has an element
            ' whose LocalName it can read.
            InitElement

            ' Matching is on the whole value. Upper is accepted, but a value with a trailing
            ' space, such as "Upper ", falls to Case Else.
            Select Case Value
                ' Accepted values fall through to the assignment below with no further action.
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    ' An invalid value raises error 4 + vbObjectError only when mvarSTValidations
                    ' is True. Otherwise any value is written unchecked.
                    If mvarSTValidations = True Then
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, _
                        ".xEMRGetDocument.aKeyCase", "Invalid enumeration" _
                        + " value '" _
                        + Value + "'" + " for element " _
                        + mvarXMLElement.LocalName)
                    End If
            End Select

            ' This is reached for an accepted value, or for any value when validation is off. A
            ' raised error skips it and leaves the previous KeyCase in place.
            mvarXMLElement.SetAttribute("KeyCase", Value)
        End Set
    End Property

    Public Property aType() As Object
        Get
            InitElement
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal Value As Object)
            InitElement
            mvarXMLElement.SetAttribute("Type", Value)
        End Set
    End Property

    Public Property aSubtype() As Object
        Get
            InitElement
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal Value As Object)
            InitElement
            mvarXMLElement.SetAttribute("Subtype", Value)
        End Set
    End Property

    ''' <summary>
    ''' The attribute is named in lowercase, unlike the others. XML attribute names are
    ''' case-sensitive, so GetAttribute("HREF") would look up a different attribute.
    ''' </summary>
    Public Property ahref() As Object
        Get
            InitElement
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal Value As Object)
            InitElement
            mvarXMLElement.SetAttribute("href", Value)
        End Set
    End Property

    ''' <summary>
    ''' Reading this property creates an empty wrapper when none exists, so a plain read is enough
    ''' to make GenerateXML emit an empty DocumentID element. Assigning Nothing drops the element
    ''' from the next rebuild. Every e property below follows the same rule.
    ''' </summary>
    Public Property eDocumentID() As xEMRDocumentID
        Get
            ' The getter calls InitElement as well, so the root exists before any child wrapper is
            ' handed out.
            InitElement
            If mvareDocumentID Is Nothing Then
                mvareDocumentID = New xEMRDocumentID
            End If
            ' The same object comes back on every read until the setter replaces it or a load
            ' lacking DocumentID clears it. Callers may keep and edit it, and the edits appear at
            ' the next xmlNode read.
            eDocumentID = mvareDocumentID
        End Get
        Set(ByVal Value As xEMRDocumentID)
            ' InitElement runs even though only the field is stored, so the root element exists
            ' from the first assignment onward.
            InitElement
            ' Stored by reference, not copied. A wrapper assigned to two GetDocument objects is
            ' written into both, and edits made through any holder show up in each.
            mvareDocumentID = Value
        End Set
    End Property

    Public Property eDocumentTitle() As xEMRDocumentTitle
        Get
            InitElement
            If mvareDocumentTitle Is Nothing Then
                mvareDocumentTitle = New xEMRDocumentTitle
            End If
            eDocumentTitle = mvareDocumentTitle
        End Get
        Set(ByVal Value As xEMRDocumentTitle)
            InitElement
            mvareDocumentTitle = Value
        End Set
    End Property

    Public Property eDocumentType() As xEMRDocumentType
        Get
            InitElement
            If mvareDocumentType Is Nothing Then
                mvareDocumentType = New xEMRDocumentType
            End If
            eDocumentType = mvareDocumentType
        End Get
        Set(ByVal Value As xEMRDocumentType)
            InitElement
            ' Assigning an object here does not read it. Its content is taken only when
            ' GenerateXML next runs, so later edits before that read are included.
            mvareDocumentType = Value
        End Set
    End Property

    Public Property eDocumentCategory() As xEMRDocumentCategory
        Get
            InitElement
            If mvareDocumentCategory Is Nothing Then
                mvareDocumentCategory = New xEMRDocumentCategory
            End If
            eDocumentCategory = mvareDocumentCategory
        End Get
        Set(ByVal Value As xEMRDocumentCategory)
            InitElement
            mvareDocumentCategory = Value
        End Set
    End Property

    Public Property eMedicalRecordNumber() As xEMRMedicalRecordNumber
        Get
            InitElement
            If mvareMedicalRecordNumber Is Nothing Then
                mvareMedicalRecordNumber = New xEMRMedicalRecordNumber
            End If
            eMedicalRecordNumber = mvareMedicalRecordNumber
        End Get
        Set(ByVal Value As xEMRMedicalRecordNumber)
            InitElement
            mvareMedicalRecordNumber = Value
        End Set
    End Property

    Public Property ePatientName() As xEMRPatientName
        Get
            InitElement
            If mvarePatientName Is Nothing Then
                mvarePatientName = New xEMRPatientName
            End If
            ePatientName = mvarePatientName
        End Get
        Set(ByVal Value As xEMRPatientName)
            InitElement
            mvarePatientName = Value
        End Set
    End Property

    Public Property ePatientID() As xEMRPatientID
        Get
            InitElement
            If mvarePatientID Is Nothing Then
                mvarePatientID = New xEMRPatientID
            End If
            ePatientID = mvarePatientID
        End Get
        Set(ByVal Value As xEMRPatientID)
            InitElement
            ' Assigning Nothing clears only this field. The PatientID element disappears from the
            ' next xmlNode result while every other child stays.
            mvarePatientID = Value
        End Set
    End Property

    Public Property eProcedure() As xEMRProcedure
        Get
            InitElement
            If mvareProcedure Is Nothing Then
                mvareProcedure = New xEMRProcedure
            End If
            eProcedure = mvareProcedure
        End Get
        Set(ByVal Value As xEMRProcedure)
            InitElement
            mvareProcedure = Value
        End Set
    End Property

    Public Property eFirstName() As xEMRFirstName
        Get
            InitElement
            If mvareFirstName Is Nothing Then
                mvareFirstName = New xEMRFirstName
            End If
            eFirstName = mvareFirstName
        End Get
        Set(ByVal Value As xEMRFirstName)
            InitElement
            mvareFirstName = Value
        End Set
    End Property

    Public Property eLastName() As xEMRLastName
        Get
            InitElement
            If mvareLastName Is Nothing Then
                mvareLastName = New xEMRLastName
            End If
            eLastName = mvareLastName
        End Get
        Set(ByVal Value As xEMRLastName)
            InitElement
            mvareLastName = Value
        End Set
    End Property

    Public Property eMiddleName() As xEMRMiddleName
        Get
            InitElement
            If mvareMiddleName Is Nothing Then
                mvareMiddleName = New xEMRMiddleName
            End If
            eMiddleName = mvareMiddleName
        End Get
        Set(ByVal Value As xEMRMiddleName)
            InitElement
            mvareMiddleName = Value
        End Set
    End Property

    Public Property eDocumentProcedures() As xEMRDocumentProcedures
        Get
            InitElement
            If mvareDocumentProcedures Is Nothing Then
                mvareDocumentProcedures = New xEMRDocumentProcedures
            End If
            eDocumentProcedures = mvareDocumentProcedures
        End Get
        Set(ByVal Value As xEMRDocumentProcedures)
            InitElement
            mvareDocumentProcedures = Value
        End Set
    End Property

    Public Property eDocument() As xEMRDocument
        Get
            InitElement
            If mvareDocument Is Nothing Then
                mvareDocument = New xEMRDocument
            End If
            eDocument = mvareDocument
        End Get
        Set(ByVal Value As xEMRDocument)
            InitElement
            ' A later LoadXMLNode overwrites the assigned object in place if the loaded XML has a
            ' Document element, or drops it from this object if not.
            mvareDocument = Value
        End Set
    End Property

    Public Property eExtension() As xEMRExtension
        Get
            InitElement
            If mvareExtension Is Nothing Then
                mvareExtension = New xEMRExtension
            End If
            eExtension = mvareExtension
        End Get
        Set(ByVal Value As xEMRExtension)
            InitElement
            mvareExtension = Value
        End Set
    End Property

    Public Property eHasAudio() As xEMRHasAudio
        Get
            InitElement
            If mvareHasAudio Is Nothing Then
                mvareHasAudio = New xEMRHasAudio
            End If
            eHasAudio = mvareHasAudio
        End Get
        Set(ByVal Value As xEMRHasAudio)
            InitElement
            mvareHasAudio = Value
        End Set
    End Property

    Public Property eTranscription() As xEMRTranscription
        Get
            InitElement
            If mvareTranscription Is Nothing Then
                mvareTranscription = New xEMRTranscription
            End If
            eTranscription = mvareTranscription
        End Get
        Set(ByVal Value As xEMRTranscription)
            InitElement
            ' No check is made that the wrapper holds a valid transcription. GenerateXML copies
            ' whatever attributes and child nodes it has at rebuild time.
            mvareTranscription = Value
        End Set
    End Property

    Public Property eSignature() As xEMRSignature
        Get
            InitElement
            If mvareSignature Is Nothing Then
                mvareSignature = New xEMRSignature
            End If
            eSignature = mvareSignature
        End Get
        Set(ByVal Value As xEMRSignature)
            InitElement
            mvareSignature = Value
        End Set
    End Property

    Public Property eInstance() As xEMRInstance
        Get
            InitElement
            If mvareInstance Is Nothing Then
                mvareInstance = New xEMRInstance
            End If
            eInstance = mvareInstance
        End Get
        Set(ByVal Value As xEMRInstance)
            InitElement
            mvareInstance = Value
        End Set
    End Property

    ''' <summary>
    ''' With no access modifier, a property in a class defaults to Public, so these are as visible
    ''' as the ones above.
    ''' </summary>
    Property eCreatedDate() As xEMRCreatedDate
        Get
            InitElement
            If mvareCreatedDate Is Nothing Then
                mvareCreatedDate = New xEMRCreatedDate
            End If
            eCreatedDate = mvareCreatedDate
        End Get
        Set(ByVal Value As xEMRCreatedDate)
            InitElement
            ' As with the properties above, a read creates an empty wrapper that emits an empty
            ' CreatedDate element until it is given content.
            mvareCreatedDate = Value
        End Set
    End Property

    Property eCreatedBy() As xEMRCreatedBy
        Get
            InitElement
            If mvareCreatedBy Is Nothing Then
                mvareCreatedBy = New xEMRCreatedBy
            End If
            eCreatedBy = mvareCreatedBy
        End Get
        Set(ByVal Value As xEMRCreatedBy)
            InitElement
            mvareCreatedBy = Value
        End Set
    End Property

    Property eUpdatedDate() As xEMRUpdatedDate
        Get
            InitElement
            If mvareUpdatedDate Is Nothing Then
                mvareUpdatedDate = New xEMRUpdatedDate
            End If
            eUpdatedDate = mvareUpdatedDate
        End Get
        Set(ByVal Value As xEMRUpdatedDate)
            InitElement
            ' UpdatedDate is independent of CreatedDate. Setting one never fills, copies or
            ' compares the other.
            mvareUpdatedDate = Value
        End Set
    End Property

    Property eUpdatedBy() As xEMRUpdatedBy
        Get
            InitElement
            If mvareUpdatedBy Is Nothing Then
                mvareUpdatedBy = New xEMRUpdatedBy
            End If
            eUpdatedBy = mvareUpdatedBy
        End Get
        Set(ByVal Value As xEMRUpdatedBy)
            InitElement
            mvareUpdatedBy = Value
        End Set
    End Property

    Property eRunMode() As xEMRRunMode
        Get
            InitElement
            If mvareRunMode Is Nothing Then
                mvareRunMode = New xEMRRunMode
            End If
            eRunMode = mvareRunMode
        End Get
        Set(ByVal Value As xEMRRunMode)
            InitElement
            ' The wrapper is written without inspecting its value. Any meaning given to RunMode
            ' lies outside this class.
            mvareRunMode = Value
        End Set
    End Property

    Property eErrorStatus() As xEMRErrorStatus
        Get
            InitElement
            If mvareErrorStatus Is Nothing Then
                mvareErrorStatus = New xEMRErrorStatus
            End If
            eErrorStatus = mvareErrorStatus
        End Get
        Set(ByVal Value As xEMRErrorStatus)
            InitElement
            ' ErrorStatus and ErrorMessage are stored separately. Setting one does not create,
            ' clear or check the other.
            mvareErrorStatus = Value
        End Set
    End Property

    Property eErrorMessage() As xEMRErrorMessage
        Get
            InitElement
            If mvareErrorMessage Is Nothing Then
                mvareErrorMessage = New xEMRErrorMessage
            End If
            eErrorMessage = mvareErrorMessage
        End Get
        Set(ByVal Value As xEMRErrorMessage)
            InitElement
            ' Assigning Nothing after a load drops ErrorMessage from the next xmlNode, even though
            ' the loaded XML contained it. The loaded element is removed by the rebuild, not kept.
            mvareErrorMessage = Value
        End Set
    End Property

End Class
