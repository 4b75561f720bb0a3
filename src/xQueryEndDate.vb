''' <summary>
''' Wraps one Query:EndDate element held as the root of a private XmlDocument. Attributes and
''' the date text live only on that element, so there is no separate field state to keep in step
''' with it.
''' </summary>
Public Class xQueryEndDate
    'local Variable for Namespace Prefix
    Private mvarNamespacePrefix As String
    'local variable for the namespace of this schema document
    Private mvarNamespace As String
    'local variable for the namespace of this Class
    Private mvarClsNamespace As String
    'local Variable for the schema name for this class
    Private mvarClsSchemaName As String
    'local variable to hold this object's attributes
    'local variable for XMLDocument or XMLElement
    Private mvarXMLElement As System.Xml.XmlElement
    ''' <summary>
    ''' Each instance owns its own XmlDocument, and nodes from it must be imported before they
    ''' can be appended in another document.
    ''' </summary>
    Private mvarXMLDOM As System.Xml.XmlDocument
    'local variable to indicate if this node and it's children have nodes that should exist in the XML
    Private mvarIsEmpty As Boolean
    'local variable to denote the status of the schema collection,
    '   0 = not built (default)
    '   1 = built from XMLNode (Load)
    '   2 = built from direct assignment
    Private iStatus As Integer

    Public ReadOnly Property ClsNamespace() As String
        Get
            'return the namespace of this Class
            ClsNamespace = mvarClsNamespace
        End Get
    End Property
    Public ReadOnly Property NamespacePrefix() As String
        Get
            'return the namespace prefix that this class expects to use
            ' i.e. the loading XML document should use this prefix for the Class namespace
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property

    ''' <summary>
    ''' Creates the root only while none is held, so properties can be used before any
    ''' LoadXMLNode. The constructor always sets the prefix "Query", so the qualified branch is
    ''' the one taken, giving Query:EndDate in the class namespace.
    ''' </summary>
    Private Sub InitElement()
        'if there is no root node
        If mvarXMLElement Is Nothing Then
            'it's possible that this class is being encapsulated under another class
            'in which case the root element will have already been created
            'add the root elements
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            'add the root node to the doc
            mvarXMLDOM.appendChild(mvarXMLElement)
        End If
    End Sub
    ''' <summary>
    ''' Returns the live root element, not a copy, so changes a caller makes to it change this
    ''' object. Each call first runs GenerateXML, which clears and rebuilds the child elements.
    ''' </summary>
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            'generate XML
            Call GenerateXML()
            'set XMLDocument function return value to the generated XMLDocument
            xmlNode = mvarXMLElement
        End Get
    End Property

    'Populates this class directly from the XML document
    'The document element passed in is the root node of this class
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
        ' Any exception is swallowed and returned as False, and by then the old root may
        ' already be gone. If objXMLNode is Nothing, the document is left with no root and
        ' LoadNodes sets the element to Nothing, so the next property access creates a fresh
        ' empty root.
        Try
            'move the node into the class???
            With mvarXMLDOM
                'if there is currently a root node, remove it
                If Not .documentElement Is Nothing Then
                    ' An XmlDocument holds only one document element, so the old root must be
                    ' removed before the imported node is appended. Attributes set before a
                    ' load are lost because the root is replaced.
                    .removeChild(.documentElement)
                End If
                'if there is a node to import
                If Not objXMLNode Is Nothing Then
                    '       import the source node and all children into the DOM document
                    .appendChild(.importNode(objXMLNode, True))
                End If
                'load the nodes into their variables
                Call LoadNodes()
            End With
            'set the status flag
            LoadXMLNode = True
        Catch ex As System.Exception
            'return false
            LoadXMLNode = False
        End Try
    End Function
    ''' <summary>
    ''' InitDOM must run before anything else, because InitElement and LoadXMLNode both work on
    ''' mvarXMLDOM. The name and namespace set here must be in place before the first property
    ''' access.
    ''' </summary>
    Public Sub New()
        Call InitDOM()
        mvarNamespacePrefix = "Query"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/"
        mvarClsSchemaName = "EndDate"
    End Sub
    Private Sub InitDOM()
        mvarXMLDOM = New System.Xml.XmlDocument
    End Sub
    Private Sub GenerateXML()
        Dim oNode As System.Xml.XmlNode
        Dim oChildNode As System.Xml.XmlNode
        Dim oAtt As System.Xml.XmlAttribute
        Dim oCol As System.Xml.XmlNodeList
        'blow away any existing nodes/attributes
        Call InitElement()

        'REMOVE ALL CHILD NODES
        oCol = mvarXMLElement.SelectNodes("./*")
        For Each oNode In oCol
            mvarXMLElement.RemoveChild(oNode)
        Next oNode
        oCol = Nothing
        oChildNode = Nothing
        oAtt = Nothing

    End Sub
    'load the class variables
    Private Sub LoadNodes()
        Dim oNode As System.Xml.XmlNode
        'set the root element
        mvarXMLElement = mvarXMLDOM.documentElement
        'Create conditional nodes and load children
    End Sub
    ''' <summary>
    ''' InitElement runs first so an attribute can be set before any load. GetAttribute returns
    ''' an empty string when the attribute is absent.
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
            ' Only Title, Lower, Upper and Mixed pass unchecked. Any other value raises error
            ' -2147221500 only when mvarSTValidations is set; otherwise it is written to the
            ' attribute unchanged.
            Select Case Value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If mvarSTValidations Then _
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xQueryEndDate.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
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
    Public Property vDate() As String
        Get
            InitElement()
            ' InnerText joins all descendant text, so this returns an empty string when no
            ' date has been set.
            vDate = mvarXMLElement.InnerText
        End Get
        Set(ByVal Value As String)
            InitElement()

            'check for empty value
            If Not Value Is Nothing Then
                ' An empty string goes through InnerXml, which removes every child node and
                ' leaves the element empty. Any other value goes through InnerText, which
                ' replaces the children with one text node, so "a<b" is stored as text and
                ' serialised as "a&lt;b", not parsed as markup.
                If (Value.Length = 0) Or (Value = "") Then
                    mvarIsEmpty = True
                Else
                    mvarIsEmpty = False
                End If
            Else
                mvarIsEmpty = False
            End If

            'test for xml
            If mvarIsEmpty Then
                mvarXMLElement.InnerXml = Value
            Else
                mvarXMLElement.InnerText = Value
            End If
        End Set
    End Property
End Class

''' <summary>
''' Wraps one Query:Seeds element whose only children are the Query:Seed elements held in
''' mvareSeedCol.
''' </summary>
Public Class xQuerySeeds
    'local Variable for Namespace Prefix
    Private mvarNamespacePrefix As String
    'local variable for the namespace of this schema document
    Private mvarNamespace As String
    'local variable for the namespace of this Class
    Private mvarClsNamespace As String
    'local Variable for the schema name for this class
    Private mvarClsSchemaName As String
    'local variable to hold this object's attributes
    'local variable for XMLDocument or XMLElement
    Private mvarXMLElement As System.Xml.XmlElement
    Private mvarXMLDOM As System.Xml.XmlDocument
    'local variable to indicate if this node and it's children have nodes that should exist in the XML
    Private mvarIsEmpty As Boolean
    'local variable to denote the status of the schema collection,
    '   0 = not built (default)
    '   1 = built from XMLNode (Load)
    '   2 = built from direct assignment
    Private iStatus As Integer
    'collection declarations for occurring child nodes
    Private mvareSeedCol As xQuerySeedCol

    Public ReadOnly Property ClsNamespace() As String
        Get
            'return the namespace of this class
            ClsNamespace = mvarClsNamespace
        End Get
    End Property
    Public ReadOnly Property NamespacePrefix() As String
        Get
            'return the namespace prefix that this class expects to use
            ' i.e. the loading XML document should use this prefix for the Class namespace
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property

    Private Sub InitElement()
        'if there is no root node
        If mvarXMLElement Is Nothing Then
            'it's possible that this class is being encapsulated under another class
            'in which case the root element will have already been created
            'add the root elements
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            'add the root node to the doc
            mvarXMLDOM.appendChild(mvarXMLElement)
        End If
    End Sub
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            'generate XML
            Call GenerateXML()
            'set XMLDocument function return value to the generated XMLDocument
            xmlNode = mvarXMLElement
        End Get
    End Property

    'Populates this class directly from the XML document
    'The document element passed in is the root node of this class
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
        Try
            'move the node into the class???
            With mvarXMLDOM
                'if there is currently a root node, remove it
                If Not .documentElement Is Nothing Then
                    .removeChild(.documentElement)
                End If
                'if there is a node to import
                If Not objXMLNode Is Nothing Then
                    '       import the source node and all children into the DOM document
                    .appendChild(.importNode(objXMLNode, True))
                End If
                'load the nodes into their variables
                Call LoadNodes()
            End With
            'set the status flag
            LoadXMLNode = True
        Catch ex As System.Exception
            'return false
            LoadXMLNode = False
        End Try
    End Function
    Public Sub New()
        Call InitDOM()
        mvarNamespacePrefix = "Query"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/"
        mvarClsSchemaName = "Seeds"
    End Sub
    Private Sub InitDOM()
        mvarXMLDOM = New System.Xml.XmlDocument
    End Sub
    Private Sub GenerateXML()
        Dim oNode As System.Xml.XmlNode
        Dim oChildNode As System.Xml.XmlNode
        Dim oAtt As System.Xml.XmlAttribute
        Dim oCol As System.Xml.XmlNodeList
        'blow away any existing nodes/attributes
        Call InitElement()

        'REMOVE ALL CHILD NODES
        oCol = mvarXMLElement.SelectNodes("./*")
        ' Child elements are cleared and rebuilt from the collection on every call, so the XML
        ' always mirrors the collection. Edits made directly to the returned element's
        ' children are lost on the next call.
        For Each oNode In oCol
            mvarXMLElement.RemoveChild(oNode)
        Next oNode
        oCol = Nothing
        'add the nodes and attributes for each occurring class
        Dim varSeed As xQuerySeed
        If Not (mvareSeedCol Is Nothing) Then
            For Each varSeed In mvareSeedCol
                ' Each seed keeps its own XmlDocument, so its freshly generated node is cloned
                ' and imported before appending. Seeds are written in collection order.
                If Not (varSeed.xmlNode Is Nothing) Then _
                    mvarXMLElement.appendChild(mvarXMLDOM.importNode(varSeed.xmlNode.CloneNode(True), True))
            Next varSeed
        End If
        oChildNode = Nothing
        oAtt = Nothing

    End Sub
    'load the class variables
    Private Sub LoadNodes()
        Dim oNode As System.Xml.XmlNode
        'set the root element
        mvarXMLElement = mvarXMLDOM.documentElement
        'Create conditional nodes and load children
        Dim oNodeCol As System.Xml.XmlNodeList
        With mvarXMLElement
            'get nodes for the occurring nodes
            oNodeCol = .selectNodes("Query:Seed", NSManager)
            mvareSeedCol = Nothing
            For Each oNode In oNodeCol
                ' The collection is created only when at least one Seed is found; the seeds of
                ' an earlier load are cleared first.
                If mvareSeedCol Is Nothing Then mvareSeedCol = New xQuerySeedCol
                mvareSeedCol.AddObjectNode(oNode)
            Next oNode
            oNodeCol = Nothing

        End With
        oNodeCol = Nothing
        oNode = Nothing
    End Sub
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
            Select Case Value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If mvarSTValidations Then _
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xQuerySeeds.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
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
    ''' The getter creates an empty collection on demand, and an empty collection writes no Seed
    ''' elements. Assigning Nothing drops every seed from the next xmlNode output.
    ''' </summary>
    Public Property eSeedCol() As xQuerySeedCol
        Get
            InitElement()
            'instantiate the collection object if required
            If mvareSeedCol Is Nothing Then _
                mvareSeedCol = New xQuerySeedCol
            eSeedCol = mvareSeedCol
        End Get
        Set(ByVal Value As xQuerySeedCol)
            InitElement()
            mvareSeedCol = Value
        End Set
    End Property
End Class

''' <summary>
''' Wraps a Visual Basic Collection, so positions are 1-based and Item and Remove accept either
''' a position or a string key. For Each yields seeds in insertion order.
''' </summary>
Public Class xQuerySeedCol
    Implements System.Collections.IEnumerable

    'local collection object created with the class factory
    Private mCol As Microsoft.VisualBasic.Collection
    'For Each support
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = mCol.GetEnumerator
    End Function

    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As xQuerySeed
        Get
            Item = CType(mCol.Item(vntIndexKey), xQuerySeed)
        End Get
    End Property
    Public ReadOnly Property Count() As Long
        Get
            Count = mCol.Count
        End Get
    End Property
    Public Sub Remove(ByVal vntIndexKey As Object)
        mCol.Remove(vntIndexKey)
    End Sub

    'objects must be added via the AddObjectNode, or AddObject methods
    Public Function AddObjectNode(ByVal varxQuerySeedNode As System.Xml.XmlNode, Optional ByVal sKey As String = "") As xQuerySeed
        Dim objNewMember As xQuerySeed
        objNewMember = New xQuerySeed
        'load the node
        objNewMember.LoadXMLNode(varxQuerySeedNode)
        'add the object to the collection
        AddObjectNode = Me.AddObject(objNewMember, sKey)
        objNewMember = Nothing
    End Function
    ''' <summary>
    ''' An empty key adds the seed without a key. A key already in use makes Collection.Add
    ''' throw an ArgumentException, and nothing is added.
    ''' </summary>
    Public Function AddObject(ByVal varxQuerySeed As xQuerySeed, Optional ByVal sKey As String = "") As xQuerySeed
        'add the object to the collection
        If sKey.Length = 0 Then
            mCol.Add(varxQuerySeed)
        Else
            mCol.Add(varxQuerySeed, sKey)
        End If
        'return the object created
        AddObject = varxQuerySeed

    End Function

    'constructor
    Public Sub New()
        mCol = New Microsoft.VisualBasic.Collection
    End Sub
End Class

''' <summary>
''' Wraps one Query:Seed element with four optional children, Exact, BeginsWith, Contains and
''' DateRange, each written at most once.
''' </summary>
Public Class xQuerySeed
    'local Variable for Namespace Prefix
    Private mvarNamespacePrefix As String
    'local variable for the namespace of this schema document
    Private mvarNamespace As String
    'local variable for the namespace of this Class
    Private mvarClsNamespace As String
    'local Variable for the schema name for this class
    Private mvarClsSchemaName As String
    'local variable to hold this object's attributes
    'local variable for XMLDocument or XMLElement
    Private mvarXMLElement As System.Xml.XmlElement
    Private mvarXMLDOM As System.Xml.XmlDocument
    'local variable to indicate if this node and it's children have nodes that should exist in the XML
    Private mvarIsEmpty As Boolean
    'local variable to denote the status of the schema collection,
    '   0 = not built (default)
    '   1 = built from XMLNode (Load)
    '   2 = built from direct assignment
    Private iStatus As Integer
    'child declarations
    Private mvareExact As xSeedExact
    Private mvareBeginsWith As xSeedBeginsWith
    Private mvareContains As xSeedContains
    Private mvareDateRange As xSeedDateRange

    Public ReadOnly Property ClsNamespace() As String
        Get
            'return the namespace of this class
            ClsNamespace = mvarClsNamespace
        End Get
    End Property
    Public ReadOnly Property NamespacePrefix() As String
        Get
            'return the namespace prefix that this class expects to use
            ' i.e. the loading XML document should use this prefix for the Class namespace
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property

    Private Sub InitElement()
        'if there is no root node
        If mvarXMLElement Is Nothing Then
            'it's possible that this class is being encapsulated under another class
            'in which case the root element will have already been created
            'add the root elements
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            'add the root node to the doc
            mvarXMLDOM.appendChild(mvarXMLElement)
        End If
    End Sub
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            'generate XML
            Call GenerateXML()
            'set XMLDocument function return value to the generated XMLDocument
            xmlNode = mvarXMLElement
        End Get
    End Property

    'Populates this class directly from the XML document
    'The document element passed in is the root node of this class
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
        Try
            'move the node into the class???
            With mvarXMLDOM
                'if there is currently a root node, remove it
                If Not .documentElement Is Nothing Then
                    .removeChild(.documentElement)
                End If
                'if there is a node to import
                If Not objXMLNode Is Nothing Then
                    '       import the source node and all children into the DOM document
                    .appendChild(.importNode(objXMLNode, True))
                End If
                'load the nodes into their variables
                Call LoadNodes()
            End With
            'set the status flag
            LoadXMLNode = True
        Catch ex As System.Exception
            'return false
            LoadXMLNode = False
        End Try
    End Function
    Public Sub New()
        Call InitDOM()
        mvarNamespacePrefix = "Query"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/Seed/01/"
        ' The element itself uses mvarClsNamespace, the Query namespace, while mvarNamespace
        ' carries the longer Seed path. The child elements take each child class's
        ' ClsNamespace.
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/"
        mvarClsSchemaName = "Seed"
    End Sub
    Private Sub InitDOM()
        mvarXMLDOM = New System.Xml.XmlDocument
    End Sub
    Private Sub GenerateXML()
        Dim oNode As System.Xml.XmlNode
        Dim oChildNode As System.Xml.XmlNode
        Dim oAtt As System.Xml.XmlAttribute
        Dim oCol As System.Xml.XmlNodeList
        'blow away any existing nodes/attributes
        Call InitElement()

        'REMOVE ALL CHILD NODES
        oCol = mvarXMLElement.SelectNodes("./*")
        For Each oNode In oCol
            mvarXMLElement.RemoveChild(oNode)
        Next oNode
        oCol = Nothing
        'add the nodes and attributes for each occurring class
        Dim devNode As System.Xml.XmlNode
        ' Children are always written in the fixed order Exact, BeginsWith, Contains,
        ' DateRange, whatever order they were assigned in. Each is rebuilt as a new element
        ' named here with the Seed prefix, so the child class's own element name is not used;
        ' only its attributes and children are copied over.
        If Not (mvareExact Is Nothing) Then
            'add the node
            devNode = mvarXMLElement.appendChild(mvarXMLDOM.createNode(System.Xml.XmlNodeType.Element, "Seed:Exact", mvareExact.ClsNamespace))
            For Each oAtt In mvareExact.xmlNode.Attributes
                devNode.Attributes.setNamedItem(oAtt.Clone)
            Next oAtt
            'copy the child nodes
            For Each oChildNode In mvareExact.xmlNode.ChildNodes
                ' The child's nodes belong to that child's own XmlDocument, so they are cloned
                ' and imported into this document before appending.
                devNode.appendChild(mvarXMLDOM.importNode(oChildNode.CloneNode(True), True))
            Next oChildNode
            devNode = Nothing
        End If
        If Not (mvareBeginsWith Is Nothing) Then
            'add the node
            devNode = mvarXMLElement.appendChild(mvarXMLDOM.createNode(System.Xml.XmlNodeType.Element, "Seed:BeginsWith", mvareBeginsWith.ClsNamespace))
            For Each oAtt In mvareBeginsWith.xmlNode.Attributes
                devNode.Attributes.setNamedItem(oAtt.Clone)
            Next oAtt
            'copy the child nodes
            For Each oChildNode In mvareBeginsWith.xmlNode.ChildNodes
                devNode.appendChild(mvarXMLDOM.importNode(oChildNode.CloneNode(True), True))
            Next oChildNode
            devNode = Nothing
        End If
        If Not (mvareContains Is Nothing) Then
            'add the node
            devNode = mvarXMLElement.appendChild(mvarXMLDOM.createNode(System.Xml.XmlNodeType.Element, "Seed:Contains", mvareContains.ClsNamespace))
            For Each oAtt In mvareContains.xmlNode.Attributes
                devNode.Attributes.setNamedItem(oAtt.Clone)
            Next oAtt
            'copy the child nodes
            For Each oChildNode In mvareContains.xmlNode.ChildNodes
                devNode.appendChild(mvarXMLDOM.importNode(oChildNode.CloneNode(True), True))
            Next oChildNode
            devNode = Nothing
        End If
        If Not (mvareDateRange Is Nothing) Then
            'add the node
            devNode = mvarXMLElement.appendChild(mvarXMLDOM.createNode(System.Xml.XmlNodeType.Element, "Seed:DateRange", mvareDateRange.ClsNamespace))
            For Each oAtt In mvareDateRange.xmlNode.Attributes
                devNode.Attributes.setNamedItem(oAtt.Clone)
            Next oAtt
            'copy the child nodes
            For Each oChildNode In mvareDateRange.xmlNode.ChildNodes
                devNode.appendChild(mvarXMLDOM.importNode(oChildNode.CloneNode(True), True))
            Next oChildNode
            devNode = Nothing
        End If
        oChildNode = Nothing
        oAtt = Nothing

    End Sub
    'load the class variables
    Private Sub LoadNodes()
        Dim oNode As System.Xml.XmlNode
        'set the root element
        mvarXMLElement = mvarXMLDOM.documentElement
        'Create conditional nodes and load children
        Dim oNodeCol As System.Xml.XmlNodeList
        With mvarXMLElement
            ' selectSingleNode reads only the first element of each kind, so later duplicates
            ' are ignored. The Seed prefix is resolved through NSManager.
            oNode = .selectSingleNode("Seed:Exact", NSManager)
            If Not oNode Is Nothing Then
                ' An existing child object is reused and reloaded. A kind that is absent from
                ' the loaded XML drops its earlier child, and GenerateXML does not write that
                ' child.
                If mvareExact Is Nothing Then mvareExact = New xSeedExact
                mvareExact.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareExact = Nothing
            End If
            oNode = .selectSingleNode("Seed:BeginsWith", NSManager)
            If Not oNode Is Nothing Then
                If mvareBeginsWith Is Nothing Then mvareBeginsWith = New xSeedBeginsWith
                mvareBeginsWith.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareBeginsWith = Nothing
            End If
            oNode = .selectSingleNode("Seed:Contains", NSManager)
            If Not oNode Is Nothing Then
                If mvareContains Is Nothing Then mvareContains = New xSeedContains
                mvareContains.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareContains = Nothing
            End If
            oNode = .selectSingleNode("Seed:DateRange", NSManager)
            If Not oNode Is Nothing Then
                If mvareDateRange Is Nothing Then mvareDateRange = New xSeedDateRange
                mvareDateRange.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareDateRange = Nothing
            End If

        End With
        oNodeCol = Nothing
        oNode = Nothing
    End Sub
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
            Select Case Value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If mvarSTValidations Then _
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xQuerySeed.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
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
    ''' Reading eExact creates an empty child when none is held, so just reading it makes an
    ''' Exact element appear in the next xmlNode output. Assigning Nothing drops it again.
    ''' eBeginsWith, eContains and eDateRange behave the same way.
    ''' </summary>
    Public Property eExact() As xSeedExact
        Get
            InitElement()
            'instantiate the child if required
            If mvareExact Is Nothing Then _
                mvareExact = New xSeedExact
            eExact = mvareExact
        End Get
        Set(ByVal Value As xSeedExact)
            InitElement()
            mvareExact = Value
        End Set
    End Property
    Public Property eBeginsWith() As xSeedBeginsWith
        Get
            InitElement()
            'instantiate the child if required
            If mvareBeginsWith Is Nothing Then _
                mvareBeginsWith = New xSeedBeginsWith
            eBeginsWith = mvareBeginsWith
        End Get
        Set(ByVal Value As xSeedBeginsWith)
            InitElement()
            mvareBeginsWith = Value
        End Set
    End Property
    Public Property eContains() As xSeedContains
        Get
            InitElement()
            'instantiate the child if required
            If mvareContains Is Nothing Then _
                mvareContains = New xSeedContains
            eContains = mvareContains
        End Get
        Set(ByVal Value As xSeedContains)
            InitElement()
            mvareContains = Value
        End Set
    End Property
    Public Property eDateRange() As xSeedDateRange
        Get
            InitElement()
            'instantiate the child if required
            If mvareDateRange Is Nothing Then _
                mvareDateRange = New xSeedDateRange
            eDateRange = mvareDateRange
        End Get
        Set(ByVal Value As xSeedDateRange)
            InitElement()
            mvareDateRange = Value
        End Set
    End Property
End Class
