Imports System.Xml

Public Class xEMRGetClause
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    Private mvarXMLElement As XmlElement
    Private mvarXMLDOM As XmlDocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer
    Private mvareName As xEMRName
    Private mvareProcedure As xEMRProcedure
    Private mvareCategory As xEMRCategory
    Private mvareContent As xEMRContent
    Private mvareInstance As xEMRInstance
    Private mvareCreatedDate As xEMRCreatedDate
    Private mvareCreatedBy As xEMRCreatedBy
    Private mvareUpdatedDate As xEMRUpdatedDate
    Private mvareUpdatedBy As xEMRUpdatedBy
    Private mvareRunMode As xEMRRunMode
    Private mvareErrorStatus As xEMRErrorStatus
    Private mvareErrorMessage As xEMRErrorMessage
    Private mvareQuery As xEMRQuery

    Public ReadOnly Property ClsNamespace As String
        Get
            ClsNamespace = mvarClsNamespace
        End Get
    End Property
    Public ReadOnly Property NamespacePrefix As String
        Get
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property

    ''' <summary>
    ''' Creates the root element on first use and makes it this document's element. Later calls do
    ''' nothing while mvarXMLElement is set. Every attribute and child accessor calls this first, so
    ''' none of them works on Nothing.
    ''' </summary>
    Private Sub InitElement()
        If (mvarXMLElement Is Nothing) Then
            ' With an empty prefix the element gets an unqualified name. Otherwise it is
            ' prefix:name, which is "EMR:GetClause" with the constructor's values.
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = CType(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace), xml.XmlElement)
            Else
                mvarXMLElement = CType(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace), xml.XmlElement)
            End If
            ' A document takes a single element, so this relies on mvarXMLElement being Nothing
            ' only while the document has no element. LoadXMLNode and LoadNodes keep the two in
            ' step.
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    ''' <summary>
    ''' Every read rebuilds the children from the child objects and returns the same element
    ''' instance each time.
    ''' </summary>
    Public ReadOnly Property xmlNode() As xml.XmlElement
        Get
            Call GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Replaces the whole content with a deep import of objXMLNode, then refreshes the child
    ''' objects from it. It returns False instead of throwing on any exception, and by then the old
    ''' element may already have been removed. Passing Nothing leaves the document with no element.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As xml.XmlNode) As Boolean
        Try
            With mvarXMLDOM
                ' The old element goes first because an XmlDocument can hold only one document
                ' element.
                If Not (.DocumentElement Is Nothing) Then
                    .RemoveChild(.DocumentElement)
                End If
                If Not (objXMLNode Is Nothing) Then
                    ' ImportNode copies the node into this document with all descendants. The
                    ' caller's node is neither moved nor changed.
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If
                ' LoadNodes repoints mvarXMLElement at the imported element and fills the child
                ' objects from it.
                Call LoadNodes()
            End With
            LoadXMLNode = True
        Catch ex As Exception
            LoadXMLNode = False
        End Try
    End Function

    ''' <summary>
    ''' The "EMR" prefix set here matches the literal "EMR:" used for the child names in GenerateXML
    ''' and in the LoadNodes queries. Those do not read mvarNamespacePrefix, so changing the prefix
    ''' here renames only the root element.
    ''' </summary>
    Public Sub New()
        Call InitDOM()
        mvarNamespacePrefix = "EMR"
        ' mvarNamespace holds the same URI as mvarClsNamespace, but only mvarClsNamespace is used
        ' when the element is created.
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "GetClause"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New xml.XmlDocument()
    End Sub

    ''' <summary>
    ''' Rebuilds this element's children from the child objects on every call, so the DOM is only a
    ''' snapshot. Any element added to mvarXMLElement directly, for instance through the node
    ''' returned by xmlNode, is discarded the next time xmlNode is read.
    ''' </summary>
    Private Sub GenerateXML()

        Call InitElement()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
        ' Check for deleted child nodes:
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
        Dim colNodes = mvarXMLElement.SelectNodes("./*")
        Dim oNode As xml.XmlNode
        Dim oChildNode As xml.XmlNode
        Dim oAttr As Xml.XmlAttribute
        For Each oNode In colNodes
            mvarXMLElement.RemoveChild(oNode)
        Next
        colNodes = Nothing

        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
        ' Create a child Node for each instance of a subordinate class
        ' For single instance subordinate classes:
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
        If Not (mvareName Is Nothing) Then
            ' The order of these blocks sets the order of the child elements in the output: Name,
            ' Procedure, Category, Content, Instance, CreatedDate, CreatedBy, UpdatedDate,
            ' UpdatedBy, RunMode, ErrorStatus, ErrorMessage, Query. A child left as Nothing is
            ' omitted. Each wrapper element is named with the literal "EMR:" prefix, but its
            ' namespace comes from the child's ClsNamespace.
            Dim oNewNode As xml.XmlNode
            With mvarXMLDOM
                'Name is an element collection that contains name-value pairs.  In a name-value pair the name is an event-activity code assigned by the Provider
                oNewNode = mvarXMLElement.AppendChild(.CreateNode(xml.XmlNodeType.Element, "EMR:Name", mvareName.ClsNamespace))
                For Each oAttr In mvareName.xmlNode.Attributes
                    oNewNode.Attributes.SetNamedItem(oAttr.Clone)
                Next

                ' Append child nodes of any included XML to new node.
                For Each oChildNode In mvareName.xmlNode.ChildNodes
                    ' The child's nodes belong to the child object's own document, so they are
                    ' cloned and imported into this one before appending. XmlNode.AppendChild
                    ' rejects a node owned by another document. Because these are copies, later
                    ' edits to a child object only show after the next read of xmlNode.
                    oNewNode.AppendChild(.ImportNode(oChildNode.CloneNode(True), True))
                Next
                oNewNode = Nothing
            End With
        End If
        If Not (mvareProcedure Is Nothing) Then
            Dim oNewNode As xml.XmlNode
            With mvarXMLDOM
                'Procedure is an element used to identify the Procedure.
                oNewNode = mvarXMLElement.AppendChild(.CreateNode(xml.XmlNodeType.Element, "EMR:Procedure", mvareProcedure.ClsNamespace))
                For Each oAttr In mvareProcedure.xmlNode.Attributes
                    oNewNode.Attributes.SetNamedItem(oAttr.Clone)
                Next

                ' Append child nodes of any included XML to new node.
                For Each oChildNode In mvareProcedure.xmlNode.ChildNodes
                    oNewNode.AppendChild(.ImportNode(oChildNode.CloneNode(True), True))
                Next
                oNewNode = Nothing
            End With
        End If
        If Not (mvareCategory Is Nothing) Then
            Dim oNewNode As xml.XmlNode
            With mvarXMLDOM
                'Category is an element used to identify the type of clause being requested
                oNewNode = mvarXMLElement.AppendChild(.CreateNode(xml.XmlNodeType.Element, "EMR:Category", mvareCategory.ClsNamespace))
                For Each oAttr In mvareCategory.xmlNode.Attributes
                    oNewNode.Attributes.SetNamedItem(oAttr.Clone)
                Next

                ' Append child nodes of any included XML to new node.
                For Each oChildNode In mvareCategory.xmlNode.ChildNodes
                    oNewNode.AppendChild(.ImportNode(oChildNode.CloneNode(True), True))
                Next
                oNewNode = Nothing
            End With
        End If
        If Not (mvareContent Is Nothing) Then
            Dim oNewNode As xml.XmlNode
            With mvarXMLDOM
                'Content is an element that contains the text of the clause
                oNewNode = mvarXMLElement.AppendChild(.CreateNode(xml.XmlNodeType.Element, "EMR:Content", mvareContent.ClsNamespace))
                For Each oAttr In mvareContent.xmlNode.Attributes
                    oNewNode.Attributes.SetNamedItem(oAttr.Clone)
                Next

                ' Append child nodes of any included XML to new node.
                For Each oChildNode In mvareContent.xmlNode.ChildNodes
                    oNewNode.AppendChild(.ImportNode(oChildNode.CloneNode(True), True))
                Next
                oNewNode = Nothing
            End With
        End If
        If Not (mvareInstance Is Nothing) Then
            Dim oNewNode As xml.XmlNode
            With mvarXMLDOM
                'The instance classes contain the markups for variable fillin and fillout blanks
                oNewNode = mvarXMLElement.AppendChild(.CreateNode(xml.XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
                For Each oAttr In mvareInstance.xmlNode.Attributes
                    oNewNode.Attributes.SetNamedItem(oAttr.Clone)
                Next

                ' Append child nodes of any included XML to new node.
                For Each oChildNode In mvareInstance.xmlNode.ChildNodes
                    oNewNode.AppendChild(.ImportNode(oChildNode.CloneNode(True), True))
                Next
                oNewNode = Nothing
            End With
        End If
        If Not (mvareCreatedDate Is Nothing) Then
            Dim oNewNode As xml.XmlNode
            With mvarXMLDOM
                'CreatedDate is an element used to record the Date and Time of the creation of the patient record.
                oNewNode = mvarXMLElement.AppendChild(.CreateNode(xml.XmlNodeType.Element, "EMR:CreatedDate", mvareCreatedDate.ClsNamespace))
                For Each oAttr In mvareCreatedDate.xmlNode.Attributes
                    oNewNode.Attributes.SetNamedItem(oAttr.Clone)
                Next

                ' Append child nodes of any included XML to new node.
                For Each oChildNode In mvareCreatedDate.xmlNode.ChildNodes
                    oNewNode.AppendChild(.ImportNode(oChildNode.CloneNode(True), True))
                Next
                oNewNode = Nothing
            End With
        End If
        If Not (mvareCreatedBy Is Nothing) Then
            Dim oNewNode As xml.XmlNode
            With mvarXMLDOM
                'CreatedBy is an element used to record the author of the patient record.  Typically this is the patient, physician or other provider.
                oNewNode = mvarXMLElement.AppendChild(.CreateNode(xml.XmlNodeType.Element, "EMR:CreatedBy", mvareCreatedBy.ClsNamespace))
                For Each oAttr In mvareCreatedBy.xmlNode.Attributes
                    oNewNode.Attributes.SetNamedItem(oAttr.Clone)
                Next

                ' Append child nodes of any included XML to new node.
                For Each oChildNode In mvareCreatedBy.xmlNode.ChildNodes
                    oNewNode.AppendChild(.ImportNode(oChildNode.CloneNode(True), True))
                Next
                oNewNode = Nothing
            End With
        End If
        If Not (mvareUpdatedDate Is Nothing) Then
            Dim oNewNode As xml.XmlNode
            With mvarXMLDOM
                'UpdatedDate is the Date and Time that the patient record was updated.
                oNewNode = mvarXMLElement.AppendChild(.CreateNode(xml.XmlNodeType.Element, "EMR:UpdatedDate", mvareUpdatedDate.ClsNamespace))
                For Each oAttr In mvareUpdatedDate.xmlNode.Attributes
                    oNewNode.Attributes.SetNamedItem(oAttr.Clone)
                Next

                ' Append child nodes of any included XML to new node.
                For Each oChildNode In mvareUpdatedDate.xmlNode.ChildNodes
                    oNewNode.AppendChild(.ImportNode(oChildNode.CloneNode(True), True))
                Next
                oNewNode = Nothing
            End With
        End If
        If Not (mvareUpdatedBy Is Nothing) Then
            Dim oNewNode As xml.XmlNode
            With mvarXMLDOM
                'UpdatedBy is an element used to record the author of the updates; this is typically either the Patient, the Provider or an assistant.
                oNewNode = mvarXMLElement.AppendChild(.CreateNode(xml.XmlNodeType.Element, "EMR:UpdatedBy", mvareUpdatedBy.ClsNamespace))
                For Each oAttr In mvareUpdatedBy.xmlNode.Attributes
                    oNewNode.Attributes.SetNamedItem(oAttr.Clone)
                Next

                ' Append child nodes of any included XML to new node.
                For Each oChildNode In mvareUpdatedBy.xmlNode.ChildNodes
                    oNewNode.AppendChild(.ImportNode(oChildNode.CloneNode(True), True))
                Next
                oNewNode = Nothing
            End With
        End If
        If Not (mvareRunMode Is Nothing) Then
            Dim oNewNode As xml.XmlNode
            With mvarXMLDOM
                'RunMode is an element used to record the of the store, update or request process.  Typically these are test, production, development or other.
                oNewNode = mvarXMLElement.AppendChild(.CreateNode(xml.XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
                For Each oAttr In mvareRunMode.xmlNode.Attributes
                    oNewNode.Attributes.SetNamedItem(oAttr.Clone)
                Next

                ' Append child nodes of any included XML to new node.
                For Each oChildNode In mvareRunMode.xmlNode.ChildNodes
                    oNewNode.AppendChild(.ImportNode(oChildNode.CloneNode(True), True))
                Next
                oNewNode = Nothing
            End With
        End If
        If Not (mvareErrorStatus Is Nothing) Then
            Dim oNewNode As xml.XmlNode
            With mvarXMLDOM
                'ErrorStatus is an element used to indicate the systems classification of how the request was processed.
                oNewNode = mvarXMLElement.AppendChild(.CreateNode(xml.XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
                For Each oAttr In mvareErrorStatus.xmlNode.Attributes
                    oNewNode.Attributes.SetNamedItem(oAttr.Clone)
                Next

                ' Append child nodes of any included XML to new node.
                For Each oChildNode In mvareErrorStatus.xmlNode.ChildNodes
                    oNewNode.AppendChild(.ImportNode(oChildNode.CloneNode(True), True))
                Next
                oNewNode = Nothing
            End With
        End If
        If Not (mvareErrorMessage Is Nothing) Then
            Dim oNewNode As xml.XmlNode
            With mvarXMLDOM
                'ErrorMessage is an element used to tag a text description of any Error encountered during processing of the request.
                oNewNode = mvarXMLElement.AppendChild(.CreateNode(xml.XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
                For Each oAttr In mvareErrorMessage.xmlNode.Attributes
                    oNewNode.Attributes.SetNamedItem(oAttr.Clone)
                Next

                ' Append child nodes of any included XML to new node.
                For Each oChildNode In mvareErrorMessage.xmlNode.ChildNodes
                    oNewNode.AppendChild(.ImportNode(oChildNode.CloneNode(True), True))
                Next
                oNewNode = Nothing
            End With
        End If
        If Not (mvareQuery Is Nothing) Then
            Dim oNewNode As xml.XmlNode
            With mvarXMLDOM
                'This element provides a method that can be used by the subscriber to provide a structured query text that can be used to search for applicable alerts.  If a payload schema is provided that contains the query parameters encoded in a structured schema.  However, since it is likely that no such schema would be available, then the query can be passed as content for this element instead of a separate payload.  In either case, the structure of the query itself will be left to the recipient.
                oNewNode = mvarXMLElement.AppendChild(.CreateNode(xml.XmlNodeType.Element, "EMR:Query", mvareQuery.ClsNamespace))
                For Each oAttr In mvareQuery.xmlNode.Attributes
                    oNewNode.Attributes.SetNamedItem(oAttr.Clone)
                Next

                ' Append child nodes of any included XML to new node.
                For Each oChildNode In mvareQuery.xmlNode.ChildNodes
                    oNewNode.AppendChild(.ImportNode(oChildNode.CloneNode(True), True))
                Next
                oNewNode = Nothing
            End With
        End If
        oChildNode = Nothing
        oAttr = Nothing
    End Sub

    ''' <summary>
    ''' Maps each known child element onto its child object. A child object is created only when its
    ''' element is present, and an existing object is reused and reloaded. An object whose element
    ''' is absent is dropped, so loading clears children that were set or loaded before.
    ''' </summary>
    Private Sub LoadNodes()
        ' This must run before the queries because LoadXMLNode has just replaced the document
        ' element. Every accessor works on mvarXMLElement afterwards, so without this they would
        ' keep writing to the removed element.
        mvarXMLElement = mvarXMLDOM.DocumentElement
        Dim oNode As xml.XmlNode
        Dim colNodes As XmlNodeList
        With mvarXMLElement
            ' Only the first element of each name is read, and further duplicates are ignored. The
            ' "EMR" prefix in the query is resolved through NSManager, not through whatever prefix
            ' the loaded document uses.
            oNode = .SelectSingleNode("EMR:Name", NSManager)
            If Not (oNode Is Nothing) Then
                If mvareName Is Nothing Then
                    mvareName = New xEMRName()
                End If
                Call mvareName.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareName = Nothing
            End If
            oNode = .SelectSingleNode("EMR:Procedure", NSManager)
            If Not (oNode Is Nothing) Then
                If mvareProcedure Is Nothing Then
                    mvareProcedure = New xEMRProcedure()
                End If
                Call mvareProcedure.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareProcedure = Nothing
            End If
            oNode = .SelectSingleNode("EMR:Category", NSManager)
            If Not (oNode Is Nothing) Then
                If mvareCategory Is Nothing Then
                    mvareCategory = New xEMRCategory()
                End If
                Call mvareCategory.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareCategory = Nothing
            End If
            oNode = .SelectSingleNode("EMR:Content", NSManager)
            If Not (oNode Is Nothing) Then
                If mvareContent Is Nothing Then
                    mvareContent = New xEMRContent()
                End If
                Call mvareContent.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareContent = Nothing
            End If
            oNode = .SelectSingleNode("EMR:Instance", NSManager)
            If Not (oNode Is Nothing) Then
                If mvareInstance Is Nothing Then
                    mvareInstance = New xEMRInstance()
                End If
                Call mvareInstance.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareInstance = Nothing
            End If
            oNode = .SelectSingleNode("EMR:CreatedDate", NSManager)
            If Not (oNode Is Nothing) Then
                If mvareCreatedDate Is Nothing Then
                    mvareCreatedDate = New xEMRCreatedDate()
                End If
                Call mvareCreatedDate.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareCreatedDate = Nothing
            End If
            oNode = .SelectSingleNode("EMR:CreatedBy", NSManager)
            If Not (oNode Is Nothing) Then
                If mvareCreatedBy Is Nothing Then
                    mvareCreatedBy = New xEMRCreatedBy()
                End If
                Call mvareCreatedBy.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareCreatedBy = Nothing
            End If
            oNode = .SelectSingleNode("EMR:UpdatedDate", NSManager)
            If Not (oNode Is Nothing) Then
                If mvareUpdatedDate Is Nothing Then
                    mvareUpdatedDate = New xEMRUpdatedDate()
                End If
                Call mvareUpdatedDate.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareUpdatedDate = Nothing
            End If
            oNode = .SelectSingleNode("EMR:UpdatedBy", NSManager)
            If Not (oNode Is Nothing) Then
                If mvareUpdatedBy Is Nothing Then
                    mvareUpdatedBy = New xEMRUpdatedBy()
                End If
                Call mvareUpdatedBy.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareUpdatedBy = Nothing
            End If
            oNode = .SelectSingleNode("EMR:RunMode", NSManager)
            If Not (oNode Is Nothing) Then
                If mvareRunMode Is Nothing Then
                    mvareRunMode = New xEMRRunMode()
                End If
                Call mvareRunMode.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareRunMode = Nothing
            End If
            oNode = .SelectSingleNode("EMR:ErrorStatus", NSManager)
            If Not (oNode Is Nothing) Then
                If mvareErrorStatus Is Nothing Then
                    mvareErrorStatus = New xEMRErrorStatus()
                End If
                Call mvareErrorStatus.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareErrorStatus = Nothing
            End If
            oNode = .SelectSingleNode("EMR:ErrorMessage", NSManager)
            If Not (oNode Is Nothing) Then
                If mvareErrorMessage Is Nothing Then
                    mvareErrorMessage = New xEMRErrorMessage()
                End If
                Call mvareErrorMessage.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareErrorMessage = Nothing
            End If
            oNode = .SelectSingleNode("EMR:Query", NSManager)
            If Not (oNode Is Nothing) Then
                If mvareQuery Is Nothing Then
                    mvareQuery = New xEMRQuery()
                End If
                Call mvareQuery.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareQuery = Nothing
            End If
        End With
        colNodes = Nothing
        oNode = Nothing
    End Sub
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    ' aID - ID Attribute
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    Public Property aID() As Object
        Get
            ' Reading an attribute also creates the root element if it does not exist yet.
            ' GetAttribute returns an empty string, not Nothing, when the attribute is absent, so
            ' "absent" and "set to empty" read the same. This holds for every attribute property
            ' below.
            Call InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("ID", Value)
        End Set
    End Property

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    ' aClass - Class Attribute
    ' Class of this instance of a specific markup, for example CLASS="CHECKED" is used to indicate a checked CheckBox
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    Public Property aClass() As Object
        Get
            Call InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Class", Value)
        End Set
    End Property

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    ' aAlias - Alias Attribute
    ' This is an indentifier that can be used by an application in their own processing that is not used by IntelliContract.  For example, when displaying markups in a WYSIWYG text entry box, the provider may want to display both the key and the description.
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    Public Property aAlias() As Object
        Get
            Call InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Alias", Value)
        End Set
    End Property

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    ' aKey - Key Attribute
    ' A Letter, or a number or alphanumeric string used for indexing selective processing (within IntelliContract), usually paired with Lookup table
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    Public Property aKey() As Object
        Get
            Call InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Key", Value)
        End Set
    End Property

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    ' aKeyCase - KeyCase Attribute
    ' Indicates that the markup KEY field defined in Lookups will be converted following the specified convention before processing.
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    Public Property aKeyCase() As Object
        Get
            Call InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(Value As Object)
            Call InitElement()
            ' Title, Lower, Upper and Mixed are the listed values. Anything else raises an error
            ' only when mvarSTValidations is set. Without it the value is stored unchecked.
            Select Case Value
                Case "Title"
                'Do Nothing
                Case "Lower"
                'Do Nothing
                Case "Upper"
                'Do Nothing
                Case "Mixed"
                'Do Nothing
                Case Else
                    If mvarSTValidations Then
                        ' Err.Raise leaves the setter at this point, so a rejected value is never
                        ' written to the attribute.
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGetClause.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select
            mvarXMLElement.SetAttribute("KeyCase", Value)
        End Set
    End Property

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    ' aType - Type Attribute
    ' Type of blank
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    Public Property aType() As Object
        Get
            Call InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Type", Value)
        End Set
    End Property

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    ' aSubtype - Subtype Attribute
    ' Type of blank
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    Public Property aSubtype() As Object
        Get
            Call InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Subtype", Value)
        End Set
    End Property

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    ' ahref - href Attribute
    ' URL pointing to a markup reference table
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    Public Property ahref() As Object
        Get
            Call InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("href", Value)
        End Set
    End Property

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    ' eName -
    ' Defined attributes: None
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    Public Property eName() As xEMRName
        Get
            ' The getter creates an empty child object on first read. Merely reading eName
            ' therefore makes an empty Name element appear in the next xmlNode output. Assign
            ' Nothing to drop it.
            Call InitElement()
            If mvareName Is Nothing Then
                'Create new xEMRName element
                mvareName = New xEMRName()
            End If
            eName = mvareName
        End Get
        Set(Value As xEMRName)
            Call InitElement()
            ' The object is kept by reference. Changes made to it after assignment appear the next
            ' time xmlNode is read.
            mvareName = Value
        End Set
    End Property
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    ' eProcedure -
    ' Defined attributes: None
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    Public Property eProcedure() As xEMRProcedure
        Get
            ' As with eName, reading this creates an empty Procedure element in the next output.
            Call InitElement()
            If mvareProcedure Is Nothing Then
                'Create new xEMRProcedure element
                mvareProcedure = New xEMRProcedure()
            End If
            eProcedure = mvareProcedure
        End Get
        Set(Value As xEMRProcedure)
            Call InitElement()
            mvareProcedure = Value
        End Set
    End Property
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    ' eCategory -
    ' Defined attributes: None
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    Public Property eCategory() As xEMRCategory
        Get
            ' As with eName, reading this creates an empty Category element in the next output.
            Call InitElement()
            If mvareCategory Is Nothing Then
                'Create new xEMRCategory element
                mvareCategory = New xEMRCategory()
            End If
            eCategory = mvareCategory
        End Get
        Set(Value As xEMRCategory)
            Call InitElement()
            mvareCategory = Value
        End Set
    End Property
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    ' eContent -
    ' Defined attributes: None
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    Public Property eContent() As xEMRContent
        Get
            ' As with eName, reading this creates an empty Content element in the next output.
            Call InitElement()
            If mvareContent Is Nothing Then
                'Create new xEMRContent element
                mvareContent = New xEMRContent()
            End If
            eContent = mvareContent
        End Get
        Set(Value As xEMRContent)
            Call InitElement()
            mvareContent = Value
        End Set
    End Property
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    ' eInstance -
    ' Defined attributes: None
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    Public Property eInstance() As xEMRInstance
        Get
            ' As with eName, reading this creates an empty Instance element in the next output.
            Call InitElement()
            If mvareInstance Is Nothing Then
                'Create new xEMRInstance element
                mvareInstance = New xEMRInstance()
            End If
            eInstance = mvareInstance
        End Get
        Set(Value As xEMRInstance)
            Call InitElement()
            mvareInstance = Value
        End Set
    End Property
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    ' eCreatedDate -
    ' Defined attributes: None
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    Public Property eCreatedDate() As xEMRCreatedDate
        Get
            ' As with eName, reading this creates an empty CreatedDate element in the next output.
            Call InitElement()
            If mvareCreatedDate Is Nothing Then
                'Create new xEMRCreatedDate element
                mvareCreatedDate = New xEMRCreatedDate()
            End If
            eCreatedDate = mvareCreatedDate
        End Get
        Set(Value As xEMRCreatedDate)
            Call InitElement()
            mvareCreatedDate = Value
        End Set
    End Property
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    ' eCreatedBy -
    ' Defined attributes: None
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    Public Property eCreatedBy() As xEMRCreatedBy
        Get
            ' As with eName, reading this creates an empty CreatedBy element in the next output.
            Call InitElement()
            If mvareCreatedBy Is Nothing Then
                'Create new xEMRCreatedBy element
                mvareCreatedBy = New xEMRCreatedBy()
            End If
            eCreatedBy = mvareCreatedBy
        End Get
        Set(Value As xEMRCreatedBy)
            Call InitElement()
            mvareCreatedBy = Value
        End Set
    End Property
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    ' eUpdatedDate -
    ' Defined attributes: None
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    Public Property eUpdatedDate() As xEMRUpdatedDate
        Get
            ' As with eName, reading this creates an empty UpdatedDate element in the next output.
            Call InitElement()
            If mvareUpdatedDate Is Nothing Then
                'Create new xEMRUpdatedDate element
                mvareUpdatedDate = New xEMRUpdatedDate()
            End If
            eUpdatedDate = mvareUpdatedDate
        End Get
        Set(Value As xEMRUpdatedDate)
            Call InitElement()
            mvareUpdatedDate = Value
        End Set
    End Property
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    ' eUpdatedBy -
    ' Defined attributes: None
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    Public Property eUpdatedBy() As xEMRUpdatedBy
        Get
            ' As with eName, reading this creates an empty UpdatedBy element in the next output.
            Call InitElement()
            If mvareUpdatedBy Is Nothing Then
                'Create new xEMRUpdatedBy element
                mvareUpdatedBy = New xEMRUpdatedBy()
            End If
            eUpdatedBy = mvareUpdatedBy
        End Get
        Set(Value As xEMRUpdatedBy)
            Call InitElement()
            mvareUpdatedBy = Value
        End Set
    End Property
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    ' eRunMode -
    ' Defined attributes: None
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    Public Property eRunMode() As xEMRRunMode
        Get
            ' As with eName, reading this creates an empty RunMode element in the next output.
            Call InitElement()
            If mvareRunMode Is Nothing Then
                'Create new xEMRRunMode element
                mvareRunMode = New xEMRRunMode()
            End If
            eRunMode = mvareRunMode
        End Get
        Set(Value As xEMRRunMode)
            Call InitElement()
            mvareRunMode = Value
        End Set
    End Property
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    ' eErrorStatus -
    ' Defined attributes: None
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    Public Property eErrorStatus() As xEMRErrorStatus
        Get
            ' As with eName, reading this creates an empty ErrorStatus element in the next output.
            Call InitElement()
            If mvareErrorStatus Is Nothing Then
                'Create new xEMRErrorStatus element
                mvareErrorStatus = New xEMRErrorStatus()
            End If
            eErrorStatus = mvareErrorStatus
        End Get
        Set(Value As xEMRErrorStatus)
            Call InitElement()
            mvareErrorStatus = Value
        End Set
    End Property
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    ' eErrorMessage -
    ' Defined attributes: None
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    Public Property eErrorMessage() As xEMRErrorMessage
        Get
            ' As with eName, reading this creates an empty ErrorMessage element in the next
            ' output.
            Call InitElement()
            If mvareErrorMessage Is Nothing Then
                'Create new xEMRErrorMessage element
                mvareErrorMessage = New xEMRErrorMessage()
            End If
            eErrorMessage = mvareErrorMessage
        End Get
        Set(Value As xEMRErrorMessage)
            Call InitElement()
            mvareErrorMessage = Value
        End Set
    End Property
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    ' eQuery -
    ' Defined attributes: None
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~'
    Public Property eQuery() As xEMRQuery
        Get
            ' As with eName, reading this creates an empty Query element in the next output.
            Call InitElement()
            If mvareQuery Is Nothing Then
                'Create new xEMRQuery element
                mvareQuery = New xEMRQuery()
            End If
            eQuery = mvareQuery
        End Get
        Set(Value As xEMRQuery)
            Call InitElement()
            ' Assigning Nothing removes the Query element from the next output. The same holds for
            ' every child property above.
            mvareQuery = Value
        End Set
    End Property
End Class
