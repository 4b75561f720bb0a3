''' <summary>
''' Wraps one XML request element, held in its own XmlDocument, and maps it to string attributes and
''' typed child objects. Loading goes through LoadXMLNode, which swaps the document's root for an
''' imported copy and lets LoadNodes pass each recognised child element to a child object. Output
''' goes the other way: each read of xmlNode makes GenerateXML strip the element's child elements
''' and rebuild one for every child object that is not Nothing. Attributes live directly on the
''' element and survive that rebuild. InitElement creates the element lazily on first attribute
''' access, first child-property access or first output.
''' </summary>
Public Class xQueryRequest

    ''' <summary>
    ''' Decides in InitElement whether the root name is qualified; the constructor sets it, so the
    ''' qualified branch is the one normally taken.
    ''' </summary>
    Dim mvarNamespacePrefix As String

    Dim mvarNamespace As String

    Dim mvarClsNamespace As String

    Dim mvarClsSchemaName As String

    ''' <summary>
    ''' Root element, Nothing until InitElement creates it or LoadNodes points it at a loaded
    ''' document element; every attribute property reads and writes this node.
    ''' </summary>
    Dim mvarXMLElement As System.Xml.XmlElement

    ''' <summary>
    ''' Owns the root and every node GenerateXML creates, so nodes taken from child objects must be
    ''' imported into it before they are appended.
    ''' </summary>
    Dim mvarXMLDOM As System.Xml.XmlDocument

    Dim mvarIsEmpty As Boolean

    Dim iStatus As Integer

    ''' <summary>
    ''' Each of these child objects, while not Nothing, yields exactly one child element on the next
    ''' GenerateXML; a field set to Nothing leaves that element out.
    ''' </summary>
    Dim mvareType As xQueryType

    Dim mvareGetRecords As xQueryGetRecords

    Dim mvareStart As xQueryStart

    Dim mvarePage As xQueryPage

    Dim mvareBeginDate As xQueryBeginDate

    Dim mvareEndDate As xQueryEndDate

    Dim mvareSeeds As xQuerySeeds

    ''' <summary>
    ''' Namespace URI given to the root element when InitElement creates it.
    ''' </summary>
    ReadOnly Property ClsNamespace As String
        Get
            Return mvarClsNamespace
        End Get
    End Property

    ReadOnly Property NamespacePrefix As String
        Get
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property

    Private Sub InitElement()
        ' Runs only while no root exists, so repeated calls from the properties keep returning the
        ' same element.
        If (mvarXMLElement Is Nothing) = True Then
            If mvarNamespacePrefix = "" Then
                ' With an empty prefix the name is unqualified; with the constructor's values the
                ' else branch builds the name "Query:Request".
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If

            ' Appending makes the element the document element; XmlDocument allows only one, so
            ' this depends on mvarXMLElement being Nothing only when the document has no root.
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    ''' <summary>
    ''' Every read rebuilds the children, so edits to child objects made since an earlier read show
    ''' up; the element returned is the live one owned by mvarXMLDOM, not a copy.
    ''' </summary>
    ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            GenerateXML()
            Return mvarXMLElement
        End Get
    End Property

    Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
        Try
            With mvarXMLDOM
                ' The old root must go first because the document cannot hold a second document
                ' element.
                If Not (.DocumentElement Is Nothing) Then
                    .RemoveChild(.DocumentElement)
                End If

                If Not (objXMLNode Is Nothing) Then
                    ' ImportNode with deep set copies the whole subtree into this document,
                    ' leaving the caller's node and its document untouched.
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If

                ' LoadNodes re-points mvarXMLElement at the new root and refreshes the child
                ' objects from it.
                LoadNodes()
            End With

            LoadXMLNode = True
        Catch ex As Exception
            ' Any exception ends in False. With Nothing as input, the old root is already removed,
            ' LoadNodes then works on a Nothing element, and the call returns False.
            LoadXMLNode = False
        End Try
    End Function

    ''' <summary>
    ''' Only names are set here; no element exists until the first property access or xmlNode read
    ''' calls InitElement.
    ''' </summary>
    Sub New()
        InitDOM()

        mvarNamespacePrefix = "Query"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/"
        mvarClsSchemaName = "Request"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New System.Xml.XmlDocument
    End Sub

    Private Sub GenerateXML()
        ' Ensures a root exists, so xmlNode works on a new instance with no attributes or children
        ' set.
        InitElement()

        'nuke all data in the element

        Dim cNodes As System.Xml.XmlNodeList = mvarXMLElement.SelectNodes("./*")
        Dim oNode As System.Xml.XmlNode
        For Each oNode In cNodes
            mvarXMLElement.RemoveChild(oNode)
        Next
        cNodes = Nothing

        Dim Element As System.Xml.XmlNode
        Dim ChildElement As System.Xml.XmlNode

        'create and append sub nodes, and copy over attributes

        Dim Attribute As System.Xml.XmlAttribute

        ' The order of these blocks fixes the output order: Type, GetRecords, Start, Page,
        ' BeginDate, EndDate and Seeds.
        If Not mvareType Is Nothing Then
            ' The child name always carries the "Query:" prefix together with the child object's
            ' own ClsNamespace, whatever mvarNamespacePrefix holds.
            Element = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "Query:Type", mvareType.ClsNamespace))

            'copy over attributes
            For Each Attribute In mvareType.xmlNode.Attributes
                ' A clone is added, so the child object's attribute stays with its own element.
                Element.Attributes.SetNamedItem(Attribute.Clone)
            Next

            'copy over child nodes
            For Each ChildElement In mvareType.xmlNode.ChildNodes
                'Typemvarxmldom, but importing from different doc
                Element.AppendChild(mvarXMLDOM.ImportNode(ChildElement.CloneNode(True), True))
            Next

            Element = Nothing
        End If

        ' Same three steps as for Type: create the named element, copy the attributes, then import
        ' deep copies of the child nodes.
        If Not mvareGetRecords Is Nothing Then
            Element = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "Query:GetRecords", mvareGetRecords.ClsNamespace))

            'copy over attributes
            For Each Attribute In mvareGetRecords.xmlNode.Attributes
                Element.Attributes.SetNamedItem(Attribute.Clone)
            Next

            'copy over child nodes
            For Each ChildElement In mvareGetRecords.xmlNode.ChildNodes
                'GetRecordsmvarxmldom, but importing from different doc
                Element.AppendChild(mvarXMLDOM.ImportNode(ChildElement.CloneNode(True), True))
            Next

            Element = Nothing
        End If

        If Not mvareStart Is Nothing Then
            Element = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "Query:Start", mvareStart.ClsNamespace))

            'copy over attributes
            For Each Attribute In mvareStart.xmlNode.Attributes
                Element.Attributes.SetNamedItem(Attribute.Clone)
            Next

            'copy over child nodes
            For Each ChildElement In mvareStart.xmlNode.ChildNodes
                'Startmvarxmldom, but importing from different doc
                Element.AppendChild(mvarXMLDOM.ImportNode(ChildElement.CloneNode(True), True))
            Next

            Element = Nothing
        End If

        If Not mvarePage Is Nothing Then
            Element = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "Query:Page", mvarePage.ClsNamespace))

            'copy over attributes
            For Each Attribute In mvarePage.xmlNode.Attributes
                Element.Attributes.SetNamedItem(Attribute.Clone)
            Next

            'copy over child nodes
            For Each ChildElement In mvarePage.xmlNode.ChildNodes
                'Pagemvarxmldom, but importing from different doc
                Element.AppendChild(mvarXMLDOM.ImportNode(ChildElement.CloneNode(True), True))
            Next

            Element = Nothing
        End If

        If Not mvareBeginDate Is Nothing Then
            Element = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "Query:BeginDate", mvareBeginDate.ClsNamespace))

            'copy over attributes
            For Each Attribute In mvareBeginDate.xmlNode.Attributes
                Element.Attributes.SetNamedItem(Attribute.Clone)
            Next

            'copy over child nodes
            For Each ChildElement In mvareBeginDate.xmlNode.ChildNodes
                'BeginDatemvarxmldom, but importing from different doc
                Element.AppendChild(mvarXMLDOM.ImportNode(ChildElement.CloneNode(True), True))
            Next

            Element = Nothing
        End If

        If Not mvareEndDate Is Nothing Then
            Element = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "Query:EndDate", mvareEndDate.ClsNamespace))

            'copy over attributes
            For Each Attribute In mvareEndDate.xmlNode.Attributes
                Element.Attributes.SetNamedItem(Attribute.Clone)
            Next

            'copy over child nodes
            For Each ChildElement In mvareEndDate.xmlNode.ChildNodes
                'EndDatemvarxmldom, but importing from different doc
                Element.AppendChild(mvarXMLDOM.ImportNode(ChildElement.CloneNode(True), True))
            Next

            Element = Nothing
        End If

        ' Seeds is handled last, so its element always ends up as the final child.
        If Not mvareSeeds Is Nothing Then
            Element = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "Query:Seeds", mvareSeeds.ClsNamespace))

            'copy over attributes
            For Each Attribute In mvareSeeds.xmlNode.Attributes
                Element.Attributes.SetNamedItem(Attribute.Clone)
            Next

            'copy over child nodes
            For Each ChildElement In mvareSeeds.xmlNode.ChildNodes
                'Seedsmvarxmldom, but importing from different doc
                Element.AppendChild(mvarXMLDOM.ImportNode(ChildElement.CloneNode(True), True))
            Next

            Element = Nothing
        End If

        ChildElement = Nothing
        Attribute = Nothing
    End Sub

    ''' <summary>
    ''' Child objects that already exist are reused and reloaded. A child absent from the loaded XML
    ''' drops its previous object and will not be written again by GenerateXML.
    ''' </summary>
    Private Sub LoadNodes()
        Dim cNodes As System.Xml.XmlNodeList

        Dim oNode As System.Xml.XmlNode
        ' Later attribute reads and writes now act on the loaded root, not on any element created
        ' earlier.
        mvarXMLElement = mvarXMLDOM.DocumentElement

        With mvarXMLElement
            ' The "Query" prefix is resolved through NSManager, and only the first match is used;
            ' a second Query:Type element is ignored and is dropped on the next GenerateXML.
            oNode = .SelectSingleNode("Query:Type", NSManager)

            If Not oNode Is Nothing Then
                If mvareType Is Nothing Then mvareType = New xQueryType
                ' The child's Boolean result is not checked, so a failed child load still leaves
                ' the object in place and written out.
                mvareType.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareType = Nothing
            End If

            oNode = .SelectSingleNode("Query:GetRecords", NSManager)

            If Not oNode Is Nothing Then
                If mvareGetRecords Is Nothing Then mvareGetRecords = New xQueryGetRecords
                mvareGetRecords.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareGetRecords = Nothing
            End If

            oNode = .SelectSingleNode("Query:Start", NSManager)

            If Not oNode Is Nothing Then
                If mvareStart Is Nothing Then mvareStart = New xQueryStart
                mvareStart.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareStart = Nothing
            End If

            oNode = .SelectSingleNode("Query:Page", NSManager)

            If Not oNode Is Nothing Then
                If mvarePage Is Nothing Then mvarePage = New xQueryPage
                mvarePage.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvarePage = Nothing
            End If

            oNode = .SelectSingleNode("Query:BeginDate", NSManager)

            If Not oNode Is Nothing Then
                If mvareBeginDate Is Nothing Then mvareBeginDate = New xQueryBeginDate
                mvareBeginDate.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareBeginDate = Nothing
            End If

            oNode = .SelectSingleNode("Query:EndDate", NSManager)

            If Not oNode Is Nothing Then
                If mvareEndDate Is Nothing Then mvareEndDate = New xQueryEndDate
                mvareEndDate.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareEndDate = Nothing
            End If

            oNode = .SelectSingleNode("Query:Seeds", NSManager)

            If Not oNode Is Nothing Then
                If mvareSeeds Is Nothing Then mvareSeeds = New xQuerySeeds
                mvareSeeds.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareSeeds = Nothing
            End If
        End With

        cNodes = Nothing
        oNode = Nothing
    End Sub

    'attributes

    Property aID()
        Get
            ' These attribute properties are untyped and return Object; GetAttribute gives an
            ' empty string when the attribute is absent.
            InitElement()
            Return mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value)
            InitElement()

            ' The value is converted to String by SetAttribute, and setting an existing attribute
            ' replaces its value.
            mvarXMLElement.SetAttribute("ID", Value)
        End Set
    End Property

    Property aClass()
        Get
            InitElement()
            Return mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal Value)
            InitElement()

            mvarXMLElement.SetAttribute("Class", Value)
        End Set
    End Property

    Property aAlias()
        Get
            InitElement()
            Return mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal Value)
            InitElement()

            mvarXMLElement.SetAttribute("Alias", Value)
        End Set
    End Property

    Property aKey()
        Get
            InitElement()
            Return mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal Value)
            InitElement()

            mvarXMLElement.SetAttribute("Key", Value)
        End Set
    End Property

    Property aKeyCase()
        Get
            InitElement()
            Return mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value)
            InitElement()

            ' The accepted values are Title, Lower, Upper and Mixed. Any other value raises an
            ' error only while the validation flag on modxResponseEMR0011VBn40 is True.
            Select Case Value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If modxResponseEMR0011VBn40.mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xQueryRequest.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select

            ' Reached for every accepted value and, while the flag is False, for any other value
            ' too; for example "Camel" is stored unchanged.
            mvarXMLElement.SetAttribute("KeyCase", Value)
        End Set
    End Property

    Property aType()
        Get
            InitElement()
            Return mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal Value)
            InitElement()

            mvarXMLElement.SetAttribute("Type", Value)
        End Set
    End Property

    Property aSubtype()
        Get
            InitElement()
            Return mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal Value)
            InitElement()

            mvarXMLElement.SetAttribute("Subtype", Value)
        End Set
    End Property

    Property ahref()
        Get
            InitElement()
            Return mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal Value)
            InitElement()

            mvarXMLElement.SetAttribute("href", Value)
        End Set
    End Property

    'elements

    Property eType() As xQueryType
        Get
            ' Reading creates an empty child object when none exists, so merely reading eType
            ' makes the next xmlNode read emit a Query:Type element.
            InitElement()

            If mvareType Is Nothing Then
                mvareType = New xQueryType
            End If

            Return mvareType
        End Get
        Set(ByVal Value As xQueryType)
            ' Ensures the root exists even though the element itself is not touched here;
            ' assigning Nothing drops Query:Type from the next output.
            InitElement()

            mvareType = Value
        End Set
    End Property

    ''' <summary>
    ''' Same lazy creation as eType: a read adds a Query:GetRecords element to later output, and
    ''' assigning Nothing removes it.
    ''' </summary>
    Property eGetRecords() As xQueryGetRecords
        Get
            InitElement()

            If mvareGetRecords Is Nothing Then
                mvareGetRecords = New xQueryGetRecords
            End If

            Return mvareGetRecords
        End Get
        Set(ByVal Value As xQueryGetRecords)
            InitElement()

            mvareGetRecords = Value
        End Set
    End Property

    ''' <summary>
    ''' Follows the eType pattern for Query:Start: reading keeps an object in place and assigning
    ''' Nothing drops the element.
    ''' </summary>
    Property eStart() As xQueryStart
        Get
            InitElement()

            If mvareStart Is Nothing Then
                mvareStart = New xQueryStart
            End If

            Return mvareStart
        End Get
        Set(ByVal Value As xQueryStart)
            InitElement()

            mvareStart = Value
        End Set
    End Property

    ''' <summary>
    ''' Follows the eType pattern for Query:Page; the object returned is the one GenerateXML copies
    ''' from.
    ''' </summary>
    Property ePage() As xQueryPage
        Get
            InitElement()

            If mvarePage Is Nothing Then
                mvarePage = New xQueryPage
            End If

            Return mvarePage
        End Get
        Set(ByVal Value As xQueryPage)
            InitElement()

            mvarePage = Value
        End Set
    End Property

    ''' <summary>
    ''' Follows the eType pattern for Query:BeginDate; the object is reused by LoadNodes when the
    ''' next loaded XML also holds that element.
    ''' </summary>
    Property eBeginDate() As xQueryBeginDate
        Get
            InitElement()

            If mvareBeginDate Is Nothing Then
                mvareBeginDate = New xQueryBeginDate
            End If

            Return mvareBeginDate
        End Get
        Set(ByVal Value As xQueryBeginDate)
            InitElement()

            mvareBeginDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Follows the eType pattern for Query:EndDate; it is cleared to Nothing by LoadNodes when the
    ''' loaded XML lacks that element.
    ''' </summary>
    Property eEndDate() As xQueryEndDate
        Get
            InitElement()

            If mvareEndDate Is Nothing Then
                mvareEndDate = New xQueryEndDate
            End If

            Return mvareEndDate
        End Get
        Set(ByVal Value As xQueryEndDate)
            InitElement()

            mvareEndDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Follows the eType pattern for Query:Seeds; a read here makes Seeds the last child element in
    ''' the next output.
    ''' </summary>
    Property eSeeds() As xQuerySeeds
        Get
            InitElement()

            If mvareSeeds Is Nothing Then
                mvareSeeds = New xQuerySeeds
            End If

            Return mvareSeeds
        End Get
        Set(ByVal Value As xQuerySeeds)
            InitElement()

            mvareSeeds = Value
        End Set
    End Property

End Class
