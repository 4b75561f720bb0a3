' Four classes each wrap a private XmlDocument holding one root element in the "EMR" prefixed
' namespace, named LoginName, DisplayName, Identifier or MRA. An instance starts with an empty
' document: the element is created on the first property access, or taken from a node passed to
' LoadXMLNode, which swaps in an imported copy as the new root. Attribute properties read and
' write same-named attributes on that element, vString reads and writes its text, and xmlNode
' hands out the live element after stripping its child elements. In each class mvarXMLElement is
' only set by InitElement and LoadNodes, and every member reads or writes through it.
Option Strict Off
Option Explicit On

Imports System.Xml

''' <summary>
''' Holds one EMR:LoginName element; every public member works on mvarXMLElement, which is built on
''' demand or taken over from a loaded node.
''' </summary>
Public Class xEMRLoginName

    'local variable(s) to hold property value(s)
    Private mvarNamespacePrefix As String 'local copy
    ''' <summary>
    ''' Set in the constructor, but element creation below reads mvarClsNamespace instead.
    ''' </summary>
    Private mvarNamespace As String 'local copy
    Private mvarClsNamespace As String 'local copy
    Private mvarClsSchemaName As String 'local copy
    ''' <summary>
    ''' Nothing until InitElement or LoadNodes sets it; once set it is the DocumentElement of
    ''' mvarXMLDOM, so property writes land in this object's own document.
    ''' </summary>
    Private mvarXMLElement As XmlElement 'local copy
    ''' <summary>
    ''' Owner document for the element; a node made by another document cannot be appended here
    ''' directly, which is why LoadXMLNode imports it.
    ''' </summary>
    Private mvarXMLDOM As XmlDocument 'local copy

    ''' <summary>
    ''' True only when the latest vString assignment was a non-null zero-length string; it is read
    ''' only inside that setter.
    ''' </summary>
    Private mvarIsEmpty As Boolean 'local copy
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

    ''' <summary>
    ''' Creates the root lazily when none is cached. With prefix "EMR" and schema name "LoginName"
    ''' the qualified name is "EMR:LoginName" in mvarClsNamespace; an empty prefix gives an
    ''' unprefixed name in that same namespace.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix + ":" + mvarClsSchemaName, mvarClsNamespace)
            End If
            ' Appending makes the new element the document root; the Nothing check above keeps
            ' this to one append per empty document, since a document accepts only one element
            ' child.
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    ''' <summary>
    ''' Returns the live element, not a copy, so changes the caller makes to it change this object;
    ''' to place it in another document the caller must import it.
    ''' </summary>
    Public ReadOnly Property xmlNode() As XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Replaces the wrapped element with a copy of objXMLNode and returns True, or returns False if
    ''' any step throws.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Try
            With mvarXMLDOM
                ' The old root must go first because the document can hold only one element;
                ' without this the AppendChild below would throw and the call would report False.
                If Not (.DocumentElement Is Nothing) Then .RemoveChild(.DocumentElement)
                ' ImportNode with deep=True copies the node and its whole subtree into this
                ' document, so the caller's node is not moved despite ByRef; a Nothing input
                ' appends nothing and leaves the document empty.
                If Not (objXMLNode Is Nothing) Then .AppendChild(.ImportNode(objXMLNode, True))
                ' Re-points the cache at the new root; after a Nothing input it becomes Nothing,
                ' so the next property access builds a fresh empty element through InitElement.
                LoadNodes()
            End With
            LoadXMLNode = True
        Catch loadxmlnodeExcept As Exception
            LoadXMLNode = False
        End Try
    End Function


    ''' <summary>
    ''' The document is created first; the element itself is not made here, so a new instance stays
    ''' empty until a property is touched or LoadXMLNode is called.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "LoginName"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument
    End Sub


    Private Sub GenerateXML()
        Dim objXMLAttribute As XmlAttribute

        InitElement()


        Dim objChildList As XmlNodeList = mvarXMLElement.SelectNodes("./*")
        For Each objChild As XmlNode In objChildList
            mvarXMLElement.RemoveChild(objChild)
        Next objChild
        objChildList = Nothing

        Dim objChildNode As XmlNode

        objChildNode = Nothing
        objXMLAttribute = Nothing
    End Sub

    Private Sub LoadNodes()
        ' The loaded root is taken as-is; its name and namespace are not checked against
        ' "LoginName" or mvarClsNamespace.
        mvarXMLElement = mvarXMLDOM.DocumentElement
    End Sub

    '=====aID
    Public Property aID() As Object
        Get
            ' Every accessor calls InitElement first, so even reading an attribute on a new
            ' instance creates and attaches the empty root element.
            InitElement()
            ' GetAttribute yields an empty string for a missing attribute, so a caller cannot tell
            ' an absent ID from ID="".
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            ' With Option Strict Off the Object value is implicitly converted to String for
            ' SetAttribute, so 42 is stored as "42".
            mvarXMLElement.SetAttribute("ID", Value)
        End Set
    End Property

    '=====aClass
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

    '=====aAlias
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

    '=====aKey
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

    '=====aKeyCase
    Public Property aKeyCase() As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            ' The four empty cases accept "Title", "Lower", "Upper" and "Mixed"; any other value
            ' falls to Case Else.
            Select Case Value
                Case "Title"

                Case "Lower"

                Case "Upper"

                Case "Mixed"
                Case Else
                    ' An error is raised, and SetAttribute skipped, only when mvarSTValidations is
                    ' True; with it False an unknown value such as "Camel" is still written as
                    ' KeyCase="Camel".
                    If mvarSTValidations = True Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRLoginName.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            mvarXMLElement.SetAttribute("KeyCase", Value)
        End Set
    End Property

    '=====aType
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

    '=====aSubtype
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

    '=====ahref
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

    '=====vString
    Public Property vString() As String
        Get
            InitElement()
            ' InnerText joins the text of all descendants; once GenerateXML has removed the child
            ' elements it is just the element's own text.
            vString = mvarXMLElement.InnerText
        End Get
        Set(ByVal Value As String)
            InitElement()
            ' Three outcomes: non-null and empty sets mvarIsEmpty True, non-empty sets it False,
            ' and Nothing also sets it False, so a null value takes the InnerText branch.
            If Not Value Is Nothing Then
                ' For a non-null string both tests mean the same thing; Or evaluates both, which
                ' is harmless here because Value is known not to be Nothing.
                If Value.Length = 0 Or Value = "" Then
                    mvarIsEmpty = True
                Else
                    mvarIsEmpty = False
                End If
            Else
                mvarIsEmpty = False
            End If

            If mvarIsEmpty = True Then
                ' Assigning an empty string to InnerXml removes every child node, leaving an
                ' element with only its attributes.
                mvarXMLElement.InnerXml = Value
            Else
                ' InnerText replaces all children with a single text node and escapes markup, so
                ' "a<b" is kept as text and serialized as "a&lt;b" rather than parsed.
                mvarXMLElement.InnerText = Value
            End If
        End Set
    End Property

End Class

''' <summary>
''' Same structure and behaviour as xEMRLoginName, but the element it builds is EMR:DisplayName.
''' </summary>
Public Class xEMRDisplayName

    'local variable(s) to hold property value(s)
    Private mvarNamespacePrefix As String 'local copy
    Private mvarNamespace As String 'local copy
    Private mvarClsNamespace As String 'local copy
    Private mvarClsSchemaName As String 'local copy
    ''' <summary>
    ''' The cached root of mvarXMLDOM; stays Nothing until InitElement or LoadNodes assigns it.
    ''' </summary>
    Private mvarXMLElement As XmlElement 'local copy
    Private mvarXMLDOM As XmlDocument 'local copy

    Private mvarIsEmpty As Boolean 'local copy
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

    ''' <summary>
    ''' Builds "EMR:DisplayName" in mvarClsNamespace on first use and makes it the document root;
    ''' skipped whenever an element is already cached.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix + ":" + mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    Public ReadOnly Property xmlNode() As XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Drops the current root, imports a deep copy of objXMLNode, then re-caches DocumentElement; a
    ''' Nothing argument leaves the document empty, and a failure anywhere returns False.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Try
            With mvarXMLDOM
                If Not (.DocumentElement Is Nothing) Then .RemoveChild(.DocumentElement)
                If Not (objXMLNode Is Nothing) Then .AppendChild(.ImportNode(objXMLNode, True))
                LoadNodes()
            End With
            LoadXMLNode = True
        Catch loadxmlnodeExcept As Exception
            LoadXMLNode = False
        End Try
    End Function


    ''' <summary>
    ''' Only the document is made here; the schema name "DisplayName" decides the element name
    ''' InitElement will create later.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "DisplayName"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument
    End Sub


    ''' <summary>
    ''' Strips child elements but keeps text nodes and attributes, so the xmlNode getter always
    ''' returns a flat element.
    ''' </summary>
    Private Sub GenerateXML()
        Dim objXMLAttribute As XmlAttribute

        InitElement()


        Dim objChildList As XmlNodeList = mvarXMLElement.SelectNodes("./*")
        For Each objChild As XmlNode In objChildList
            mvarXMLElement.RemoveChild(objChild)
        Next objChild
        objChildList = Nothing

        Dim objChildNode As XmlNode

        objChildNode = Nothing
        objXMLAttribute = Nothing
    End Sub

    Private Sub LoadNodes()
        mvarXMLElement = mvarXMLDOM.DocumentElement
    End Sub

    '=====aID
    Public Property aID() As Object
        Get
            ' Reading creates the root if needed; an absent attribute reads back as an empty
            ' string.
            InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("ID", Value)
        End Set
    End Property

    '=====aClass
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

    '=====aAlias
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

    '=====aKey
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

    '=====aKeyCase
    Public Property aKeyCase() As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            ' Accepts the same four KeyCase names; others are rejected only when mvarSTValidations
            ' is True, and otherwise stored unchanged.
            Select Case Value
                Case "Title"

                Case "Lower"

                Case "Upper"

                Case "Mixed"
                Case Else
                    If mvarSTValidations = True Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRDisplayName.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            mvarXMLElement.SetAttribute("KeyCase", Value)
        End Set
    End Property

    '=====aType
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

    '=====aSubtype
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

    '=====ahref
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

    '=====vString
    Public Property vString() As String
        Get
            InitElement()
            vString = mvarXMLElement.InnerText
        End Get
        Set(ByVal Value As String)
            InitElement()
            ' Null goes to the InnerText branch; a zero-length string clears all children through
            ' InnerXml.
            If Not Value Is Nothing Then
                If Value.Length = 0 Or Value = "" Then
                    mvarIsEmpty = True
                Else
                    mvarIsEmpty = False
                End If
            Else
                mvarIsEmpty = False
            End If

            If mvarIsEmpty = True Then
                mvarXMLElement.InnerXml = Value
            Else
                mvarXMLElement.InnerText = Value
            End If
        End Set
    End Property

End Class

''' <summary>
''' Same structure and behaviour as xEMRLoginName, but the element it builds is EMR:Identifier.
''' </summary>
Public Class xEMRIdentifier

    'local variable(s) to hold property value(s)
    Private mvarNamespacePrefix As String 'local copy
    Private mvarNamespace As String 'local copy
    Private mvarClsNamespace As String 'local copy
    Private mvarClsSchemaName As String 'local copy
    Private mvarXMLElement As XmlElement 'local copy
    Private mvarXMLDOM As XmlDocument 'local copy

    Private mvarIsEmpty As Boolean 'local copy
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

    ''' <summary>
    ''' On first use creates "EMR:Identifier" (or plain "Identifier" if the prefix were empty) and
    ''' appends it as the single document root.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix + ":" + mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    Public ReadOnly Property xmlNode() As XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' After success mvarXMLElement is the imported copy's root, whatever its name; the caller's
    ''' node stays in its own document.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Try
            With mvarXMLDOM
                If Not (.DocumentElement Is Nothing) Then .RemoveChild(.DocumentElement)
                If Not (objXMLNode Is Nothing) Then .AppendChild(.ImportNode(objXMLNode, True))
                LoadNodes()
            End With
            LoadXMLNode = True
        Catch loadxmlnodeExcept As Exception
            LoadXMLNode = False
        End Try
    End Function


    Public Sub New()
        MyBase.New()
        InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "Identifier"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument
    End Sub


    Private Sub GenerateXML()
        Dim objXMLAttribute As XmlAttribute

        ' GenerateXML relies on InitElement so that xmlNode on a new instance returns an empty
        ' attached element instead of Nothing.
        InitElement()


        Dim objChildList As XmlNodeList = mvarXMLElement.SelectNodes("./*")
        For Each objChild As XmlNode In objChildList
            mvarXMLElement.RemoveChild(objChild)
        Next objChild
        objChildList = Nothing

        Dim objChildNode As XmlNode

        objChildNode = Nothing
        objXMLAttribute = Nothing
    End Sub

    Private Sub LoadNodes()
        mvarXMLElement = mvarXMLDOM.DocumentElement
    End Sub

    '=====aID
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

    '=====aClass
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

    '=====aAlias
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

    '=====aKey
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

    '=====aKeyCase
    Public Property aKeyCase() As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            ' The accepted KeyCase values are "Title", "Lower", "Upper" and "Mixed"; the error
            ' path depends on mvarSTValidations.
            Select Case Value
                Case "Title"

                Case "Lower"

                Case "Upper"

                Case "Mixed"
                Case Else
                    If mvarSTValidations = True Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRIdentifier.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            mvarXMLElement.SetAttribute("KeyCase", Value)
        End Set
    End Property

    '=====aType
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

    '=====aSubtype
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

    '=====ahref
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

    '=====vString
    Public Property vString() As String
        Get
            InitElement()
            vString = mvarXMLElement.InnerText
        End Get
        Set(ByVal Value As String)
            ' The element is created before the text is written, so setting vString on a new
            ' instance also attaches the root.
            InitElement()
            If Not Value Is Nothing Then
                If Value.Length = 0 Or Value = "" Then
                    mvarIsEmpty = True
                Else
                    mvarIsEmpty = False
                End If
            Else
                mvarIsEmpty = False
            End If

            If mvarIsEmpty = True Then
                mvarXMLElement.InnerXml = Value
            Else
                mvarXMLElement.InnerText = Value
            End If
        End Set
    End Property

End Class

''' <summary>
''' Same structure and behaviour as xEMRLoginName, but the element it builds is EMR:MRA.
''' </summary>
Public Class xEMRMRA

    'local variable(s) to hold property value(s)
    Private mvarNamespacePrefix As String 'local copy
    Private mvarNamespace As String 'local copy
    Private mvarClsNamespace As String 'local copy
    Private mvarClsSchemaName As String 'local copy
    Private mvarXMLElement As XmlElement 'local copy
    Private mvarXMLDOM As XmlDocument 'local copy

    Private mvarIsEmpty As Boolean 'local copy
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
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    Public ReadOnly Property xmlNode() As XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' The root is swapped for an imported copy; an exception from any step yields False instead of
    ''' propagating.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Try
            With mvarXMLDOM
                If Not (.DocumentElement Is Nothing) Then .RemoveChild(.DocumentElement)
                If Not (objXMLNode Is Nothing) Then .AppendChild(.ImportNode(objXMLNode, True))
                LoadNodes()
            End With
            LoadXMLNode = True
        Catch loadxmlnodeExcept As Exception
            LoadXMLNode = False
        End Try
    End Function


    Public Sub New()
        MyBase.New()
        InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        ' "MRA" becomes the local name of the element that InitElement creates, giving "EMR:MRA".
        mvarClsSchemaName = "MRA"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument
    End Sub


    ''' <summary>
    ''' Removes each child element of the root; text content and attributes set through the
    ''' properties are kept.
    ''' </summary>
    Private Sub GenerateXML()
        Dim objXMLAttribute As XmlAttribute

        InitElement()


        Dim objChildList As XmlNodeList = mvarXMLElement.SelectNodes("./*")
        For Each objChild As XmlNode In objChildList
            mvarXMLElement.RemoveChild(objChild)
        Next objChild
        objChildList = Nothing

        Dim objChildNode As XmlNode

        objChildNode = Nothing
        objXMLAttribute = Nothing
    End Sub

    Private Sub LoadNodes()
        mvarXMLElement = mvarXMLDOM.DocumentElement
    End Sub

    '=====aID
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

    '=====aClass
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

    '=====aAlias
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

    '=====aKey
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

    '=====aKeyCase
    Public Property aKeyCase() As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            ' The empty cases let the four known KeyCase names reach SetAttribute; anything else
            ' reaches it only when validation is off.
            Select Case Value
                Case "Title"

                Case "Lower"

                Case "Upper"

                Case "Mixed"
                Case Else
                    If mvarSTValidations = True Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRMRA.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            mvarXMLElement.SetAttribute("KeyCase", Value)
        End Set
    End Property

    '=====aType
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

    '=====aSubtype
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

    '=====ahref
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

    '=====vString
    Public Property vString() As String
        Get
            InitElement()
            vString = mvarXMLElement.InnerText
        End Get
        Set(ByVal Value As String)
            InitElement()
            If Not Value Is Nothing Then
                If Value.Length = 0 Or Value = "" Then
                    mvarIsEmpty = True
                Else
                    mvarIsEmpty = False
                End If
            Else
                mvarIsEmpty = False
            End If

            ' An empty value clears the element through InnerXml; any other value, including
            ' Nothing, is written through InnerText as escaped text.
            If mvarIsEmpty = True Then
                mvarXMLElement.InnerXml = Value
            Else
                mvarXMLElement.InnerText = Value
            End If
        End Set
    End Property

End Class
