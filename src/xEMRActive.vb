''' <summary>
''' Wraps a single element named Active, held as the root of its own XmlDocument, and exposes its
''' attributes plus a true/false text value; the element is built on first access or taken from a
''' node passed to LoadXMLNode.
''' </summary>
Public Class xEMRActive

    ''' <summary>
    ''' Joined to mvarClsSchemaName with a colon by InitElement; an empty value makes the element
    ''' take mvarClsNamespace as its default namespace instead of carrying a prefix.
    ''' </summary>
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    ''' <summary>
    ''' Namespace URI passed to CreateNode when the element is built, and returned by ClsNamespace.
    ''' </summary>
    Private mvarClsNamespace As String
    ''' <summary>
    ''' Local name of the element; with the prefix set in New, InitElement builds the qualified name
    ''' "EMR:Active".
    ''' </summary>
    Private mvarClsSchemaName As String

    ''' <summary>
    ''' The element every property reads and writes. It stays Nothing until InitElement builds it or
    ''' LoadNodes points it at an imported root, and it belongs to mvarXMLDOM, so another document
    ''' must ImportNode it before appending it.
    ''' </summary>
    Private mvarXMLElement As XML.XmlElement
    Private mvarXMLDOM As XML.XmlDocument
    Private mvarIsEmpty As Boolean

    Private iStatus As Integer

    ReadOnly Property ClsNamespace() As String
        Get
            ClsNamespace = mvarClsNamespace
        End Get
    End Property

    ReadOnly Property NamespacePrefix() As String
        Get
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property

    ''' <summary>
    ''' Builds the element once, on first need, and makes it the document root. Because an
    ''' XmlDocument holds only one root element, this relies on mvarXMLDOM having no root whenever
    ''' mvarXMLElement is Nothing, which is the case after New and after LoadXMLNode(Nothing).
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                ' CreateNode splits a qualified name at the colon, so "EMR:Active" gives prefix
                ' "EMR" and LocalName "Active"; with no prefix the bare name is used.
                mvarXMLElement = mvarXMLDOM.CreateNode(XML.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(XML.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            ' Later calls skip this block because mvarXMLElement is no longer Nothing, so the root
            ' is appended only once.
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    ''' <summary>
    ''' Returns the live element rather than a copy, after GenerateXML has removed its child
    ''' elements; edits made through the returned node show up in this object's properties.
    ''' </summary>
    ReadOnly Property xmlNode() As XML.XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Replaces the document root with a deep copy of the supplied node and points every property
    ''' at that copy, leaving the caller's node untouched. Any exception is swallowed and reported
    ''' as False.
    ''' </summary>
    Function LoadXMLNode(ByRef objXMLNode As XML.XmlNode) As Boolean
        '--- purpose: stores the supplied xml node in this obj

        Try
            With mvarXMLDOM
                ' The old root must be removed first, because AppendChild throws when the document
                ' already has a root element.
                If Not .DocumentElement Is Nothing Then .RemoveChild(.DocumentElement)

                ' Import the new node
                If Not objXMLNode Is Nothing Then .AppendChild(.ImportNode(objXMLNode, True))
                ' The imported root is accepted whatever its name or namespace, and properties
                ' then work on it as it came in. If objXMLNode was Nothing, the document now has
                ' no root, mvarXMLElement becomes Nothing, and the next access builds a fresh
                ' empty element.
                LoadNodes()
            End With

            LoadXMLNode = True

        Catch ex As Exception

            ' A failure after the old root was removed means LoadNodes is never reached, so
            ' mvarXMLElement keeps referring to the previous, now detached element.
            LoadXMLNode = False

        End Try

    End Function

    ''' <summary>
    ''' Sets up only the empty document and the naming fields. The element is not built until a
    ''' property first calls InitElement, so these fields must be set before any member is used.
    ''' </summary>
    Public Sub New()

        InitDOM()

        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "Active"

    End Sub

    ''' <summary>
    ''' Each instance gets its own document, so elements of separate instances never share an owner
    ''' document.
    ''' </summary>
    Private Sub InitDOM()

        ' Create the underlying xml document
        mvarXMLDOM = New XML.XmlDocument

    End Sub

    Private Sub GenerateXML()
        '  the underlying XML is only refreshed when 
        '  the XML property is read. This can be quite
        '  time-consuming, so we want to do it only once
        '  per cls lifetime. This also eliminates the need
        '  for setting all the attributes of the XML element.

        ' always init the XML element
        InitElement()

        '  always delete all nodes in the XML element -
        '  state could have changed

        Dim objChildNodes As XML.XmlNodeList
        Dim objChildNode As XML.XmlNode
        objChildNodes = mvarXMLElement.SelectNodes("./*")

        For Each objChildNode In objChildNodes
            mvarXMLElement.RemoveChild(objChildNode)
        Next 'objChildNode
        '  release
        objChildNodes = Nothing
        objChildNode = Nothing

    End Sub

    Private Sub LoadNodes()

        '  This method should be run after the XML is loaded from a file/string/etc
        '  After refreshing the DOM (used when loading a DOM), the element sub-nodes 
        '  need to be refreshed

        mvarXMLElement = mvarXMLDOM.DocumentElement

    End Sub

    ''' <summary>
    ''' Each attribute property follows the same pattern. InitElement guarantees that an element
    ''' exists, GetAttribute returns an empty string rather than Nothing when the attribute is
    ''' absent, and SetAttribute converts the Object value to a string and writes an unprefixed
    ''' attribute, replacing any earlier value.
    ''' </summary>
    Public Property aID() As Object
        Get
            InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("ID", sNewValue)
        End Set
    End Property

    Public Property aClass() As Object
        Get
            InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Class", sNewValue)
        End Set
    End Property

    Public Property aAlias() As Object
        Get
            InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Alias", sNewValue)
        End Set
    End Property

    Public Property aKey() As Object
        Get
            InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Key", sNewValue)
        End Set
    End Property

    ''' <summary>
    ''' Only "Title", "Lower", "Upper" and "Mixed" pass the check below; their Case branches are
    ''' empty and simply fall through to the write.
    ''' </summary>
    Public Property aKeyCase() As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            Select Case sNewValue
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    ' Any other value, for example "Camel", is still written unless
                    ' mvarSTValidations is set. In that case Err.Raise throws before SetAttribute
                    ' runs, and the earlier KeyCase value stays.
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRActive.aKeyCase", "Invalid enumeration value '" + sNewValue + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            mvarXMLElement.SetAttribute("KeyCase", sNewValue)
        End Set
    End Property

    Public Property aType() As Object
        Get
            InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Type", sNewValue)
        End Set
    End Property

    Public Property aSubtype() As Object
        Get
            InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", sNewValue)
        End Set
    End Property

    Public Property ahref() As Object
        Get
            InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("href", sNewValue)
        End Set
    End Property

    ''' <summary>
    ''' Text content of the element, read and written as lowercase "true" or "false"; Nothing stands
    ''' for no content in both directions.
    ''' </summary>
    Public Property vBoolean() As Boolean?
        Get
            InitElement()
            ' Empty text leaves the result as Nothing rather than False. XmlConvert.ToBoolean
            ' accepts "true", "false", "1" or "0" (lowercased first, so any letter case reads) and
            ' throws FormatException on forms such as "yes".
            If mvarXMLElement.InnerText <> "" Then vBoolean = System.Xml.XmlConvert.ToBoolean(LCase(mvarXMLElement.InnerText))

        End Get

        Set(ByVal sNewValue As Boolean?)
            InitElement()
            ' Assigning an empty string to InnerXml removes every child node, so Nothing leaves an
            ' empty element, which the getter then reads as Nothing.
            If Not sNewValue.HasValue Then
                mvarXMLElement.InnerXml = ""
            ElseIf mvarIsEmpty Then
                mvarXMLElement.InnerXml = LCase(sNewValue)
            Else
                ' LCase turns True into "true", which the getter reads back through
                ' XmlConvert.ToBoolean; InnerText replaces any existing children with a single
                ' text node.
                mvarXMLElement.InnerText = LCase(sNewValue)
            End If

        End Set
    End Property
End Class

''' <summary>
''' Same element wrapper as xEMRActive, with the root named FirstNameNew, but its content is a
''' string exposed through vString instead of a boolean.
''' </summary>
Public Class xEMRFirstNameNew

    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String

    ''' <summary>
    ''' Nothing until first access or a load. After LoadXMLNode it is the imported copy, not the
    ''' node the caller passed in.
    ''' </summary>
    Private mvarXMLElement As XML.XmlElement
    Private mvarXMLDOM As XML.XmlDocument
    ''' <summary>
    ''' Records whether the last value written through vString was an empty string; that setter uses
    ''' it to choose between InnerXml and InnerText.
    ''' </summary>
    Private mvarIsEmpty As Boolean

    Private iStatus As Integer

    ReadOnly Property ClsNamespace() As String
        Get
            ClsNamespace = mvarClsNamespace
        End Get
    End Property

    ReadOnly Property NamespacePrefix() As String
        Get
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property

    ''' <summary>
    ''' Lazily creates "EMR:FirstNameNew" in mvarClsNamespace and appends it as the only root; every
    ''' property calls this first, so none of them sees Nothing.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(XML.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(XML.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    ReadOnly Property xmlNode() As XML.XmlElement
        Get
            ' Strips child elements before the element is handed out, while text set through
            ' vString and all attributes remain.
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Swaps the root for an imported deep copy and returns True, or returns False on any
    ''' exception. A text node, for instance, cannot be a document root, so AppendChild throws and
    ''' the method reports False.
    ''' </summary>
    Function LoadXMLNode(ByRef objXMLNode As XML.XmlNode) As Boolean
        '--- purpose: stores the supplied xml node in this obj

        Try
            With mvarXMLDOM
                If Not .DocumentElement Is Nothing Then .RemoveChild(.DocumentElement)

                ' Import the new node
                If Not objXMLNode Is Nothing Then .AppendChild(.ImportNode(objXMLNode, True))
                ' Retargets mvarXMLElement at the new root, so the properties act on the loaded
                ' content rather than on the removed element.
                LoadNodes()
            End With

            LoadXMLNode = True

        Catch ex As Exception

            LoadXMLNode = False

        End Try

    End Function

    ''' <summary>
    ''' The element name "FirstNameNew" is only used when InitElement first runs, so changing it
    ''' later would not rename an element that already exists.
    ''' </summary>
    Public Sub New()

        InitDOM()

        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "FirstNameNew"

    End Sub

    Private Sub InitDOM()

        ' Create the underlying xml document
        mvarXMLDOM = New XML.XmlDocument

    End Sub

    Private Sub GenerateXML()
        '  the underlying XML is only refreshed when 
        '  the XML property is read. This can be quite
        '  time-consuming, so we want to do it only once
        '  per cls lifetime. This also eliminates the need
        '  for setting all the attributes of the XML element.

        ' always init the XML element
        InitElement()

        '  always delete all nodes in the XML element -
        '  state could have changed

        Dim objChildNodes As XML.XmlNodeList
        Dim objChildNode As XML.XmlNode
        ' Element children are removed, while text nodes are kept, so vString still returns its
        ' value after xmlNode is read.
        objChildNodes = mvarXMLElement.SelectNodes("./*")

        For Each objChildNode In objChildNodes
            mvarXMLElement.RemoveChild(objChildNode)
        Next 'objChildNode
        '  release
        objChildNodes = Nothing
        objChildNode = Nothing

    End Sub

    Private Sub LoadNodes()

        '  This method should be run after the XML is loaded from a file/string/etc
        '  After refreshing the DOM (used when loading a DOM), the element sub-nodes 
        '  need to be refreshed

        mvarXMLElement = mvarXMLDOM.DocumentElement

    End Sub

    ''' <summary>
    ''' Attribute reads return an empty string for a missing attribute, so an unset ID and an ID set
    ''' to "" look the same.
    ''' </summary>
    Public Property aID() As Object
        Get
            InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("ID", sNewValue)
        End Set
    End Property

    Public Property aClass() As Object
        Get
            InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Class", sNewValue)
        End Set
    End Property

    Public Property aAlias() As Object
        Get
            InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Alias", sNewValue)
        End Set
    End Property

    Public Property aKey() As Object
        Get
            InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Key", sNewValue)
        End Set
    End Property

    ''' <summary>
    ''' Values are validated against the same four names as in xEMRActive; a rejected value is
    ''' written anyway unless mvarSTValidations makes Err.Raise throw first.
    ''' </summary>
    Public Property aKeyCase() As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            Select Case sNewValue
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRFirstNameNew.aKeyCase", "Invalid enumeration value '" + sNewValue + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            mvarXMLElement.SetAttribute("KeyCase", sNewValue)
        End Set
    End Property

    Public Property aType() As Object
        Get
            InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Type", sNewValue)
        End Set
    End Property

    Public Property aSubtype() As Object
        Get
            InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", sNewValue)
        End Set
    End Property

    Public Property ahref() As Object
        Get
            InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("href", sNewValue)
        End Set
    End Property

    ''' <summary>
    ''' String content of the element. The getter uses InnerText, which joins the text of all
    ''' descendants, so a loaded node with nested elements reads as their combined text until
    ''' xmlNode strips those elements.
    ''' </summary>
    Public Property vString() As String
        Get
            InitElement()
            vString = mvarXMLElement.InnerText
        End Get

        Set(ByVal sNewValue As String)
            InitElement()
            ' Nothing is not counted as empty: it clears the flag and is passed to InnerText, just
            ' like a non-empty string.
            If sNewValue Is Nothing Then
                mvarIsEmpty = False
            ElseIf sNewValue.Length = 0 Or sNewValue = "" Then
                mvarIsEmpty = True
            Else
                mvarIsEmpty = False
            End If

            If mvarIsEmpty Then
                ' InnerXml set to an empty string removes all children. Any other value goes
                ' through InnerText and becomes a single text node, so markup characters are
                ' escaped: "A<B" is serialised as "A&lt;B".
                mvarXMLElement.InnerXml = sNewValue
            Else
                mvarXMLElement.InnerText = sNewValue
            End If

        End Set
    End Property
End Class

''' <summary>
''' Same element wrapper with the root named LastNameNew and string content through vString; apart
''' from the name it behaves exactly like xEMRFirstNameNew.
''' </summary>
Public Class xEMRLastNameNew

    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String

    ''' <summary>
    ''' Owned by mvarXMLDOM. Callers receive this same reference from xmlNode, so they can change it
    ''' without going through the properties.
    ''' </summary>
    Private mvarXMLElement As XML.XmlElement
    Private mvarXMLDOM As XML.XmlDocument
    Private mvarIsEmpty As Boolean

    Private iStatus As Integer

    ReadOnly Property ClsNamespace() As String
        Get
            ClsNamespace = mvarClsNamespace
        End Get
    End Property

    ReadOnly Property NamespacePrefix() As String
        Get
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property

    ''' <summary>
    ''' Runs before every property access. It does nothing once the element exists, whether it was
    ''' built here or set by LoadNodes.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(XML.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(XML.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    ''' <summary>
    ''' Calling this getter has a side effect: any child elements are deleted from the live element,
    ''' not just from the returned view.
    ''' </summary>
    ReadOnly Property xmlNode() As XML.XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    Function LoadXMLNode(ByRef objXMLNode As XML.XmlNode) As Boolean
        '--- purpose: stores the supplied xml node in this obj

        Try
            With mvarXMLDOM
                ' Removing the existing root is required before the import can be appended, since
                ' a document allows a single root element.
                If Not .DocumentElement Is Nothing Then .RemoveChild(.DocumentElement)

                ' Import the new node
                If Not objXMLNode Is Nothing Then .AppendChild(.ImportNode(objXMLNode, True))
                ' Must follow the append, so that mvarXMLElement picks up the new root instead of
                ' the removed one.
                LoadNodes()
            End With

            LoadXMLNode = True

        Catch ex As Exception

            LoadXMLNode = False

        End Try

    End Function

    ''' <summary>
    ''' Leaves the document without a root; the first property read or write creates the LastNameNew
    ''' element.
    ''' </summary>
    Public Sub New()

        InitDOM()

        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "LastNameNew"

    End Sub

    Private Sub InitDOM()

        ' Create the underlying xml document
        mvarXMLDOM = New XML.XmlDocument

    End Sub

    Private Sub GenerateXML()
        '  the underlying XML is only refreshed when 
        '  the XML property is read. This can be quite
        '  time-consuming, so we want to do it only once
        '  per cls lifetime. This also eliminates the need
        '  for setting all the attributes of the XML element.

        ' always init the XML element
        InitElement()

        '  always delete all nodes in the XML element -
        '  state could have changed

        Dim objChildNodes As XML.XmlNodeList
        Dim objChildNode As XML.XmlNode
        ' Element children in any namespace are matched, and attributes and text are left in
        ' place.
        objChildNodes = mvarXMLElement.SelectNodes("./*")

        For Each objChildNode In objChildNodes
            mvarXMLElement.RemoveChild(objChildNode)
        Next 'objChildNode
        '  release
        objChildNodes = Nothing
        objChildNode = Nothing

    End Sub

    Private Sub LoadNodes()

        '  This method should be run after the XML is loaded from a file/string/etc
        '  After refreshing the DOM (used when loading a DOM), the element sub-nodes 
        '  need to be refreshed

        mvarXMLElement = mvarXMLDOM.DocumentElement

    End Sub

    Public Property aID() As Object
        Get
            InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("ID", sNewValue)
        End Set
    End Property

    Public Property aClass() As Object
        Get
            InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Class", sNewValue)
        End Set
    End Property

    Public Property aAlias() As Object
        Get
            InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Alias", sNewValue)
        End Set
    End Property

    Public Property aKey() As Object
        Get
            InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Key", sNewValue)
        End Set
    End Property

    ''' <summary>
    ''' The check uses the exact strings "Title", "Lower", "Upper" and "Mixed"; only the other
    ''' values reach the Case Else branch.
    ''' </summary>
    Public Property aKeyCase() As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            Select Case sNewValue
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRLastNameNew.aKeyCase", "Invalid enumeration value '" + sNewValue + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            mvarXMLElement.SetAttribute("KeyCase", sNewValue)
        End Set
    End Property

    Public Property aType() As Object
        Get
            InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Type", sNewValue)
        End Set
    End Property

    Public Property aSubtype() As Object
        Get
            InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", sNewValue)
        End Set
    End Property

    Public Property ahref() As Object
        Get
            InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("href", sNewValue)
        End Set
    End Property

    ''' <summary>
    ''' Holds the surname text as the element's content, read back through InnerText.
    ''' </summary>
    Public Property vString() As String
        Get
            InitElement()
            vString = mvarXMLElement.InnerText
        End Get

        Set(ByVal sNewValue As String)
            ' The flag is recomputed on every write, so an empty write followed by a non-empty one
            ' switches back to InnerText.
            InitElement()
            If sNewValue Is Nothing Then
                mvarIsEmpty = False
            ElseIf sNewValue.Length = 0 Or sNewValue = "" Then
                mvarIsEmpty = True
            Else
                mvarIsEmpty = False
            End If

            If mvarIsEmpty Then
                ' With an empty string this removes all children, so the element has no content
                ' rather than an empty text node, and the getter then returns "".
                mvarXMLElement.InnerXml = sNewValue
            Else
                ' A non-empty value becomes a single text node with markup characters escaped, so
                ' "A<B" reads back unchanged.
                mvarXMLElement.InnerText = sNewValue
            End If

        End Set
    End Property
End Class

''' <summary>
''' Same element wrapper with the root named Salutation; its content is a string set and read
''' through vString.
''' </summary>
Public Class xEMRSalutation

    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String

    ''' <summary>
    ''' Either Nothing, the element built by InitElement, or the root imported by LoadXMLNode.
    ''' </summary>
    Private mvarXMLElement As XML.XmlElement
    Private mvarXMLDOM As XML.XmlDocument
    Private mvarIsEmpty As Boolean

    Private iStatus As Integer

    ReadOnly Property ClsNamespace() As String
        Get
            ClsNamespace = mvarClsNamespace
        End Get
    End Property

    ReadOnly Property NamespacePrefix() As String
        Get
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property

    ''' <summary>
    ''' Creates "EMR:Salutation" when no element exists yet; after LoadXMLNode(Nothing) it runs
    ''' again and builds a fresh element without attributes.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(XML.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(XML.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    ''' <summary>
    ''' Returns the same element instance on every call, each time with its child elements cleared
    ''' first.
    ''' </summary>
    ReadOnly Property xmlNode() As XML.XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' A deep copy is imported, so later changes to the caller's node do not reach this object, and
    ''' changes here do not reach the caller's node.
    ''' </summary>
    Function LoadXMLNode(ByRef objXMLNode As XML.XmlNode) As Boolean
        '--- purpose: stores the supplied xml node in this obj

        Try
            With mvarXMLDOM
                If Not .DocumentElement Is Nothing Then .RemoveChild(.DocumentElement)

                ' Import the new node
                If Not objXMLNode Is Nothing Then .AppendChild(.ImportNode(objXMLNode, True))
                ' Picks up the imported node as the working element, including any attributes it
                ' already carried, such as Key or KeyCase.
                LoadNodes()
            End With

            LoadXMLNode = True

        Catch ex As Exception

            LoadXMLNode = False

        End Try

    End Function

    ''' <summary>
    ''' Only the schema name differs from the sibling classes; the prefix and namespace strings are
    ''' the same.
    ''' </summary>
    Public Sub New()

        InitDOM()

        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "Salutation"

    End Sub

    Private Sub InitDOM()

        ' Create the underlying xml document
        mvarXMLDOM = New XML.XmlDocument

    End Sub

    Private Sub GenerateXML()
        '  the underlying XML is only refreshed when 
        '  the XML property is read. This can be quite
        '  time-consuming, so we want to do it only once
        '  per cls lifetime. This also eliminates the need
        '  for setting all the attributes of the XML element.

        ' always init the XML element
        InitElement()

        '  always delete all nodes in the XML element -
        '  state could have changed

        Dim objChildNodes As XML.XmlNodeList
        Dim objChildNode As XML.XmlNode
        ' Elements nested inside the salutation are dropped, while its text, for example "Dr", is
        ' kept.
        objChildNodes = mvarXMLElement.SelectNodes("./*")

        For Each objChildNode In objChildNodes
            mvarXMLElement.RemoveChild(objChildNode)
        Next 'objChildNode
        '  release
        objChildNodes = Nothing
        objChildNode = Nothing

    End Sub

    Private Sub LoadNodes()

        '  This method should be run after the XML is loaded from a file/string/etc
        '  After refreshing the DOM (used when loading a DOM), the element sub-nodes 
        '  need to be refreshed

        mvarXMLElement = mvarXMLDOM.DocumentElement

    End Sub

    Public Property aID() As Object
        Get
            InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("ID", sNewValue)
        End Set
    End Property

    Public Property aClass() As Object
        Get
            InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Class", sNewValue)
        End Set
    End Property

    Public Property aAlias() As Object
        Get
            InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Alias", sNewValue)
        End Set
    End Property

    Public Property aKey() As Object
        Get
            InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Key", sNewValue)
        End Set
    End Property

    ''' <summary>
    ''' KeyCase is read back as stored. Values written while validation was off are returned as they
    ''' are, even if they are not among the four accepted names.
    ''' </summary>
    Public Property aKeyCase() As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            Select Case sNewValue
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRSalutation.aKeyCase", "Invalid enumeration value '" + sNewValue + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            mvarXMLElement.SetAttribute("KeyCase", sNewValue)
        End Set
    End Property

    Public Property aType() As Object
        Get
            InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Type", sNewValue)
        End Set
    End Property

    Public Property aSubtype() As Object
        Get
            InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", sNewValue)
        End Set
    End Property

    Public Property ahref() As Object
        Get
            InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get

        Set(ByVal sNewValue As Object)
            InitElement()
            mvarXMLElement.SetAttribute("href", sNewValue)
        End Set
    End Property

    ''' <summary>
    ''' The getter returns "" both for an empty element and for one whose content was cleared by an
    ''' empty write.
    ''' </summary>
    Public Property vString() As String
        Get
            InitElement()
            vString = mvarXMLElement.InnerText
        End Get

        Set(ByVal sNewValue As String)
            InitElement()
            If sNewValue Is Nothing Then
                mvarIsEmpty = False
            ElseIf sNewValue.Length = 0 Or sNewValue = "" Then
                mvarIsEmpty = True
            Else
                mvarIsEmpty = False
            End If

            If mvarIsEmpty Then
                ' An empty string reaches this branch and clears all children through InnerXml.
                mvarXMLElement.InnerXml = sNewValue
            Else
                ' InnerText escapes markup, so "Mr & Mrs" is serialised as "Mr &amp; Mrs" and
                ' reads back unchanged.
                mvarXMLElement.InnerText = sNewValue
            End If

        End Set
    End Property
End Class
