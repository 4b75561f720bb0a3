' Wraps single namespaced XML elements, each held as the root of its class's private XmlDocument,
' and exposes their attributes and content as properties. InitElement creates the element lazily
' with the prefix EMR, the class namespace and the class's schema name, so any accessor can be
' used on a new instance without loading first. LoadXMLNode instead swaps in a deep copy of a
' caller's node and points the cached element at it. Values set before LoadXMLNode are discarded,
' because the old root is removed. The xmlNode getter strips child elements but keeps attributes
' and text, then returns the live element. xEMRTemplates keeps an arbitrary XML fragment as Base64
' text, while the other two classes keep plain text.
#Const ValidationsTrue = 1
Imports System.Xml
Imports System.Text

''' <summary>
''' Represents the Templates element. Besides the common attributes, its text content carries a
''' whole XML fragment, stored as Base64 of its UTF-8 bytes and exposed both as a node and as a
''' string.
''' </summary>
Public Class xEMRTemplates

    Private mvarNamespacePrefix As String 'local copy
    Private mvarNamespace As String 'local copy
    Private mvarClsNamespace As String 'local copy
    Private mvarClsSchemaName As String 'local copy
    ''' <summary>
    ''' Cached reference to the root of mvarXMLDOM. It is Nothing until InitElement or LoadXMLNode
    ''' sets it, and LoadXMLNode sets it back to Nothing when it receives Nothing.
    ''' </summary>
    Private mvarXMLElement As XmlElement 'local copy
    ''' <summary>
    ''' Owning document. It holds at most one root element, which must be the cached element,
    ''' because appending a second root element throws.
    ''' </summary>
    Private mvarXMLDOM As XmlDocument 'local copy
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer

    ''' <summary>
    ''' Reports the namespace URI that InitElement uses to name the element; NamespacePrefix below
    ''' does the same for the prefix.
    ''' </summary>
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
    ''' Creates the element only when none is cached. The name is qualified with the prefix unless
    ''' the prefix is empty. The element is appended as the document root, so it becomes
    ''' DocumentElement.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix + ":" + mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.appendchild(mvarXMLElement)
        End If
    End Sub

    ''' <summary>
    ''' Each read first runs GenerateXML, so the returned element has no child elements. It is the
    ''' live element inside mvarXMLDOM, so edits made through it change this object's state.
    ''' </summary>
    Public ReadOnly Property xmlNode() As XmlElement
        Get
            GenerateXML() 'refresh node content
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Replaces this object's content with a deep copy of objXMLNode imported into mvarXMLDOM. The
    ''' caller's node is left untouched, and later edits here do not reach it. Returns False instead
    ''' of throwing when any step fails, for example when the node cannot be imported or cannot be
    ''' appended as a document root.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Try
            With mvarXMLDOM
                ' The old root must be removed first, since a document accepts only one root
                ' element.
                If Not (.DocumentElement Is Nothing) Then
                    .removeChild(.DocumentElement)
                End If
                If Not (objXMLNode Is Nothing) Then
                    .appendChild(.importNode(objXMLNode, True))
                End If
                ' Points the cache at the imported root. After a Nothing argument the cache
                ' becomes Nothing, and the next accessor builds a new empty element.
                LoadNodes()
            End With
            LoadXMLNode = True
        Catch Ex As Exception
            LoadXMLNode = False
        End Try
    End Function

    ''' <summary>
    ''' Only sets up the empty document and the names; no element exists until the first accessor or
    ''' LoadXMLNode.
    ''' </summary>
    Public Sub New()
        ' Initialize to Property Defaults ?
        InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        ' Local name of the element; combined with the prefix it gives EMR:Templates.
        mvarClsSchemaName = "Templates"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument()
    End Sub

    Private Sub GenerateXML()
        Dim xNode As XmlNode
        Dim xNodeList As XmlNodeList
        Dim xAttr As XmlAttribute
        Dim objChild As XmlNode

        InitElement() 'rebuild node
        xNodeList = mvarXMLElement.SelectNodes("./*")

        For Each objChild In xNodeList
            mvarXMLElement.removeChild(objChild)
        Next

        xNodeList = Nothing
        xNode = Nothing
        xAttr = Nothing

    End Sub

    Private Sub LoadNodes()
        mvarXMLElement = mvarXMLDOM.DocumentElement
    End Sub


    ''' <summary>
    ''' Attribute properties store strings. Assigning 42 writes ID="42", and reading returns the
    ''' String "42", not an Integer. A missing attribute reads as an empty string.
    ''' </summary>
    Public Property aID() As Object
        Get
            Call InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("ID", CType(value, String))
        End Set
    End Property

    Public Property aClass() As Object
        Get
            Call InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Class", CType(value, String))
        End Set
    End Property

    Public Property aAlias() As Object
        Get
            Call InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Alias", CType(value, String))
        End Set
    End Property

    Public Property aKey() As Object
        Get
            Call InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Key", CType(value, String))
        End Set
    End Property

    Public Property aKeyCase() As Object
        Get
            Call InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
#If ValidationsTrue Then
            ' Only Title, Lower, Upper and Mixed pass silently. Any other value reaches Case Else,
            ' which raises an error only when mvarSTValidations is true. Setting the
            ' ValidationsTrue constant to 0 removes this check at compile time, and the value is
            ' then written unchecked.
            Select Case value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If mvarSTValidations Then
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRTemplates.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select
#End If
            ' Reached for accepted values, and also for rejected ones when no error is raised, so
            ' an unlisted value can still be stored.
            mvarXMLElement.SetAttribute("KeyCase", CType(value, String))
        End Set
    End Property

    Public Property aType() As Object
        Get
            Call InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Type", CType(value, String))
        End Set
    End Property

    Public Property aSubtype() As Object
        Get
            Call InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Subtype", CType(value, String))
        End Set
    End Property

    Public Property ahref() As Object
        Get
            Call InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("href", CType(value, String))
        End Set
    End Property

    ''' <summary>
    ''' The text is decoded from Base64 with UTF-8. The setter must use the same encoding.
    ''' </summary>
    Public Property AnyXMLNode() As XmlNode
        Get
            ' Decodes the stored Base64 back to the XML string, parses it into a separate document
            ' and returns a deep clone of its root. The result does not belong to mvarXMLDOM, so
            ' changes to it persist only when assigned back through the setter. Reading before any
            ' value is stored fails, because empty text is not loadable XML.
            Call InitElement()
            Dim xDoc As New XmlDocument()
            xDoc.LoadXml(Encoding.UTF8.GetString(Convert.FromBase64String(mvarXMLElement.InnerText)))
            Dim xNode As XmlNode = xDoc.DocumentElement.CloneNode(True)
            AnyXMLNode = xNode
        End Get
        Set(ByVal value As XmlNode)
            Call InitElement()
            If Not value Is Nothing Then
                If TypeOf value Is XmlNode Or TypeOf value Is XmlElement Then
                    ' Stores the node's OuterXml as Base64 of its UTF-8 bytes, so markup in the
                    ' fragment never becomes child elements here. For example, the fragment <a/>
                    ' is stored as PGEvPg==. Setting InnerText replaces every existing child of
                    ' the element.
                    mvarXMLElement.InnerText = Convert.ToBase64String(Encoding.UTF8.GetBytes(value.OuterXml))
                Else
                    Throw New Exception("Object value is not type of either XmlNode or XmlElement")
                End If
            Else
                Throw New Exception("Object value is Nothing")
            End If
        End Set
    End Property

    Public Property AnyXMLString() As String
        Get
            Call InitElement()
            ' Text starting with Mixed: is treated as not holding encoded XML and yields Nothing.
            ' Any other text is decoded, and text that is not valid Base64 makes the getter throw.
            If Not mvarXMLElement.InnerText.StartsWith("Mixed:") Then
                AnyXMLString = Encoding.UTF8.GetString(Convert.FromBase64String(mvarXMLElement.InnerText))
            Else
                AnyXMLString = Nothing
            End If
        End Get
        Set(ByVal value As String)
            Call InitElement()
            Dim xDoc As New XmlDocument()
            Try
                ' Nothing, empty or whitespace-only input is ignored without error, and the stored
                ' fragment stays unchanged.
                If value IsNot Nothing AndAlso value.Trim().Length > 0 Then
                    ' Parsing serves only as a well-formedness check. The original string, not a
                    ' reformatted one, is what gets encoded, so the getter returns it exactly,
                    ' whitespace included.
                    xDoc.LoadXml(value)
                    If xDoc.InnerXml <> "" Then
                        mvarXMLElement.InnerText = Convert.ToBase64String(Encoding.UTF8.GetBytes(value))
                    Else
                        Throw New Exception("XmlString is not WelFormed")
                    End If
                End If
            Catch Ex As XmlException
                ' Parser errors are rethrown as a plain Exception with a fixed message, so the
                ' XmlException details are not passed on to callers.
                Throw New Exception("XmlString is not WelFormed")
            End Try
        End Set
    End Property

End Class

''' <summary>
''' Represents the TemplatesNamespace element. It is built the same way as xEMRTemplates and has the
''' same attribute properties, but its content is plain text held through vString instead of encoded
''' XML.
''' </summary>
Public Class xEMRTemplatesNamespace


    Private mvarNamespacePrefix As String 'local copy
    Private mvarNamespace As String 'local copy
    Private mvarClsNamespace As String 'local copy
    Private mvarClsSchemaName As String 'local copy
    Private mvarXMLElement As XmlElement 'local copy
    Private mvarXMLDOM As XmlDocument 'local copy
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer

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

    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix + ":" + mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.appendchild(mvarXMLElement)
        End If
    End Sub

    Public ReadOnly Property xmlNode() As XmlElement
        Get
            GenerateXML() 'refresh node content
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Same contract as in xEMRTemplates: the old root is dropped, a deep copy of the argument
    ''' becomes the root, and any failure yields False.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Try
            With mvarXMLDOM
                If Not (.DocumentElement Is Nothing) Then
                    .removeChild(.DocumentElement)
                End If
                If Not (objXMLNode Is Nothing) Then
                    .appendChild(.importNode(objXMLNode, True))
                End If
                LoadNodes()
            End With
            LoadXMLNode = True
        Catch Ex As Exception
            LoadXMLNode = False
        End Try
    End Function

    Public Sub New()
        ' Initialize to Property Defaults ?
        InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        ' Gives the qualified element name EMR:TemplatesNamespace.
        mvarClsSchemaName = "TemplatesNamespace"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument()
    End Sub



    ''' <summary>
    ''' Strips only child elements; the text written through vString is a text node and survives.
    ''' </summary>
    Private Sub GenerateXML()
        Dim xNode As XmlNode
        Dim xNodeList As XmlNodeList
        Dim xAttr As XmlAttribute
        Dim objChild As XmlNode

        InitElement() 'rebuild node
        xNodeList = mvarXMLElement.SelectNodes("./*")

        For Each objChild In xNodeList
            mvarXMLElement.removeChild(objChild)
        Next

        xNodeList = Nothing
        xNode = Nothing
        xAttr = Nothing
    End Sub

    Private Sub LoadNodes()
        mvarXMLElement = mvarXMLDOM.DocumentElement
    End Sub

    Public Property aID() As Object
        Get
            Call InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("ID", CType(value, String))
        End Set
    End Property

    Public Property aClass() As Object
        Get
            Call InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Class", CType(value, String))
        End Set
    End Property

    Public Property aAlias() As Object
        Get
            Call InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Alias", CType(value, String))
        End Set
    End Property

    Public Property aKey() As Object
        Get
            Call InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Key", CType(value, String))
        End Set
    End Property

    Public Property aKeyCase() As Object
        Get
            Call InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
#If ValidationsTrue Then
            ' Accepts the same set of values as xEMRTemplates.aKeyCase; the error source names
            ' this class.
            Select Case value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If mvarSTValidations Then
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRTemplatesNamespace.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select
#End If
            mvarXMLElement.SetAttribute("KeyCase", CType(value, String))
        End Set
    End Property

    Public Property aType() As Object
        Get
            Call InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Type", CType(value, String))
        End Set
    End Property

    Public Property aSubtype() As Object
        Get
            Call InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Subtype", CType(value, String))
        End Set
    End Property

    Public Property ahref() As Object
        Get
            Call InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("href", CType(value, String))
        End Set
    End Property

    ''' <summary>
    ''' Reading returns the concatenated text of the element and all its descendants, so after a
    ''' node with child elements is loaded, the result mixes their text.
    ''' </summary>
    Public Property vString() As String
        Get
            Call InitElement()
            vString = mvarXMLElement.InnerText
        End Get
        Set(ByVal value As String)
            Call InitElement()
            If Not value Is Nothing Then
                ' An empty string takes the InnerXml path, which removes every child of the
                ' element and leaves it empty. mvarIsEmpty records which path the last assignment
                ' took.
                If value.Length = 0 Or value = "" Then
                    mvarIsEmpty = True
                Else
                    mvarIsEmpty = False
                End If
            Else
                mvarIsEmpty = False
            End If

            ' Set Property Value Here
            If mvarIsEmpty Then
                mvarXMLElement.InnerXml = value
            Else
                ' InnerText escapes markup, so "<b>" is stored as text and serialized as
                ' "&lt;b&gt;", not as a child element.
                mvarXMLElement.InnerText = value
            End If

        End Set
    End Property

End Class

''' <summary>
''' Represents the Category element. Apart from its schema name and error source text, it matches
''' xEMRTemplatesNamespace member for member, including the plain-text vString content.
''' </summary>
Public Class xEMRCategory


    Private mvarNamespacePrefix As String 'local copy
    Private mvarNamespace As String 'local copy
    Private mvarClsNamespace As String 'local copy
    Private mvarClsSchemaName As String 'local copy
    Private mvarXMLElement As XmlElement 'local copy
    Private mvarXMLDOM As XmlDocument 'local copy
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer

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

    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix + ":" + mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.appendchild(mvarXMLElement)
        End If
    End Sub

    Public ReadOnly Property xmlNode() As XmlElement
        Get
            GenerateXML() 'refresh node content
            xmlNode = mvarXMLElement
        End Get
    End Property

    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Try
            With mvarXMLDOM
                If Not (.DocumentElement Is Nothing) Then
                    .removeChild(.DocumentElement)
                End If
                If Not (objXMLNode Is Nothing) Then
                    .appendChild(.importNode(objXMLNode, True))
                End If
                LoadNodes()
            End With
            LoadXMLNode = True
        Catch Ex As Exception
            LoadXMLNode = False
        End Try
    End Function

    Public Sub New()
        ' Initialize to Property Defaults ?
        InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        ' Gives the qualified element name EMR:Category.
        mvarClsSchemaName = "Category"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument()
    End Sub

    ''' <summary>
    ''' As in the other classes, removes child elements before xmlNode returns the element;
    ''' attributes and text stay.
    ''' </summary>
    Private Sub GenerateXML()
        Dim xNode As XmlNode
        Dim xNodeList As XmlNodeList
        Dim xAttr As XmlAttribute
        Dim objChild As XmlNode

        InitElement() 'rebuild node
        xNodeList = mvarXMLElement.SelectNodes("./*")

        For Each objChild In xNodeList
            mvarXMLElement.removeChild(objChild)
        Next

        xNodeList = Nothing
        xNode = Nothing
        xAttr = Nothing


    End Sub

    Private Sub LoadNodes()
        mvarXMLElement = mvarXMLDOM.DocumentElement
    End Sub


    Public Property aID() As Object
        Get
            Call InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("ID", CType(value, String))
        End Set
    End Property

    Public Property aClass() As Object
        Get
            Call InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Class", CType(value, String))
        End Set
    End Property

    Public Property aAlias() As Object
        Get
            Call InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Alias", CType(value, String))
        End Set
    End Property

    Public Property aKey() As Object
        Get
            Call InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Key", CType(value, String))
        End Set
    End Property

    Public Property aKeyCase() As Object
        Get
            Call InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
#If ValidationsTrue Then
            Select Case value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If mvarSTValidations Then
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRCategory.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select
#End If
            mvarXMLElement.SetAttribute("KeyCase", CType(value, String))
        End Set
    End Property

    Public Property aType() As Object
        Get
            Call InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Type", CType(value, String))
        End Set
    End Property

    Public Property aSubtype() As Object
        Get
            Call InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Subtype", CType(value, String))
        End Set
    End Property

    Public Property ahref() As Object
        Get
            Call InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("href", CType(value, String))
        End Set
    End Property


    ''' <summary>
    ''' Follows the same rules as xEMRTemplatesNamespace.vString: reading concatenates descendant
    ''' text, and assigning an empty string clears all children.
    ''' </summary>
    Public Property vString() As String
        Get
            Call InitElement()
            vString = mvarXMLElement.InnerText
        End Get
        Set(ByVal value As String)
            Call InitElement()
            If Not value Is Nothing Then
                If value.Length = 0 Or value = "" Then
                    mvarIsEmpty = True
                Else
                    mvarIsEmpty = False
                End If
            Else
                mvarIsEmpty = False
            End If

            ' Set Property Value Here
            If mvarIsEmpty Then
                mvarXMLElement.InnerXml = value
            Else
                ' Non-empty values, including markup characters, are stored as a single text node
                ' that replaces any children loaded earlier.
                mvarXMLElement.InnerText = value
            End If

        End Set
    End Property

End Class
