' Four classes here each wrap one XML element in a fixed namespace under the prefix EMR. Each
' instance owns a private XmlDocument whose root element represents its schema element, and caches
' that root in mvarXMLElement. Every property calls InitElement, which creates the root on first
' use. LoadXMLNode instead replaces the root with an imported copy of a caller's node and repoints
' the cache. Reading xmlNode strips child elements and then hands back the live root with its
' attributes and text. xEMRDocumentTypes also stores an arbitrary XML payload as UTF-8 Base64 text
' inside its root, readable either as a node or as a string.
Imports System.Xml
Imports System.Text

''' <summary>
''' Wraps the element named ProceduresToDiagnosesNamespace. Its whole state is the root of
''' mvarXMLDOM, which does not exist until a property, xmlNode or LoadXMLNode first needs it.
''' </summary>
Public Class xEMRProceduresToDiagnosesNamespace
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    ''' <summary>
    ''' Cached root element that every member reads and writes through. InitElement and LoadNodes
    ''' are the only places that assign it, and both keep it equal to mvarXMLDOM.DocumentElement.
    ''' </summary>
    Private mvarXMLElement As XmlElement
    Private mvarXMLDOM As XmlDocument
    ''' <summary>
    ''' True only when the last vString assignment was an empty string. It is read only inside that
    ''' setter, where it chooses InnerXml over InnerText.
    ''' </summary>
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer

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
    ''' Builds the qualified name from the constructor's values, giving
    ''' "EMR:ProceduresToDiagnosesNamespace" in mvarClsNamespace. An empty prefix would give an
    ''' unprefixed name in the same namespace. Appending makes the new element the document root,
    ''' which succeeds because the document has no root whenever the cache is Nothing.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    ''' <summary>
    ''' Returns the live root, not a copy, so a caller's edits change this object. GenerateXML runs
    ''' first and removes child elements, while attributes and text stay. Assigning always throws.
    ''' </summary>
    Public Property xmlNode As XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
        Set(value As XmlElement)
            Throw New Exception("Object is Read-Only")
        End Set
    End Property

    ''' <summary>
    ''' Replaces this object's content with a deep copy of objXMLNode imported into the private
    ''' document, and LoadNodes then repoints the cache. Passing Nothing leaves no root, so the next
    ''' property access builds a fresh empty element. Any exception returns False, and by then the
    ''' old root may already be gone.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Try
            With mvarXMLDOM
                ' A document holds a single root, so the current one must be removed before the
                ' imported copy is appended.
                If Not .DocumentElement Is Nothing Then .RemoveChild(.DocumentElement)
                If Not objXMLNode Is Nothing Then
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If
                LoadNodes()
            End With
            LoadXMLNode = True
        Catch ex As Exception
            LoadXMLNode = False
        End Try
    End Function

    ''' <summary>
    ''' InitDOM runs first so the document exists. The prefix, namespace and local name set here are
    ''' the values InitElement reads; the element itself is not created yet.
    ''' </summary>
    Public Sub New()
        InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "ProceduresToDiagnosesNamespace"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument
    End Sub

    Private Sub GenerateXML()
        Dim mvarXMLNodeList As XmlNodeList
        Dim mvarXMLNode As XmlNode
        Dim mvarXMLTempNode As XmlNode
        Dim mvarXMLAttribute As XmlAttribute
        InitElement()
        mvarXMLNodeList = mvarXMLElement.SelectNodes("./*")
        For Each mvarXMLNode In mvarXMLNodeList
            mvarXMLElement.RemoveChild(mvarXMLNode)
        Next
        mvarXMLNodeList = Nothing
        mvarXMLTempNode = Nothing
        mvarXMLAttribute = Nothing
    End Sub

    ''' <summary>
    ''' Points the cache at whatever root LoadXMLNode left behind, Nothing included.
    ''' </summary>
    Private Sub LoadNodes()
        mvarXMLElement = mvarXMLDOM.DocumentElement
    End Sub

    ''' <summary>
    ''' Each attribute property follows this pattern. The getter returns the attribute text, or an
    ''' empty string when the attribute is absent. The setter converts the Object to a String and
    ''' creates or overwrites the attribute. InitElement runs first in both so the element exists.
    ''' </summary>
    Public Property aID As Object
        Get
            InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("ID", value)
        End Set
    End Property

    Public Property aClass As Object
        Get
            InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Class", value)
        End Set
    End Property

    Public Property aAlias As Object
        Get
            InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Alias", value)
        End Set
    End Property

    Public Property aKey As Object
        Get
            InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Key", value)
        End Set
    End Property

    Public Property aKeyCase As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(value As Object)
            InitElement()
            ' "Title", "Lower", "Upper" and "Mixed" pass silently. Any other value raises an error
            ' when mvarSTValidations is True and is never stored. When that flag is False the
            ' value is written anyway, so "Sideways" becomes KeyCase="Sideways".
            Select Case value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRProceduresToDiagnosesNamespace.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            mvarXMLElement.SetAttribute("KeyCase", value)
        End Set
    End Property

    Public Property aType As Object
        Get
            InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Type", value)
        End Set
    End Property

    Public Property aSubtype As Object
        Get
            InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", value)
        End Set
    End Property

    Public Property ahref As Object
        Get
            InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("href", value)
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the concatenated text of all descendants, not just the direct text node.
    ''' </summary>
    Public Property vString As String
        Get
            InitElement()
            vString = mvarXMLElement.InnerText
        End Get
        Set(value As String)
            InitElement()
            ' An empty string sets mvarIsEmpty. Nothing and any non-empty text clear it, so
            ' Nothing is passed to InnerText below.
            If Not value Is Nothing Then
                If (value.Length = 0) Or (value = "") Then
                    mvarIsEmpty = True
                Else
                    mvarIsEmpty = False
                End If
            Else
                mvarIsEmpty = False
            End If
            If mvarIsEmpty Then
                ' Assigning "" to InnerXml removes every child, leaving an empty element that
                ' serializes as <EMR:ProceduresToDiagnosesNamespace />.
                mvarXMLElement.InnerXml = value
            Else
                ' InnerText replaces all children with one text node and escapes markup, so
                ' "a<b" is serialized as "a&lt;b".
                mvarXMLElement.InnerText = value
            End If
        End Set
    End Property

End Class

''' <summary>
''' Behaves exactly like xEMRProceduresToDiagnosesNamespace. The only differences are the local name
''' "DocumentTypeNew" set in the constructor and the source text in the KeyCase error.
''' </summary>
Public Class xEMRDocumentTypeNew
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    Private mvarXMLElement As XmlElement
    Private mvarXMLDOM As XmlDocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer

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
    ''' Runs lazily on the first property access. If LoadXMLNode has installed a root, the cache is
    ''' already set and nothing is created.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    Public Property xmlNode As XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
        Set(value As XmlElement)
            Throw New Exception("Object is Read-Only")
        End Set
    End Property

    ''' <summary>
    ''' Example: passing &lt;EMR:DocumentTypeNew ID="7"/&gt; from another document copies it in. aID
    ''' then returns "7", and the caller's original node is left untouched.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Try
            With mvarXMLDOM
                If Not .DocumentElement Is Nothing Then .RemoveChild(.DocumentElement)
                If Not objXMLNode Is Nothing Then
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
        ' The qualified root name becomes "EMR:DocumentTypeNew".
        mvarClsSchemaName = "DocumentTypeNew"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument
    End Sub

    ''' <summary>
    ''' Child elements are cleared on every xmlNode read, so anything a caller appended to the
    ''' returned element disappears the next time xmlNode is read.
    ''' </summary>
    Private Sub GenerateXML()
        Dim mvarXMLNodeList As XmlNodeList
        Dim mvarXMLNode As XmlNode
        Dim mvarXMLTempNode As XmlNode
        Dim mvarXMLAttribute As XmlAttribute
        InitElement()
        mvarXMLNodeList = mvarXMLElement.SelectNodes("./*")
        For Each mvarXMLNode In mvarXMLNodeList
            mvarXMLElement.RemoveChild(mvarXMLNode)
        Next
        mvarXMLNodeList = Nothing
        mvarXMLTempNode = Nothing
        mvarXMLAttribute = Nothing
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
            mvarXMLElement.SetAttribute("ID", value)
        End Set
    End Property

    Public Property aClass As Object
        Get
            InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Class", value)
        End Set
    End Property

    Public Property aAlias As Object
        Get
            InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Alias", value)
        End Set
    End Property

    Public Property aKey As Object
        Get
            InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Key", value)
        End Set
    End Property

    Public Property aKeyCase As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(value As Object)
            InitElement()
            ' Same four accepted values as the other classes. The error source names
            ' xEMRDocumentTypeNew so a raised error identifies the class.
            Select Case value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRDocumentTypeNew.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            mvarXMLElement.SetAttribute("KeyCase", value)
        End Set
    End Property

    Public Property aType As Object
        Get
            InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Type", value)
        End Set
    End Property

    Public Property aSubtype As Object
        Get
            InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", value)
        End Set
    End Property

    Public Property ahref As Object
        Get
            InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("href", value)
        End Set
    End Property

    ''' <summary>
    ''' Text written here replaces all existing children, including any child elements left in place
    ''' by LoadXMLNode.
    ''' </summary>
    Public Property vString As String
        Get
            InitElement()
            vString = mvarXMLElement.InnerText
        End Get
        Set(value As String)
            InitElement()
            If Not value Is Nothing Then
                If (value.Length = 0) Or (value = "") Then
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
''' Behaves exactly like xEMRProceduresToDiagnosesNamespace, with local name "DocumentType".
''' </summary>
Public Class xEMRDocumentType
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    Private mvarXMLElement As XmlElement
    Private mvarXMLDOM As XmlDocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer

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

    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    ''' <summary>
    ''' The returned element belongs to this object's private document. Appending it into a
    ''' different XmlDocument needs ImportNode first, otherwise the DOM throws.
    ''' </summary>
    Public Property xmlNode As XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
        Set(value As XmlElement)
            Throw New Exception("Object is Read-Only")
        End Set
    End Property

    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Try
            With mvarXMLDOM
                ' Removing the old root before appending keeps the single-root rule of
                ' XmlDocument.
                If Not .DocumentElement Is Nothing Then .RemoveChild(.DocumentElement)
                If Not objXMLNode Is Nothing Then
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
        ' The qualified root name becomes "EMR:DocumentType".
        mvarClsSchemaName = "DocumentType"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument
    End Sub

    Private Sub GenerateXML()
        Dim mvarXMLNodeList As XmlNodeList
        Dim mvarXMLNode As XmlNode
        Dim mvarXMLTempNode As XmlNode
        Dim mvarXMLAttribute As XmlAttribute
        InitElement()
        mvarXMLNodeList = mvarXMLElement.SelectNodes("./*")
        For Each mvarXMLNode In mvarXMLNodeList
            mvarXMLElement.RemoveChild(mvarXMLNode)
        Next
        mvarXMLNodeList = Nothing
        mvarXMLTempNode = Nothing
        mvarXMLAttribute = Nothing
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
            mvarXMLElement.SetAttribute("ID", value)
        End Set
    End Property

    Public Property aClass As Object
        Get
            InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Class", value)
        End Set
    End Property

    Public Property aAlias As Object
        Get
            InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Alias", value)
        End Set
    End Property

    Public Property aKey As Object
        Get
            InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Key", value)
        End Set
    End Property

    Public Property aKeyCase As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(value As Object)
            InitElement()
            ' A value that fails validation with mvarSTValidations True leaves the existing
            ' KeyCase attribute unchanged.
            Select Case value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRDocumentType.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            mvarXMLElement.SetAttribute("KeyCase", value)
        End Set
    End Property

    Public Property aType As Object
        Get
            InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Type", value)
        End Set
    End Property

    Public Property aSubtype As Object
        Get
            InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", value)
        End Set
    End Property

    Public Property ahref As Object
        Get
            InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("href", value)
        End Set
    End Property

    Public Property vString As String
        Get
            ' Example: for <EMR:DocumentType>ab<c>d</c></EMR:DocumentType> the getter returns
            ' "abd".
            InitElement()
            vString = mvarXMLElement.InnerText
        End Get
        Set(value As String)
            InitElement()
            If Not value Is Nothing Then
                If (value.Length = 0) Or (value = "") Then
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
''' Same wrapper with local name "DocumentTypes", plus AnyXMLNode and AnyXMLString. These are two
''' views of one payload: an XML fragment stored as UTF-8 Base64 text in the root. The payload is a
''' text node, so GenerateXML keeps it when xmlNode is read, and a vString assignment overwrites it.
''' </summary>
Public Class xEMRDocumentTypes
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    Private mvarXMLElement As XmlElement
    Private mvarXMLDOM As XmlDocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer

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
    ''' On first use this creates &lt;EMR:DocumentTypes&gt; as the root that will carry the Base64
    ''' payload.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    Public Property xmlNode As XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
        Set(value As XmlElement)
            Throw New Exception("Object is Read-Only")
        End Set
    End Property

    ''' <summary>
    ''' An imported node whose text is already Base64 becomes readable through AnyXMLNode and
    ''' AnyXMLString without further steps.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Try
            With mvarXMLDOM
                If Not .DocumentElement Is Nothing Then .RemoveChild(.DocumentElement)
                If Not objXMLNode Is Nothing Then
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
        mvarClsSchemaName = "DocumentTypes"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument
    End Sub

    Private Sub GenerateXML()
        Dim mvarXMLNodeList As XmlNodeList
        Dim mvarXMLNode As XmlNode
        Dim mvarXMLTempNode As XmlNode
        Dim mvarXMLAttribute As XmlAttribute
        InitElement()
        mvarXMLNodeList = mvarXMLElement.SelectNodes("./*")
        For Each mvarXMLNode In mvarXMLNodeList
            mvarXMLElement.RemoveChild(mvarXMLNode)
        Next
        mvarXMLNodeList = Nothing
        mvarXMLTempNode = Nothing
        mvarXMLAttribute = Nothing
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
            mvarXMLElement.SetAttribute("ID", value)
        End Set
    End Property

    Public Property aClass As Object
        Get
            InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Class", value)
        End Set
    End Property

    Public Property aAlias As Object
        Get
            InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Alias", value)
        End Set
    End Property

    Public Property aKey As Object
        Get
            InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Key", value)
        End Set
    End Property

    ''' <summary>
    ''' Validation works as in the other classes, and the error source names xEMRDocumentTypes.
    ''' </summary>
    Public Property aKeyCase As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(value As Object)
            InitElement()
            Select Case value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRDocumentTypes.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            mvarXMLElement.SetAttribute("KeyCase", value)
        End Set
    End Property

    Public Property aType As Object
        Get
            InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Type", value)
        End Set
    End Property

    Public Property aSubtype As Object
        Get
            InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", value)
        End Set
    End Property

    Public Property ahref As Object
        Get
            InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("href", value)
        End Set
    End Property

    ''' <summary>
    ''' The getter parses the decoded payload into a new temporary document and deep-clones its
    ''' root. The clone still belongs to that temporary document, so a caller inserting it elsewhere
    ''' must import it.
    ''' </summary>
    Public Property AnyXMLNode As XmlNode
        Get
            InitElement()
            Dim objDOM As XmlDocument
            objDOM = New XmlDocument
            ' The inner text must be Base64 written by the setter below.
            ' Convert.FromBase64String throws FormatException on any other text, and LoadXml
            ' throws if the decoded text is not one well-formed document. Both sides use
            ' UTF-8.
            objDOM.LoadXml(Encoding.UTF8.GetString(Convert.FromBase64String(mvarXMLElement.InnerText)))
            Dim objTempNode As XmlNode
            ' DocumentElement is the parsed fragment's root element. Comments and processing
            ' instructions outside it are not returned.
            objTempNode = objDOM.DocumentElement.CloneNode(True)
            AnyXMLNode = objTempNode
        End Get
        Set(value As XmlNode)
            InitElement()
            If Not value Is Nothing Then
                ' Any non-Nothing node passes this test, since XmlElement derives from XmlNode.
                ' Its OuterXml is UTF-8 encoded and then Base64 encoded, replacing all root
                ' children with one text node. For example, <a/> is stored as "PGEvPg==".
                If (TypeOf value Is XmlNode) Or (TypeOf value Is XmlElement) Then
                    mvarXMLElement.InnerText = Convert.ToBase64String(Encoding.UTF8.GetBytes(value.OuterXml))
                Else
                    Throw New Exception("Object value is not type of either XmlNode or XmlElement")
                End If
            Else
                Throw New Exception("Object value is Nothing")
            End If
        End Set
    End Property

    Public Property AnyXMLString As String
        Get
            InitElement()
            ' Text beginning with "Mixed:" yields Nothing without decoding. Other text is decoded
            ' back to the stored string, so a payload set as <a/> through AnyXMLNode reads here as
            ' "<a/>". Text that is not valid Base64 throws FormatException.
            If Not mvarXMLElement.InnerText.StartsWith("Mixed:") Then
                AnyXMLString = Encoding.UTF8.GetString(Convert.FromBase64String(mvarXMLElement.InnerText))
            Else
                AnyXMLString = Nothing
            End If
        End Get
        Set(value As String)
            InitElement()
            Dim objDOM As XmlDocument
            objDOM = New XmlDocument
            Try
                ' Nothing, or an empty or whitespace-only string, leaves the stored content unchanged.
                If value IsNot Nothing AndAlso value.Trim().Length > 0 Then
                    ' LoadXml serves only as a well-formedness check. The stored bytes come from
                    ' value itself, so an XML declaration, comments and whitespace are kept
                    ' exactly as given.
                    objDOM.LoadXml(value)
                    ' A successful parse yields non-empty InnerXml. If it is empty, the same "not
                    ' WelFormed" exception is raised.
                    If Not (objDOM.InnerXml = "") Then
                        mvarXMLElement.InnerText = Convert.ToBase64String(Encoding.UTF8.GetBytes(value))
                    Else
                        Throw New Exception("XmlString is not WelFormed")
                    End If
                End If
            Catch guiException As XmlException
                ' Parse failures surface as a plain Exception carrying the same message as the
                ' empty-document branch. That branch's exception is not an XmlException, so it
                ' passes through this handler unchanged.
                Throw New Exception("XmlString is not WelFormed")
            End Try
        End Set
    End Property

End Class
