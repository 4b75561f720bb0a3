''' <summary>
''' Wraps one XML element, CreatedBy in the EMR namespace, held as the root of a private
''' XmlDocument. The attribute and text properties read and write that element directly. xmlNode
''' hands the element out, and LoadXMLNode replaces it with an imported copy of another node.
''' </summary>
Public Class xEMRCreatedBy
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    ''' <summary>
    ''' The element every property works on. It stays Nothing until InitElement creates it or
    ''' LoadNodes points it at a loaded root, and in both cases it is the root of mvarXMLDOM.
    ''' </summary>
    Private mvarXMLElement As System.Xml.XmlElement
    ''' <summary>
    ''' Private document that owns the element. It is created once in the constructor and not
    ''' replaced, so every node this class creates or imports belongs to it.
    ''' </summary>
    Private mvarXMLDOM As System.Xml.XmlDocument
    ''' <summary>
    ''' Set by the vString setter to choose between InnerXml and InnerText; it is read only in that
    ''' setter.
    ''' </summary>
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer
    ''' <summary>
    ''' Namespace URI that InitElement passes to CreateNode, so callers can match or select this
    ''' element by namespace.
    ''' </summary>
    Public ReadOnly Property ClsNamespace() As String
        Get
            ClsNamespace = mvarClsNamespace
        End Get
    End Property
    ''' <summary>
    ''' Prefix joined to the schema name in InitElement; with "EMR" the element's qualified name
    ''' becomes EMR:CreatedBy.
    ''' </summary>
    Public ReadOnly Property NamespacePrefix() As String
        Get
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property
    ''' <summary>
    ''' Builds the element on first use. With prefix "EMR" and schema name "CreatedBy" it creates
    ''' EMR:CreatedBy in mvarClsNamespace, while an empty prefix would give the bare name CreatedBy.
    ''' Each property calls this first, so none of them meets a Nothing element.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            ' The new element becomes the document's root. This works because the field was
            ' Nothing, which happens only before any element was created or after LoadXMLNode was
            ' given Nothing; in both cases the document has no root.
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub
    ''' <summary>
    ''' Returns the live element itself rather than a copy, after GenerateXML strips its child
    ''' elements; attributes and text stay. A caller that appends it into another document has to
    ''' import it first, since AppendChild rejects nodes owned by a different document.
    ''' </summary>
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            GenerateXML()
            xmlNode = CType(mvarXMLElement, System.Xml.XmlElement)
        End Get
    End Property
    ''' <summary>
    ''' Replaces the wrapped element with a deep copy of objXMLNode imported into the private
    ''' document. Returns True on success; any exception yields False instead of propagating.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
        Try
            With mvarXMLDOM
                If Not (.DocumentElement Is Nothing) Then
                    ' The old root has to go first because an XmlDocument accepts only one
                    ' document element, and AppendChild would otherwise throw.
                    .RemoveChild(CType(.DocumentElement, System.Xml.XmlNode))
                End If
                ' Passing Nothing leaves the document without a root. LoadNodes then sets the
                ' element to Nothing, and the next property access builds a fresh empty element.
                If Not (objXMLNode Is Nothing) Then
                    ' ImportNode with True copies the node and all its descendants into this
                    ' document, so later edits here do not touch the caller's node.
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If
                ' Must follow the append so the element field points at the newly imported root
                ' rather than the removed one.
                LoadNodes()
            End With
            LoadXMLNode = True
        Catch ex As Exception
            LoadXMLNode = False
        End Try
    End Function
    ''' <summary>
    ''' Sets the prefix, namespace and schema name that InitElement reads. The element itself is not
    ''' created here but on first property access.
    ''' </summary>
    Public Sub New()
        InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "CreatedBy"
    End Sub
    Private Sub InitDOM()
        mvarXMLDOM = New System.Xml.XmlDocument()
    End Sub
    Private Sub GenerateXML()
        InitElement()
        Dim objNodeList As System.Xml.XmlNodeList
        Dim objNodeA As System.Xml.XmlNode
        Dim objNodeC As System.Xml.XmlNode
        Dim objAttr As System.Xml.XmlAttribute
        objNodeList = mvarXMLElement.SelectNodes("./*")
        For Each objNodeA In objNodeList
            mvarXMLElement.RemoveChild(objNodeA)
        Next
        objNodeList = Nothing
        objNodeC = Nothing
        objAttr = Nothing
    End Sub
    ''' <summary>
    ''' Points the element field at whatever root the document now has, or at Nothing if it has
    ''' none.
    ''' </summary>
    Private Sub LoadNodes()
        mvarXMLElement = mvarXMLDOM.DocumentElement
    End Sub
    ''' <summary>
    ''' The attribute properties share one pattern. The getter returns GetAttribute's result, which
    ''' is an empty string when the attribute is absent. The setter converts the value to String, so
    ''' a number 5 is written as "5", and stores it as an attribute with no namespace.
    ''' </summary>
    Public Property aID As Object
        Get
            InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("ID", CType(value, String))
        End Set
    End Property
    Public Property aClass As Object
        Get
            InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Class", CType(value, String))
        End Set
    End Property
    Public Property aAlias As Object
        Get
            InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Alias", CType(value, String))
        End Set
    End Property
    Public Property aKey As Object
        Get
            InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Key", CType(value, String))
        End Set
    End Property
    Public Property aKeyCase As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(value As Object)
            InitElement()
            ' Title, Lower, Upper and Mixed fall through with no action and are then written
            ' below.
            Select Case value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    ' For any other value, Err.Raise throws when mvarSTValidations is true and the
                    ' attribute is left unchanged. When it is false, the value is written anyway,
                    ' so "Hidden" ends up stored as KeyCase="Hidden".
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRCreatedBy.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            mvarXMLElement.SetAttribute("KeyCase", CType(value, String))
        End Set
    End Property
    Public Property aType As Object
        Get
            InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Type", CType(value, String))
        End Set
    End Property
    Public Property aSubtype As Object
        Get
            InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", CType(value, String))
        End Set
    End Property
    Public Property ahref As Object
        Get
            InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("href", CType(value, String))
        End Set
    End Property
    ''' <summary>
    ''' The getter returns InnerText, the concatenated text of the element and all its descendants.
    ''' </summary>
    Public Property vString() As String
        Get
            InitElement()
            vString = mvarXMLElement.InnerText
        End Get
        Set(value As String)
            InitElement()
            ' Only a zero-length string sets mvarIsEmpty; Nothing and any non-empty text take the
            ' InnerText path.
            If Not (value Is Nothing) Then
                If (value.Length = 0) Or (value = "") Then
                    mvarIsEmpty = True
                Else
                    mvarIsEmpty = False
                End If
            Else
                mvarIsEmpty = False
            End If
            ' An empty string is written through InnerXml. Other text goes through InnerText, so
            ' markup characters are escaped; for example "a<b" is stored as "a&lt;b". Either way
            ' all existing children are replaced.
            If mvarIsEmpty Then
                mvarXMLElement.InnerXml = value
            Else
                mvarXMLElement.InnerText = value
            End If
        End Set
    End Property
End Class
''' <summary>
''' The same element wrapper as xEMRCreatedBy, for an element named UpdatedDate in the same
''' namespace. Each instance owns its own XmlDocument, so elements from different wrappers cannot be
''' appended to each other without importing.
''' </summary>
Public Class xEMRUpdatedDate
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    Private mvarXMLElement As System.Xml.XmlElement
    Private mvarXMLDOM As System.Xml.XmlDocument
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
    ''' <summary>
    ''' Creates EMR:UpdatedDate when first needed and makes it the document root. Once created or
    ''' loaded, the element is reused until LoadXMLNode replaces it.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            ' GenerateXML removes the child elements of the live element before it is returned, so
            ' repeated reads keep only attributes and text.
            GenerateXML()
            xmlNode = CType(mvarXMLElement, System.Xml.XmlElement)
        End Get
    End Property
    ''' <summary>
    ''' On failure the function returns False rather than throwing, so callers need to check the
    ''' result.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
        Try
            With mvarXMLDOM
                If Not (.DocumentElement Is Nothing) Then
                    ' Removal is needed because the document may hold only one root element.
                    .RemoveChild(CType(.DocumentElement, System.Xml.XmlNode))
                End If
                If Not (objXMLNode Is Nothing) Then
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If
                LoadNodes()
            End With
            LoadXMLNode = True
        Catch ex As Exception
            LoadXMLNode = False
        End Try
    End Function
    Public Sub New()
        InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        ' Because the schema name is set here, the first property access after construction yields
        ' an element named EMR:UpdatedDate.
        mvarClsSchemaName = "UpdatedDate"
    End Sub
    Private Sub InitDOM()
        mvarXMLDOM = New System.Xml.XmlDocument()
    End Sub
    Private Sub GenerateXML()
        InitElement()
        Dim objNodeList As System.Xml.XmlNodeList
        Dim objNodeA As System.Xml.XmlNode
        Dim objNodeC As System.Xml.XmlNode
        Dim objAttr As System.Xml.XmlAttribute
        objNodeList = mvarXMLElement.SelectNodes("./*")
        For Each objNodeA In objNodeList
            mvarXMLElement.RemoveChild(objNodeA)
        Next
        objNodeList = Nothing
        objNodeC = Nothing
        objAttr = Nothing
    End Sub
    Private Sub LoadNodes()
        mvarXMLElement = mvarXMLDOM.DocumentElement
    End Sub
    ''' <summary>
    ''' Reads return an empty string for an absent attribute rather than Nothing.
    ''' </summary>
    Public Property aID As Object
        Get
            InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("ID", CType(value, String))
        End Set
    End Property
    Public Property aClass As Object
        Get
            InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Class", CType(value, String))
        End Set
    End Property
    Public Property aAlias As Object
        Get
            InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Alias", CType(value, String))
        End Set
    End Property
    Public Property aKey As Object
        Get
            InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Key", CType(value, String))
        End Set
    End Property
    Public Property aKeyCase As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(value As Object)
            InitElement()
            Select Case value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    ' Outside the four listed values, an error is raised only while
                    ' mvarSTValidations is true; otherwise the unlisted value is stored.
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRUpdatedDate.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            mvarXMLElement.SetAttribute("KeyCase", CType(value, String))
        End Set
    End Property
    Public Property aType As Object
        Get
            InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Type", CType(value, String))
        End Set
    End Property
    Public Property aSubtype As Object
        Get
            InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", CType(value, String))
        End Set
    End Property
    Public Property ahref As Object
        Get
            InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("href", CType(value, String))
        End Set
    End Property
    Public Property vString() As String
        Get
            InitElement()
            vString = mvarXMLElement.InnerText
        End Get
        Set(value As String)
            InitElement()
            ' mvarIsEmpty is True only for a zero-length string. For "" the element's content is
            ' cleared through InnerXml, and for "2024" it becomes a single text node holding 2024.
            If Not value Is Nothing Then
                If value.Length = 0 Or value = "" Then
                    mvarIsEmpty = True
                Else
                    mvarIsEmpty = False
                End If
            Else
                mvarIsEmpty = False
            End If
            If mvarIsEmpty Then
                mvarXMLElement.InnerXml = value
            Else
                mvarXMLElement.InnerText = value
            End If
        End Set
    End Property
End Class
''' <summary>
''' Wrapper for an UpdatedBy element in the EMR namespace, built the same way: a private document, a
''' root element created on first use, and properties that map straight onto its attributes and
''' text.
''' </summary>
Public Class xEMRUpdatedBy
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    Private mvarXMLElement As System.Xml.XmlElement
    Private mvarXMLDOM As System.Xml.XmlDocument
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
    ''' <summary>
    ''' With the default prefix the qualified name is EMR:UpdatedBy, and the element's NamespaceURI
    ''' is mvarClsNamespace.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub
    ''' <summary>
    ''' Hands out the live element, so changes the caller makes to it show up in later property
    ''' reads.
    ''' </summary>
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            GenerateXML()
            xmlNode = CType(mvarXMLElement, System.Xml.XmlElement)
        End Get
    End Property
    ''' <summary>
    ''' A Nothing argument empties the document, and the next access recreates a blank UpdatedBy
    ''' element.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
        Try
            With mvarXMLDOM
                If Not (.DocumentElement Is Nothing) Then
                    .RemoveChild(CType(.DocumentElement, System.Xml.XmlNode))
                End If
                If Not (objXMLNode Is Nothing) Then
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If
                LoadNodes()
            End With
            LoadXMLNode = True
        Catch ex As Exception
            LoadXMLNode = False
        End Try
    End Function
    Public Sub New()
        InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "UpdatedBy"
    End Sub
    Private Sub InitDOM()
        mvarXMLDOM = New System.Xml.XmlDocument()
    End Sub
    ''' <summary>
    ''' Child elements are stripped on every xmlNode read, not just the first.
    ''' </summary>
    Private Sub GenerateXML()
        InitElement()
        Dim objNodeList As System.Xml.XmlNodeList
        Dim objNodeA As System.Xml.XmlNode
        Dim objNodeC As System.Xml.XmlNode
        Dim objAttr As System.Xml.XmlAttribute
        objNodeList = mvarXMLElement.SelectNodes("./*")
        For Each objNodeA In objNodeList
            mvarXMLElement.RemoveChild(objNodeA)
        Next
        objNodeList = Nothing
        objNodeC = Nothing
        objAttr = Nothing
    End Sub
    Private Sub LoadNodes()
        mvarXMLElement = mvarXMLDOM.DocumentElement
    End Sub
    Public Property aID As Object
        Get
            InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("ID", CType(value, String))
        End Set
    End Property
    Public Property aClass As Object
        Get
            InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Class", CType(value, String))
        End Set
    End Property
    Public Property aAlias As Object
        Get
            InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Alias", CType(value, String))
        End Set
    End Property
    Public Property aKey As Object
        Get
            InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Key", CType(value, String))
        End Set
    End Property
    Public Property aKeyCase As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(value As Object)
            InitElement()
            ' Validation of KeyCase depends on mvarSTValidations. The attribute is written after
            ' the Select Case for accepted values and, with validations off, for any value.
            Select Case value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRUpdatedBy.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            mvarXMLElement.SetAttribute("KeyCase", CType(value, String))
        End Set
    End Property
    Public Property aType As Object
        Get
            InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Type", CType(value, String))
        End Set
    End Property
    Public Property aSubtype As Object
        Get
            InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", CType(value, String))
        End Set
    End Property
    Public Property ahref As Object
        Get
            InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("href", CType(value, String))
        End Set
    End Property
    ''' <summary>
    ''' Reading returns the combined text of all descendants, and writing replaces whatever the
    ''' element held.
    ''' </summary>
    Public Property vString() As String
        Get
            InitElement()
            vString = mvarXMLElement.InnerText
        End Get
        Set(value As String)
            InitElement()
            If Not value Is Nothing Then
                If value.Length = 0 Or value = "" Then
                    mvarIsEmpty = True
                Else
                    mvarIsEmpty = False
                End If
            Else
                mvarIsEmpty = False
            End If
            If mvarIsEmpty Then
                mvarXMLElement.InnerXml = value
            Else
                mvarXMLElement.InnerText = value
            End If
        End Set
    End Property
End Class
''' <summary>
''' Wrapper for a Procedures element that, besides the shared attribute properties, carries an
''' arbitrary XML fragment as Base64 text. AnyXMLNode and AnyXMLString both read and write the same
''' InnerText, so a value set through one can be read through the other.
''' </summary>
Public Class xEMRProcedures
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    Private mvarXMLElement As System.Xml.XmlElement
    Private mvarXMLDOM As System.Xml.XmlDocument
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
    ''' <summary>
    ''' Creates EMR:Procedures on first access and makes it this document's root.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub
    ''' <summary>
    ''' GenerateXML removes child elements only. The Base64 text holding the embedded XML is a text
    ''' node, so it remains in the returned element.
    ''' </summary>
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            GenerateXML()
            xmlNode = CType(mvarXMLElement, System.Xml.XmlElement)
        End Get
    End Property
    ''' <summary>
    ''' Loading an element whose text is not Base64 succeeds here; the problem appears only when
    ''' AnyXMLNode or AnyXMLString is read.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
        Try
            With mvarXMLDOM
                If Not (.DocumentElement Is Nothing) Then
                    .RemoveChild(CType(.DocumentElement, System.Xml.XmlNode))
                End If
                If Not (objXMLNode Is Nothing) Then
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If
                LoadNodes()
            End With
            LoadXMLNode = True
        Catch ex As Exception
            LoadXMLNode = False
        End Try
    End Function
    Public Sub New()
        InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "Procedures"
    End Sub
    Private Sub InitDOM()
        mvarXMLDOM = New System.Xml.XmlDocument()
    End Sub
    Private Sub GenerateXML()
        InitElement()
        Dim objNodeList As System.Xml.XmlNodeList
        Dim objNodeA As System.Xml.XmlNode
        Dim objNodeC As System.Xml.XmlNode
        Dim objAttr As System.Xml.XmlAttribute
        objNodeList = mvarXMLElement.SelectNodes("./*")
        For Each objNodeA In objNodeList
            mvarXMLElement.RemoveChild(objNodeA)
        Next
        objNodeList = Nothing
        objNodeC = Nothing
        objAttr = Nothing
    End Sub
    Private Sub LoadNodes()
        mvarXMLElement = mvarXMLDOM.DocumentElement
    End Sub
    ''' <summary>
    ''' ID, Class, Alias, Key, Type, Subtype and href are plain attributes on the same element that
    ''' holds the Base64 text, so attribute writes leave AnyXMLNode and AnyXMLString unchanged.
    ''' </summary>
    Public Property aID As Object
        Get
            InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("ID", CType(value, String))
        End Set
    End Property
    Public Property aClass As Object
        Get
            InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Class", CType(value, String))
        End Set
    End Property
    Public Property aAlias As Object
        Get
            InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Alias", CType(value, String))
        End Set
    End Property
    Public Property aKey As Object
        Get
            InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Key", CType(value, String))
        End Set
    End Property
    Public Property aKeyCase As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(value As Object)
            InitElement()
            ' Values other than the four listed raise an error only when mvarSTValidations is on.
            Select Case value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRProcedures.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            mvarXMLElement.SetAttribute("KeyCase", CType(value, String))
        End Set
    End Property
    Public Property aType As Object
        Get
            InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Type", CType(value, String))
        End Set
    End Property
    Public Property aSubtype As Object
        Get
            InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", CType(value, String))
        End Set
    End Property
    Public Property ahref As Object
        Get
            InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("href", CType(value, String))
        End Set
    End Property
    ''' <summary>
    ''' The getter parses the stored text into a new document and returns a deep clone of its root,
    ''' so edits to the result do not change the stored text. Each read parses again.
    ''' </summary>
    Public Property AnyXMLNode() As System.Xml.XmlNode
        Get
            InitElement()
            Dim objXMLDOM As New System.Xml.XmlDocument
            ' The bytes are UTF-8, as the setters write them. Text that is not Base64, or that
            ' decodes to a malformed document, makes this throw.
            objXMLDOM.LoadXml(System.Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(mvarXMLElement.InnerText)))
            Dim objXMLNode1 As System.Xml.XmlNode
            ' Only the document element is returned, so comments or processing instructions
            ' outside it in the stored XML are dropped. The clone is owned by the temporary
            ' document.
            objXMLNode1 = objXMLDOM.DocumentElement.CloneNode(True)
            AnyXMLNode = objXMLNode1
        End Get
        Set(value As System.Xml.XmlNode)
            InitElement()
            If Not (value Is Nothing) Then
                If TypeOf value Is System.Xml.XmlNode Or TypeOf value Is System.Xml.XmlElement Then
                    ' Stores the node's OuterXml as UTF-8 and then as Base64, replacing any
                    ' earlier content; for a node written as <a/> the stored text is PGEvPg==.
                    mvarXMLElement.InnerText = System.Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(value.OuterXml))
                Else
                    Throw New Exception("Object value is not type of either XmlNode or XmlElement")
                End If
            Else
                ' Nothing is rejected rather than clearing the stored content.
                Throw New Exception("Object value is Nothing")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns the decoded XML text, or Nothing when the stored text begins with "Mixed:". An
    ''' element with no text decodes to an empty string.
    ''' </summary>
    Public Property AnyXMLString() As String
        Get
            InitElement()
            ' Only the start of InnerText is checked. Any other text is treated as Base64, and
            ' text that is not Base64 makes FromBase64String throw.
            If Not mvarXMLElement.InnerText.StartsWith("Mixed:") Then
                AnyXMLString = System.Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(mvarXMLElement.InnerText))
            Else
                AnyXMLString = Nothing
            End If
        End Get
        Set(value As String)
            InitElement()
            Dim objTestDOM1 As New System.Xml.XmlDocument
            Try
                ' Nothing, empty and whitespace-only strings are ignored, leaving the stored
                ' content as it was.
                If value IsNot Nothing AndAlso value.Trim.Length > 0 Then
                    ' LoadXml only checks well-formedness. The parsed document is then discarded
                    ' and the original string, not a re-serialized form, is encoded, so its
                    ' whitespace and attribute quoting come back unchanged from the getter.
                    objTestDOM1.LoadXml(value)
                    If Not objTestDOM1.InnerXml = "" Then
                        mvarXMLElement.InnerText = System.Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(value))
                    Else
                        Throw New Exception("XmlString is not WelFormed")
                    End If
                End If
            Catch ex As System.Xml.XmlException
                ' An XmlException from parsing is turned into a plain Exception with a fixed
                ' message, so the parser's details are not passed on; the exception thrown inside
                ' the Try is not an XmlException and passes through unchanged.
                Throw New Exception("XmlString is not WelFormed")
            End Try
        End Set
    End Property
End Class
