''' <summary>
''' Keeps one XML element, named by a fixed prefix, schema name and namespace, inside a private
''' XmlDocument, and maps its attributes and its optional child parts to properties; two such
''' classes follow, one with five parts and one with four. Attribute properties read and write the
''' root element directly. Part objects live in fields and become XML only when xmlNode is read,
''' which rebuilds the element's children from those fields. LoadXMLNode works the other way: it
''' copies a given node in as the new root, and LoadNodes reloads or clears each part field from the
''' matching child. Every accessor calls InitElement first, so the root exists before it is touched,
''' even on a new object.
''' </summary>
Public Class xEMRGetPendingTranscribeDocumentsCount

            ''' <summary>
            ''' Prefix, schema name and class namespace together give the root element's qualified
            ''' name and namespace URI; the constructor sets all of them once.
            ''' </summary>
            Private _
            mvarNamespacePrefix,
            mvarNamespace,
            mvarClsNamespace,
            mvarClsSchemaName As String

            ''' <summary>
            ''' The root element this object works on; Nothing until InitElement creates it or
            ''' LoadNodes takes the loaded document's root.
            ''' </summary>
            Private mvarXMLElement As System.Xml.XmlElement
            ''' <summary>
            ''' Private document that owns the root element, so any node attached here must be
            ''' created by it or imported into it.
            ''' </summary>
            Private mvarXMLDOM As System.Xml.XmlDocument
            Private _
            mvarIsEmpty As Boolean,
            iStatus As Integer
            ''' <summary>
            ''' GenerateXML reads this property from part objects to create each part's wrapper
            ''' element in that part's own namespace.
            ''' </summary>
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
            ''' Creates the root element on first use and makes it the document root. With the
            ''' constructor's values the prefix is not empty, so the second branch runs and the
            ''' qualified name becomes EMR:GetPendingTranscribeDocumentsCount in the class
            ''' namespace; the first branch would give an unprefixed name in the same namespace.
            ''' </summary>
            Private Sub InitElement()
                If mvarXMLElement Is Nothing Then
                 If mvarNamespacePrefix = "" Then
                        mvarXMLElement = mvarXMLDOM.CreateNode( _
                        System.Xml.XmlNodeType.Element, mvarClsSchemaName, _
                        mvarClsNamespace)
                Else
                    mvarXMLElement = mvarXMLDOM.CreateNode( _
                    System.Xml.XmlNodeType.Element, _
                    mvarNamespacePrefix & ":" & mvarClsSchemaName, _
                    mvarClsNamespace)
                End If
                    ' Appending makes the element the document root, which LoadXMLNode later finds
                    ' through DocumentElement and removes before importing a new node.
                    mvarXMLDOM.AppendChild(mvarXMLElement)
                End If
            End Sub
            ''' <summary>
            ''' Each read rebuilds the element's children from the current part fields before
            ''' returning, so the result reflects changes made through the e-properties since the
            ''' last read; the element returned is the live root, not a copy.
            ''' </summary>
            Public ReadOnly Property xmlNode As System.Xml.XmlElement
                Get
                    GenerateXML()
                    xmlNode = mvarXMLElement
                End Get
            End Property
            ''' <summary>
            ''' Replaces this object's content with a deep copy of the given node, then refreshes
            ''' the part fields from it; returns True on success and False if any step throws.
            ''' </summary>
            Public Function LoadXMLNode( _
            ByRef objXMLNode As System.Xml.XmlNode) As Boolean
                Try
                    Dim objXMLDOM As System.Xml.XmlDocument
                    objXMLDOM = mvarXMLDOM
                    ' An XmlDocument accepts only one root element, so the current root is removed
                    ' before the import.
                    If Not objXMLDOM.DocumentElement Is Nothing Then
                        objXMLDOM.RemoveChild(objXMLDOM.DocumentElement)
                    End If
                    ' When the node is Nothing nothing is imported and the document is left
                    ' without a root; LoadNodes then works on a Nothing element, the exception
                    ' that follows is caught, and the function returns False with the old root
                    ' already gone.
                    If Not objXMLNode Is Nothing Then
                        objXMLDOM.AppendChild(objXMLDOM.ImportNode( _
                        objXMLNode, True))
                    End If
                    ' Must follow the import, because LoadNodes takes mvarXMLElement from the
                    ' document's new root and queries its children.
                    LoadNodes()
                    objXMLDOM = Nothing
                    LoadXMLNode = True
                Catch e As Exception
                    LoadXMLNode = False
                End Try
            End Function
''' <summary>
''' Only sets fields; the root element is not created here but on the first accessor call through
''' InitElement.
''' </summary>
Public Sub New()
                InitDOM()
                mvarNamespacePrefix = "EMR"
                mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
                mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
                mvarClsSchemaName = "GetPendingTranscribeDocumentsCount"
            End Sub
            Private Sub InitDOM()
                mvarXMLDOM = New System.Xml.XmlDocument
            End Sub

            ''' <summary>
            ''' Rebuilds the root's element children from the part fields in a fixed order:
            ''' DocumentsCount, Instance, RunMode, ErrorStatus, ErrorMessage. A part whose field is
            ''' Nothing produces no element, so clearing a field removes that part from the next
            ''' output.
            ''' </summary>
            Private Sub GenerateXML()
                Dim colNodes As System.Xml.XmlNodeList,
                objNode,
                objNewNode As System.Xml.XmlNode,
                objAttribute As System.Xml.XmlAttribute
                InitElement()

                colNodes = mvarXMLElement.SelectNodes("./*")
                For Each objNode In colNodes
                    mvarXMLElement.RemoveChild(objNode)
                Next
                colNodes = Nothing

                ' A wrapper named EMR:DocumentsCount is created in the part's namespace, and only
                ' the attributes and children of the part's own xmlNode are copied into it, so the
                ' part's own root element name never appears in the output.
                If Not mvareDocumentsCount Is Nothing Then
                    objNewNode = _
                    mvarXMLElement.AppendChild( _
                    mvarXMLDOM.CreateNode( _
                    System.Xml.XmlNodeType.Element, _
                    "EMR:DocumentsCount", _
                    mvareDocumentsCount.ClsNamespace))

                    For Each objAttribute In mvareDocumentsCount.xmlNode.Attributes
                        objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
                    Next
                    ' Children belong to the part's own document, so each is deep-cloned and
                    ' imported into this document before being appended; XmlDocument does not
                    ' allow appending a node from another document directly.
                    For Each objNode In mvareDocumentsCount.xmlNode.ChildNodes
                        objNewNode.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
                    Next
                    objNewNode = Nothing
                End If

                ' Same wrapper-and-copy steps for the Instance part; because this block follows
                ' the DocumentsCount block, the order of these blocks fixes the order of elements
                ' in the output.
                If Not mvareInstance Is Nothing Then
                    objNewNode = _
                    mvarXMLElement.AppendChild( _
                    mvarXMLDOM.CreateNode( _
                    System.Xml.XmlNodeType.Element, _
                    "EMR:Instance", _
                    mvareInstance.ClsNamespace))

                    For Each objAttribute In mvareInstance.xmlNode.Attributes
                        objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
                    Next
                    For Each objNode In mvareInstance.xmlNode.ChildNodes
                        objNewNode.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
                    Next
                    objNewNode = Nothing
                End If

                If Not mvareRunMode Is Nothing Then
                    objNewNode = _
                    mvarXMLElement.AppendChild( _
                    mvarXMLDOM.CreateNode( _
                    System.Xml.XmlNodeType.Element, _
                    "EMR:RunMode", _
                    mvareRunMode.ClsNamespace))

                    For Each objAttribute In mvareRunMode.xmlNode.Attributes
                        objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
                    Next
                    For Each objNode In mvareRunMode.xmlNode.ChildNodes
                        objNewNode.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
                    Next
                    objNewNode = Nothing
                End If

                ' The error parts are written after the data parts, as the order of these blocks
                ' decides.
                If Not mvareErrorStatus Is Nothing Then
                    objNewNode = _
                    mvarXMLElement.AppendChild( _
                    mvarXMLDOM.CreateNode( _
                    System.Xml.XmlNodeType.Element, _
                    "EMR:ErrorStatus", _
                    mvareErrorStatus.ClsNamespace))

                    For Each objAttribute In mvareErrorStatus.xmlNode.Attributes
                        objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
                    Next
                    For Each objNode In mvareErrorStatus.xmlNode.ChildNodes
                        objNewNode.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
                    Next
                    objNewNode = Nothing
                End If

                If Not mvareErrorMessage Is Nothing Then
                    objNewNode = _
                    mvarXMLElement.AppendChild( _
                    mvarXMLDOM.CreateNode( _
                    System.Xml.XmlNodeType.Element, _
                    "EMR:ErrorMessage", _
                    mvareErrorMessage.ClsNamespace))

                    For Each objAttribute In mvareErrorMessage.xmlNode.Attributes
                        objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
                    Next
                    For Each objNode In mvareErrorMessage.xmlNode.ChildNodes
                        objNewNode.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
                    Next
                    objNewNode = Nothing
                End If

                objNode = Nothing
                objNewNode = Nothing
                objAttribute = Nothing
            End Sub
            ''' <summary>
            ''' Binds each part field to the loaded root: for each part name, the first matching
            ''' child element is handed to that part's LoadXMLNode, and a missing child sets the
            ''' field to Nothing. Called only from LoadXMLNode, after the import.
            ''' </summary>
            Private Sub LoadNodes()
                Dim colNodes As System.Xml.XmlNodeList,
                objElement As System.Xml.XmlElement,
                objNode As System.Xml.XmlNode
                ' From here on the root is the imported node rather than any element InitElement
                ' built, so later accessors and GenerateXML work on the loaded content.
                mvarXMLElement = mvarXMLDOM.DocumentElement
                    objElement = mvarXMLElement
                    With objElement
                        ' The EMR prefix in these XPath queries is resolved through NSManager, so
                        ' a child matches only if its namespace is the one NSManager maps EMR to,
                        ' whatever prefix it uses in the source text. Only the first match of each
                        ' name is taken; any duplicates stay until the next xmlNode read removes
                        ' all element children.
                        objNode = .SelectSingleNode(
                        "EMR:DocumentsCount",
                        NSManager)
                        If Not objNode Is Nothing Then
                            ' An existing child object is reused and reloaded rather than
                            ' replaced. A part that is missing from the loaded node drops whatever
                            ' object it had before, so its old content is not written on the next
                            ' generation.
                            If mvareDocumentsCount Is Nothing Then
                                mvareDocumentsCount = New xEMRDocumentsCount
                            End If
                            mvareDocumentsCount.LoadXMLNode(objNode)
                            objNode = Nothing
                        Else
                            mvareDocumentsCount = Nothing
                        End If
                        ' The parts are looked up independently, so their order in the loaded node
                        ' does not matter here, although GenerateXML writes them back in its own
                        ' fixed order.
                        objNode = .SelectSingleNode("EMR:Instance", NSManager)
                        If Not objNode Is Nothing Then
                            If mvareInstance Is Nothing Then
                                mvareInstance = New xEMRInstance
                            End If
                            mvareInstance.LoadXMLNode(objNode)
                            objNode = Nothing
                        Else
                            mvareInstance = Nothing
                        End If
                        objNode = .SelectSingleNode("EMR:RunMode", NSManager)
                        If Not objNode Is Nothing Then
                            If mvareRunMode Is Nothing Then
                                mvareRunMode = New xEMRRunMode
                            End If
                            mvareRunMode.LoadXMLNode(objNode)
                            objNode = Nothing
                        Else
                            mvareRunMode = Nothing
                        End If
                        objNode = .SelectSingleNode("EMR:ErrorStatus", NSManager)
                        If Not objNode Is Nothing Then
                            If mvareErrorStatus Is Nothing Then
                                mvareErrorStatus = New xEMRErrorStatus
                            End If
                            mvareErrorStatus.LoadXMLNode(objNode)
                            objNode = Nothing
                        Else
                            mvareErrorStatus = Nothing
                        End If
                        objNode = .SelectSingleNode("EMR:ErrorMessage", NSManager)
                        If Not objNode Is Nothing Then
                            If mvareErrorMessage Is Nothing Then
                                mvareErrorMessage = New xEMRErrorMessage
                            End If
                            mvareErrorMessage.LoadXMLNode(objNode)
                            objNode = Nothing
                        Else
                            mvareErrorMessage = Nothing
                        End If
                    End With
                objElement = Nothing
                colNodes = Nothing
                objNode = Nothing
                End Sub

            ''' <summary>
            ''' Part objects that GenerateXML turns into child elements; a field that is Nothing
            ''' means that part is left out of the output.
            ''' </summary>
            Private mvareDocumentsCount As xEMRDocumentsCount
            Private mvareInstance As xEMRInstance
            Private mvareRunMode As xEMRRunMode
            Private mvareErrorStatus As xEMRErrorStatus
            Private mvareErrorMessage As xEMRErrorMessage
            ''' <summary>
            ''' The attribute properties are untyped, and each reads or writes its named attribute
            ''' on the root element directly, so a change shows in xmlNode without a rebuild.
            ''' GetAttribute returns an empty string for a missing attribute, so an unset ID reads
            ''' as empty, not Nothing.
            ''' </summary>
            Public Property aID
                Get
                    InitElement()
                    aID = mvarXMLElement.GetAttribute("ID")
                End Get
                Set(ByVal Value)
                    InitElement()
                    mvarXMLElement.SetAttribute("ID", Value)
                End Set
            End Property
            Public Property aClass
                Get
                    InitElement()
                    aClass = mvarXMLElement.GetAttribute("Class")
                End Get
                Set(ByVal Value)
                    InitElement()
                    mvarXMLElement.SetAttribute("Class", Value)
                End Set
            End Property
            Public Property aAlias
                Get
                    InitElement()
                    aAlias = mvarXMLElement.GetAttribute("Alias")
                End Get
                Set(ByVal Value)
                    InitElement()
                    mvarXMLElement.SetAttribute("Alias", Value)
                End Set
            End Property
            Public Property aKey
                Get
                    InitElement()
                    aKey = mvarXMLElement.GetAttribute("Key")
                End Get
                Set(ByVal Value)
                    InitElement()
                    mvarXMLElement.SetAttribute("Key", Value)
                End Set
            End Property
            ''' <summary>
            ''' Besides storing the attribute, the setter checks the value against four allowed
            ''' names.
            ''' </summary>
            Public Property aKeyCase
                Get
                    InitElement()
                    aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
                End Get
                Set(ByVal Value)
                    InitElement()
                        ' Title, Lower, Upper and Mixed fall through with no action. Any other
                        ' value, for example Sentence, reaches Case Else, which raises an error
                        ' only when mvarSTValidations is true; when it is false, the value is
                        ' stored unchanged by the SetAttribute call below.
                        Select Case Value
                            Case         "Title"
                            Case         "Lower"
                            Case         "Upper"
                            Case         "Mixed"
                            Case Else
                            ' The error number is vbObjectError plus INVALIDENUMVALUE, and the
                            ' message names the rejected value and the root's local name,
                            ' GetPendingTranscribeDocumentsCount for an element built by
                            ' InitElement.
                            If mvarSTValidations Then _
                            Err.Raise( _
                            vbObjectError + INVALIDENUMVALUE, _
                            ".xEMRGetPendingTranscribeDocumentsCount.aKeyCase", _
                            "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                        End Select
                    mvarXMLElement.SetAttribute("KeyCase", Value)
                End Set
            End Property
            Public Property aType
                Get
                    InitElement()
                    aType = mvarXMLElement.GetAttribute("Type")
                End Get
                Set(ByVal Value)
                    InitElement()
                    mvarXMLElement.SetAttribute("Type", Value)
                End Set
            End Property
            Public Property aSubtype
                Get
                    InitElement()
                    aSubtype = mvarXMLElement.GetAttribute("Subtype")
                End Get
                Set(ByVal Value)
                    InitElement()
                    mvarXMLElement.SetAttribute("Subtype", Value)
                End Set
            End Property
            Public Property ahref
                Get
                    InitElement()
                    ahref = mvarXMLElement.GetAttribute("href")
                End Get
                Set(ByVal Value)
                    InitElement()
                    mvarXMLElement.SetAttribute("href", Value)
                End Set
            End Property
            ''' <summary>
            ''' The getter creates an empty part when none is held, so merely reading
            ''' eDocumentsCount makes an EMR:DocumentsCount element appear on the next xmlNode read;
            ''' assigning Nothing through the setter drops the part again.
            ''' </summary>
            Public Property eDocumentsCount As xEMRDocumentsCount
                Get
                    InitElement()
                    If mvareDocumentsCount Is Nothing Then
                        mvareDocumentsCount = New xEMRDocumentsCount
                    End If
                    eDocumentsCount = mvareDocumentsCount
                End Get
                Set(ByVal Value As xEMRDocumentsCount)
                    InitElement()
                    ' The object is stored by reference, so later changes the caller makes to it
                    ' show in the next generated output.
                    mvareDocumentsCount = Value
                End Set
            End Property
            ''' <summary>
            ''' The same lazy-create rule applies to Instance and to the three parts below: reading
            ''' the property is enough to put the part into the output.
            ''' </summary>
            Public Property eInstance As xEMRInstance
                Get
                    InitElement()
                    If mvareInstance Is Nothing Then
                        mvareInstance = New xEMRInstance
                    End If
                    eInstance = mvareInstance
                End Get
                Set(ByVal Value As xEMRInstance)
                    InitElement()
                    mvareInstance = Value
                End Set
            End Property
            Public Property eRunMode As xEMRRunMode
                Get
                    InitElement()
                    If mvareRunMode Is Nothing Then
                        mvareRunMode = New xEMRRunMode
                    End If
                    eRunMode = mvareRunMode
                End Get
                Set(ByVal Value As xEMRRunMode)
                    InitElement()
                    mvareRunMode = Value
                End Set
            End Property
            ''' <summary>
            ''' Reading eErrorStatus just to test for an error creates the part, which is then
            ''' generated even when empty.
            ''' </summary>
            Public Property eErrorStatus As xEMRErrorStatus
                Get
                    InitElement()
                    If mvareErrorStatus Is Nothing Then
                        mvareErrorStatus = New xEMRErrorStatus
                    End If
                    eErrorStatus = mvareErrorStatus
                End Get
                Set(ByVal Value As xEMRErrorStatus)
                    InitElement()
                    mvareErrorStatus = Value
                End Set
            End Property
            Public Property eErrorMessage As xEMRErrorMessage
                Get
                    InitElement()
                    If mvareErrorMessage Is Nothing Then
                        mvareErrorMessage = New xEMRErrorMessage
                    End If
                    eErrorMessage = mvareErrorMessage
                End Get
                Set(ByVal Value As xEMRErrorMessage)
                    InitElement()
                    mvareErrorMessage = Value
                End Set
            End Property
        End Class

''' <summary>
''' Follows the same element, generation and loading pattern as the class above, but its root is
''' named EMR:AddOtherDocument and it carries four parts, with no DocumentsCount.
''' </summary>
Public Class xEMRAddOtherDocument

            Private _
            mvarNamespacePrefix,
            mvarNamespace,
            mvarClsNamespace,
            mvarClsSchemaName As String

            ''' <summary>
            ''' Set on the first accessor call or on load; Nothing until then.
            ''' </summary>
            Private mvarXMLElement As System.Xml.XmlElement
            Private mvarXMLDOM As System.Xml.XmlDocument
            Private _
            mvarIsEmpty As Boolean,
            iStatus As Integer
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
            ''' With prefix EMR and schema name AddOtherDocument from the constructor, this builds
            ''' the root EMR:AddOtherDocument in the class namespace and appends it as the document
            ''' root.
            ''' </summary>
            Private Sub InitElement()
                If mvarXMLElement Is Nothing Then
                 If mvarNamespacePrefix = "" Then
                        mvarXMLElement = mvarXMLDOM.CreateNode( _
                        System.Xml.XmlNodeType.Element, mvarClsSchemaName, _
                        mvarClsNamespace)
                Else
                    mvarXMLElement = mvarXMLDOM.CreateNode( _
                    System.Xml.XmlNodeType.Element, _
                    mvarNamespacePrefix & ":" & mvarClsSchemaName, _
                    mvarClsNamespace)
                End If
                    mvarXMLDOM.AppendChild(mvarXMLElement)
                End If
            End Sub
            ''' <summary>
            ''' Each read discards the root's current element children and rebuilds them from the
            ''' four part fields before returning the live root.
            ''' </summary>
            Public ReadOnly Property xmlNode As System.Xml.XmlElement
                Get
                    GenerateXML()
                    xmlNode = mvarXMLElement
                End Get
            End Property
            ''' <summary>
            ''' Returns False rather than throwing when any step fails, including a Nothing node,
            ''' which leaves the document without a root once the old one has been removed.
            ''' </summary>
            Public Function LoadXMLNode( _
            ByRef objXMLNode As System.Xml.XmlNode) As Boolean
                Try
                    Dim objXMLDOM As System.Xml.XmlDocument
                    objXMLDOM = mvarXMLDOM
                    If Not objXMLDOM.DocumentElement Is Nothing Then
                        objXMLDOM.RemoveChild(objXMLDOM.DocumentElement)
                    End If
                    If Not objXMLNode Is Nothing Then
                        ' ImportNode with deep set copies the whole subtree, so later edits to the
                        ' caller's node do not reach this object, nor the reverse.
                        objXMLDOM.AppendChild(objXMLDOM.ImportNode( _
                        objXMLNode, True))
                    End If
                    ' LoadNodes must run after the import, since it reads the new document root.
                    LoadNodes()
                    objXMLDOM = Nothing
                    LoadXMLNode = True
                Catch e As Exception
                    LoadXMLNode = False
                End Try
            End Function
''' <summary>
''' Fields only; no element exists until an accessor calls InitElement.
''' </summary>
Public Sub New()
                InitDOM()
                mvarNamespacePrefix = "EMR"
                mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
                mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
                mvarClsSchemaName = "AddOtherDocument"
            End Sub
            Private Sub InitDOM()
                mvarXMLDOM = New System.Xml.XmlDocument
            End Sub

            ''' <summary>
            ''' Output order is Instance, RunMode, ErrorStatus, ErrorMessage, with one element for
            ''' each part field that is not Nothing.
            ''' </summary>
            Private Sub GenerateXML()
                Dim colNodes As System.Xml.XmlNodeList,
                objNode,
                objNewNode As System.Xml.XmlNode,
                objAttribute As System.Xml.XmlAttribute
                InitElement()

                ' Only element children are removed before the rebuild, so direct text content of
                ' a loaded node survives.
                colNodes = mvarXMLElement.SelectNodes("./*")
                For Each objNode In colNodes
                    mvarXMLElement.RemoveChild(objNode)
                Next
                colNodes = Nothing

                ' The wrapper takes the EMR prefix and the part's namespace; the part's attributes
                ' and children are then copied in, and the part's own root name is dropped.
                If Not mvareInstance Is Nothing Then
                    objNewNode = _
                    mvarXMLElement.AppendChild( _
                    mvarXMLDOM.CreateNode( _
                    System.Xml.XmlNodeType.Element, _
                    "EMR:Instance", _
                    mvareInstance.ClsNamespace))

                    ' Attributes are copied as clones, so the part's own element keeps its
                    ' attributes.
                    For Each objAttribute In mvareInstance.xmlNode.Attributes
                        objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
                    Next
                    For Each objNode In mvareInstance.xmlNode.ChildNodes
                        ' Each child is cloned and imported because it belongs to the part's
                        ' document, not this one.
                        objNewNode.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
                    Next
                    objNewNode = Nothing
                End If

                If Not mvareRunMode Is Nothing Then
                    objNewNode = _
                    mvarXMLElement.AppendChild( _
                    mvarXMLDOM.CreateNode( _
                    System.Xml.XmlNodeType.Element, _
                    "EMR:RunMode", _
                    mvareRunMode.ClsNamespace))

                    For Each objAttribute In mvareRunMode.xmlNode.Attributes
                        objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
                    Next
                    For Each objNode In mvareRunMode.xmlNode.ChildNodes
                        objNewNode.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
                    Next
                    objNewNode = Nothing
                End If

                If Not mvareErrorStatus Is Nothing Then
                    objNewNode = _
                    mvarXMLElement.AppendChild( _
                    mvarXMLDOM.CreateNode( _
                    System.Xml.XmlNodeType.Element, _
                    "EMR:ErrorStatus", _
                    mvareErrorStatus.ClsNamespace))

                    For Each objAttribute In mvareErrorStatus.xmlNode.Attributes
                        objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
                    Next
                    For Each objNode In mvareErrorStatus.xmlNode.ChildNodes
                        objNewNode.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
                    Next
                    objNewNode = Nothing
                End If

                If Not mvareErrorMessage Is Nothing Then
                    objNewNode = _
                    mvarXMLElement.AppendChild( _
                    mvarXMLDOM.CreateNode( _
                    System.Xml.XmlNodeType.Element, _
                    "EMR:ErrorMessage", _
                    mvareErrorMessage.ClsNamespace))

                    For Each objAttribute In mvareErrorMessage.xmlNode.Attributes
                        objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
                    Next
                    For Each objNode In mvareErrorMessage.xmlNode.ChildNodes
                        objNewNode.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
                    Next
                    objNewNode = Nothing
                End If

                objNode = Nothing
                objNewNode = Nothing
                objAttribute = Nothing
            End Sub
            ''' <summary>
            ''' Looks up each part by its EMR-prefixed name through NSManager and reloads, creates
            ''' or clears the matching field; only the first match of each name is used.
            ''' </summary>
            Private Sub LoadNodes()
                Dim colNodes As System.Xml.XmlNodeList,
                objElement As System.Xml.XmlElement,
                objNode As System.Xml.XmlNode
                ' After this the root is the imported element, whose name may differ from
                ' EMR:AddOtherDocument, since LoadXMLNode does not check it.
                mvarXMLElement = mvarXMLDOM.DocumentElement
                    objElement = mvarXMLElement
                    With objElement
                        objNode = .SelectSingleNode("EMR:Instance", NSManager)
                        If Not objNode Is Nothing Then
                            ' An existing child is reloaded and not replaced. A part that is
                            ' absent from the loaded node drops its earlier object, and the
                            ' child's load result is ignored.
                            If mvareInstance Is Nothing Then
                                mvareInstance = New xEMRInstance
                            End If
                            mvareInstance.LoadXMLNode(objNode)
                            objNode = Nothing
                        Else
                            mvareInstance = Nothing
                        End If
                        objNode = .SelectSingleNode("EMR:RunMode", NSManager)
                        If Not objNode Is Nothing Then
                            If mvareRunMode Is Nothing Then
                                mvareRunMode = New xEMRRunMode
                            End If
                            mvareRunMode.LoadXMLNode(objNode)
                            objNode = Nothing
                        Else
                            mvareRunMode = Nothing
                        End If
                        objNode = .SelectSingleNode("EMR:ErrorStatus", NSManager)
                        If Not objNode Is Nothing Then
                            If mvareErrorStatus Is Nothing Then
                                mvareErrorStatus = New xEMRErrorStatus
                            End If
                            mvareErrorStatus.LoadXMLNode(objNode)
                            objNode = Nothing
                        Else
                            mvareErrorStatus = Nothing
                        End If
                        objNode = .SelectSingleNode("EMR:ErrorMessage", NSManager)
                        If Not objNode Is Nothing Then
                            If mvareErrorMessage Is Nothing Then
                                mvareErrorMessage = New xEMRErrorMessage
                            End If
                            mvareErrorMessage.LoadXMLNode(objNode)
                            objNode = Nothing
                        Else
                            mvareErrorMessage = Nothing
                        End If
                    End With
                objElement = Nothing
                colNodes = Nothing
                objNode = Nothing
                End Sub

            ''' <summary>
            ''' A field left as Nothing is omitted from the generated output.
            ''' </summary>
            Private mvareInstance As xEMRInstance
            Private mvareRunMode As xEMRRunMode
            Private mvareErrorStatus As xEMRErrorStatus
            Private mvareErrorMessage As xEMRErrorMessage
            ''' <summary>
            ''' Reads and writes the ID attribute on the root directly; reading a missing one gives
            ''' an empty string.
            ''' </summary>
            Public Property aID
                Get
                    InitElement()
                    aID = mvarXMLElement.GetAttribute("ID")
                End Get
                Set(ByVal Value)
                    InitElement()
                    mvarXMLElement.SetAttribute("ID", Value)
                End Set
            End Property
            Public Property aClass
                Get
                    InitElement()
                    aClass = mvarXMLElement.GetAttribute("Class")
                End Get
                Set(ByVal Value)
                    InitElement()
                    mvarXMLElement.SetAttribute("Class", Value)
                End Set
            End Property
            Public Property aAlias
                Get
                    InitElement()
                    aAlias = mvarXMLElement.GetAttribute("Alias")
                End Get
                Set(ByVal Value)
                    InitElement()
                    mvarXMLElement.SetAttribute("Alias", Value)
                End Set
            End Property
            Public Property aKey
                Get
                    InitElement()
                    aKey = mvarXMLElement.GetAttribute("Key")
                End Get
                Set(ByVal Value)
                    InitElement()
                    mvarXMLElement.SetAttribute("Key", Value)
                End Set
            End Property
            ''' <summary>
            ''' Values other than Title, Lower, Upper and Mixed raise an error only when
            ''' mvarSTValidations is set; otherwise they are stored as given.
            ''' </summary>
            Public Property aKeyCase
                Get
                    InitElement()
                    aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
                End Get
                Set(ByVal Value)
                    InitElement()
                        Select Case Value
                            Case         "Title"
                            Case         "Lower"
                            Case         "Upper"
                            Case         "Mixed"
                            Case Else
                            ' The source in the raised error names this class and property, which
                            ' tells it apart from the same check in the class above.
                            If mvarSTValidations Then _
                            Err.Raise( _
                            vbObjectError + INVALIDENUMVALUE, _
                            ".xEMRAddOtherDocument.aKeyCase", _
                            "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                        End Select
                    mvarXMLElement.SetAttribute("KeyCase", Value)
                End Set
            End Property
            Public Property aType
                Get
                    InitElement()
                    aType = mvarXMLElement.GetAttribute("Type")
                End Get
                Set(ByVal Value)
                    InitElement()
                    mvarXMLElement.SetAttribute("Type", Value)
                End Set
            End Property
            Public Property aSubtype
                Get
                    InitElement()
                    aSubtype = mvarXMLElement.GetAttribute("Subtype")
                End Get
                Set(ByVal Value)
                    InitElement()
                    mvarXMLElement.SetAttribute("Subtype", Value)
                End Set
            End Property
            Public Property ahref
                Get
                    InitElement()
                    ahref = mvarXMLElement.GetAttribute("href")
                End Get
                Set(ByVal Value)
                    InitElement()
                    mvarXMLElement.SetAttribute("href", Value)
                End Set
            End Property
            ''' <summary>
            ''' The getter creates an empty Instance part if none is held, which makes the part
            ''' appear in the output; setting Nothing removes it.
            ''' </summary>
            Public Property eInstance As xEMRInstance
                Get
                    InitElement()
                    If mvareInstance Is Nothing Then
                        mvareInstance = New xEMRInstance
                    End If
                    eInstance = mvareInstance
                End Get
                Set(ByVal Value As xEMRInstance)
                    InitElement()
                    mvareInstance = Value
                End Set
            End Property
            Public Property eRunMode As xEMRRunMode
                Get
                    InitElement()
                    If mvareRunMode Is Nothing Then
                        mvareRunMode = New xEMRRunMode
                    End If
                    eRunMode = mvareRunMode
                End Get
                Set(ByVal Value As xEMRRunMode)
                    InitElement()
                    mvareRunMode = Value
                End Set
            End Property
            Public Property eErrorStatus As xEMRErrorStatus
                Get
                    InitElement()
                    If mvareErrorStatus Is Nothing Then
                        mvareErrorStatus = New xEMRErrorStatus
                    End If
                    eErrorStatus = mvareErrorStatus
                End Get
                Set(ByVal Value As xEMRErrorStatus)
                    InitElement()
                    mvareErrorStatus = Value
                End Set
            End Property
            ''' <summary>
            ''' As with the other parts, reading eErrorMessage to test for a message creates one, so
            ''' an empty EMR:ErrorMessage element is generated afterwards unless the field is set
            ''' back to Nothing.
            ''' </summary>
            Public Property eErrorMessage As xEMRErrorMessage
                Get
                    InitElement()
                    If mvareErrorMessage Is Nothing Then
                        mvareErrorMessage = New xEMRErrorMessage
                    End If
                    eErrorMessage = mvareErrorMessage
                End Get
                Set(ByVal Value As xEMRErrorMessage)
                    InitElement()
                    mvareErrorMessage = Value
                End Set
            End Property
        End Class
