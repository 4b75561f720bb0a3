''' <summary>
''' Four classes each wrap one XML element, named EMR:ReportNamespace, EMR:DocumentsCount,
''' EMR:AddressDetails or EMR:AddressDetailsNamespace. Each element is the single root of an
''' XmlDocument that the instance creates in its constructor and keeps private. The first property
''' access creates that root lazily through InitElement, or LoadXMLNode replaces it with a deep
''' import, and every accessor afterwards reads and writes that same root. Eight attribute
''' properties and vString store values directly on the element, while xEMRAddressDetails keeps
''' arbitrary XML as Base64 text of its UTF-8 bytes and decodes it again on read. The xmlNode
''' property strips child elements and then hands out the live root.
''' </summary>
Public Class xEMRReportNamespace
    'xmlString definitions
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    ''' <summary>
    ''' Cached root element. It stays Nothing until InitElement or LoadNodes sets it, and
    ''' LoadXMLNode(Nothing) resets it to Nothing, so the next property access builds a fresh empty
    ''' element.
    ''' </summary>
    Private mvarXMLElement As System.Xml.XmlElement
    ''' <summary>
    ''' Created once by InitDOM and never replaced. It owns the element, so the element can be
    ''' placed in another document only after that document imports it.
    ''' </summary>
    Private mvarXMLDOM As System.Xml.XmlDocument
    ''' <summary>
    ''' Set and read only inside the vString setter, which uses it to choose between InnerXml and
    ''' InnerText.
    ''' </summary>
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer

    '***************** CLASS PROPERTIES FOR xEMRReportNamespace ******************
    Public  ReadOnly Property ClsNamespace As String
        Get
            ClsNamespace = mvarClsNamespace
        End Get
    End Property

    Public ReadOnly Property NamespacePrefix As String
        Get
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property

    '***************** AUXILIAR FUNCTIONS FOR xEMRReportNamespace ************************
    Private Sub InitElement()
        ' InitElement and LoadNodes keep this cache equal to the document root. Creating a second
        ' element while a root exists would make the AppendChild below throw, because a document
        ' takes only one element root.
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                ' With the constructor's prefix "EMR", the qualified name becomes
                ' "EMR:ReportNamespace" bound to mvarClsNamespace, so serialized output declares
                ' xmlns:EMR on the element.
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    '***************** XmlNode Property for xEMRReportNamespace *****************
    Public ReadOnly Property xmlNode As System.Xml.XmlElement
        Get
            ' GenerateXML calls InitElement first, so reading xmlNode on a new instance returns an
            ' empty EMR:ReportNamespace element, not Nothing.
            GenerateXML()
            ' The live element is returned, not a copy. Changes the caller makes alter this
            ' instance's state, and inserting the element into another document requires
            ' ImportNode there first.
            xmlNode = mvarXMLElement
        End Get
    End Property

    '********* XmlNode Loading Function for xEMRReportNamespace **********
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean


        Try

            With mvarXMLDOM
                ' The old root goes first because the document cannot hold a second element root
                ' next to it.
                If .DocumentElement IsNot Nothing Then .RemoveChild(.DocumentElement)
                ' ImportNode with deep set to True copies the node and all its descendants into
                ' this document, leaving the caller's node where it was. The element name is not
                ' checked, so any element becomes what the properties read.
                If objXMLNode IsNot Nothing Then .AppendChild(.ImportNode(objXMLNode, True))
                ' LoadNodes points the cache at the new root. When objXMLNode was Nothing, the
                ' cache becomes Nothing and the next access recreates an empty element.
                LoadNodes()
            End With

            LoadXMLNode = True
        Catch objError As Exception

            ' Any exception yields False. The previous root may already have been removed by then,
            ' so a failed load can leave the instance with no content.
            LoadXMLNode = False
        End Try
    End Function

    '********* Constructor of Class xEMRReportNamespace ******************
    Public Sub New()
        ' InitDOM must run before anything touches mvarXMLDOM. The element itself is not created
        ' here but on first use.
        Call InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        ' InitElement uses this local name, and the prefix and namespace set above complete the
        ' element's qualified name.
        mvarClsSchemaName = "ReportNamespace"
    End Sub

    '***************** AUXILIAR FUNCTIONS FOR xEMRReportNamespace ************************
    'DOM initialization Sub for the associated XMLElement of xEMRReportNamespace Class
    Private Sub InitDOM()
        mvarXMLDOM = New Xml.XmlDocument
    End Sub

    '***************** XML GENERATION FUNCTIONS FOR xEMRReportNamespace ************************
    'XML GENERATION function for xEMRReportNamespace Class
    Private Sub GenerateXML()
        Call InitElement()

        'Remove all nodes before adding them again
        Dim objNodes As System.Xml.XmlNodeList
        objNodes = mvarXMLElement.SelectNodes("./*")

        For Each objNode As System.Xml.XmlNode In objNodes
            mvarXMLElement.RemoveChild(objNode)
        Next

        Dim objNodeAux As System.Xml.XmlNode
        Dim objNewAttr As System.Xml.XmlAttribute

        objNodes = Nothing
        objNodeAux = Nothing
        objNewAttr = Nothing
    End Sub

    '***************** DOM LOADING FUNCTIONS FOR xEMRReportNamespace ************************
    'DOM LOADING function for xEMRReportNamespace Class
    Private Sub LoadNodes()
        'Fill all properties with data of each node
        mvarXMLElement = mvarXMLDOM.DocumentElement
    End Sub

    '********************************************************************
    '*  ID Attribute Property For xmlString Class
    '********************************************************************
    Public Property aID As Object
        Get
            Call InitElement()
            ' GetAttribute returns "" when the attribute is absent, so this getter never yields
            ' Nothing. The attribute has no namespace, unlike its element.
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(value As Object)
            Call InitElement()
            ' The Object value is converted implicitly to the String that SetAttribute takes. For
            ' example, the integer 5 is stored as "5", and an existing ID is overwritten.
            mvarXMLElement.SetAttribute("ID", value)
        End Set
    End Property

    '********************************************************************
    '*  Class Attribute Property For xmlString Class
    '********************************************************************
    Public Property aClass As Object
        Get
            Call InitElement()
            ' The attribute name is matched exactly, so an attribute spelled "class" on a loaded
            ' element is not returned here.
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Class", value)
        End Set
    End Property

    '********************************************************************
    '*  Alias Attribute Property For xmlString Class
    '********************************************************************
    Public Property aAlias As Object
        Get
            Call InitElement()
            ' The getter returns the stored text, so whatever conversion the setter applied is
            ' what comes back, as a string.
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Alias", value)
        End Set
    End Property

    '********************************************************************
    '*  Key Attribute Property For xmlString Class
    '********************************************************************
    Public Property aKey As Object
        Get
            Call InitElement()
            ' After LoadXMLNode, this reads the Key attribute of whatever element was imported. If
            ' that element had none, it reads "".
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Key", value)
        End Set
    End Property

    '********************************************************************
    '*  KeyCase Attribute Property For xmlString Class
    '********************************************************************
    Public Property aKeyCase As Object
        Get
            Call InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(value As Object)
            Call InitElement()
            ' The four listed names pass silently. Any other value, such as "Camel", raises only
            ' when mvarSTValidations is true; otherwise it falls through unchanged.
            Select Case value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRReportNamespace.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            ' Reached for every value when validation is off. When validation is on, the raise
            ' above stops invalid values before this line.
            mvarXMLElement.SetAttribute("KeyCase", value)

        End Set
    End Property

    '********************************************************************
    '*  Type Attribute Property For xmlString Class
    '********************************************************************
    Public Property aType As Object
        Get
            Call InitElement()
            ' This is a plain string read; Type and Subtype are stored independently, and neither
            ' is checked against the other.
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Type", value)
        End Set
    End Property

    '********************************************************************
    '*  Subtype  Attribute Property For xmlString Class
    '********************************************************************
    Public Property aSubtype As Object
        Get
            Call InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Subtype", value)
        End Set
    End Property

    '********************************************************************
    '*  href  Attribute Property For xmlString Class
    '********************************************************************
    Public Property ahref As Object
        Get
            Call InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(value As Object)
            Call InitElement()
            ' The text is stored as given; SetAttribute escapes characters such as & and < when
            ' the element is serialized.
            mvarXMLElement.SetAttribute("href", value)
        End Set
    End Property

    '**********************************************************
    '*   vstring property for xEMRReportNamespace Class
    '**********************************************************
    Public Property vString As String
        Get
            Call InitElement()
            ' InnerText concatenates the text of all descendants. A loaded element with nested
            ' children therefore returns their texts joined, with no separator added.
            vString = mvarXMLElement.InnerText
        End Get
        Set(value As String)
            Call InitElement()
            ' An empty string, and a value equal to vbNullChar, go through InnerXml. For the empty
            ' string this removes all child content. Nothing and all other values go through
            ' InnerText, which replaces the content with a single text node and escapes markup, so
            ' "a<b" serializes as "a&lt;b".
            If value IsNot Nothing Then
                If (value.Length = 0 Or value = vbNullChar) Then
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
''' Wraps an EMR:DocumentsCount root with the same members as the ReportNamespace wrapper. vString
''' stores plain text with no numeric check, so "abc" is accepted as readily as "3".
''' </summary>
Public Class xEMRDocumentsCount
    'xmlString definitions
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    Private mvarXMLElement As System.Xml.XmlElement
    Private mvarXMLDOM As System.Xml.XmlDocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer

    '***************** CLASS PROPERTIES FOR xEMRDocumentsCount ******************
    Public  ReadOnly Property ClsNamespace As String
        Get
            ClsNamespace = mvarClsNamespace
        End Get
    End Property

    Public ReadOnly Property NamespacePrefix As String
        Get
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property

    '***************** AUXILIAR FUNCTIONS FOR xEMRDocumentsCount ************************
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            ' The unprefixed branch applies only when the prefix is empty; the constructor sets
            ' "EMR", so new instances take the prefixed branch.
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            ' The new element becomes the document root, so later attribute and text writes all
            ' land on this one node.
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    '***************** XmlNode Property for xEMRDocumentsCount *****************
    Public ReadOnly Property xmlNode As System.Xml.XmlElement
        Get
            ' Every read of xmlNode strips child elements again, so elements a caller appended
            ' through an earlier reference are removed on the next read.
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    '********* XmlNode Loading Function for xEMRDocumentsCount **********
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean


        Try

            With mvarXMLDOM
                ' The current root is dropped before the import, because XmlDocument refuses a
                ' second element root.
                If .DocumentElement IsNot Nothing Then .RemoveChild(.DocumentElement)
                ' The deep import leaves objXMLNode untouched, so later edits through this
                ' instance do not reach the caller's tree.
                If objXMLNode IsNot Nothing Then .AppendChild(.ImportNode(objXMLNode, True))
                LoadNodes()
            End With

            LoadXMLNode = True
        Catch objError As Exception

            ' Failures are reported only through the False result; the exception object is not
            ' kept or rethrown.
            LoadXMLNode = False
        End Try
    End Function

    '********* Constructor of Class xEMRDocumentsCount ******************
    Public Sub New()
        Call InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        ' This local name pairs with the "EMR" prefix to give the element name EMR:DocumentsCount.
        mvarClsSchemaName = "DocumentsCount"
    End Sub

    '***************** AUXILIAR FUNCTIONS FOR xEMRDocumentsCount ************************
    'DOM initialization Sub for the associated XMLElement of xEMRDocumentsCount Class
    Private Sub InitDOM()
        mvarXMLDOM = New Xml.XmlDocument
    End Sub

    '***************** XML GENERATION FUNCTIONS FOR xEMRDocumentsCount ************************
    'XML GENERATION function for xEMRDocumentsCount Class
    Private Sub GenerateXML()
        Call InitElement()

        'Remove all nodes before adding them again
        Dim objNodes As System.Xml.XmlNodeList
        ' Only element children match, so the text written by vString survives GenerateXML.
        objNodes = mvarXMLElement.SelectNodes("./*")

        For Each objNode As System.Xml.XmlNode In objNodes
            mvarXMLElement.RemoveChild(objNode)
        Next

        Dim objNodeAux As System.Xml.XmlNode
        Dim objNewAttr As System.Xml.XmlAttribute

        objNodes = Nothing
        objNodeAux = Nothing
        objNewAttr = Nothing
    End Sub

    '***************** DOM LOADING FUNCTIONS FOR xEMRDocumentsCount ************************
    'DOM LOADING function for xEMRDocumentsCount Class
    Private Sub LoadNodes()
        'Fill all properties with data of each node
        mvarXMLElement = mvarXMLDOM.DocumentElement
    End Sub

    '********************************************************************
    '*  ID Attribute Property For xmlString Class
    '********************************************************************
    Public Property aID As Object
        Get
            Call InitElement()
            ' Returns "" rather than Nothing when the attribute is missing, because GetAttribute
            ' behaves that way.
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(value As Object)
            Call InitElement()
            ' The value reaches SetAttribute through implicit conversion from Object to String,
            ' replacing any earlier ID.
            mvarXMLElement.SetAttribute("ID", value)
        End Set
    End Property

    '********************************************************************
    '*  Class Attribute Property For xmlString Class
    '********************************************************************
    Public Property aClass As Object
        Get
            Call InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Class", value)
        End Set
    End Property

    '********************************************************************
    '*  Alias Attribute Property For xmlString Class
    '********************************************************************
    Public Property aAlias As Object
        Get
            Call InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Alias", value)
        End Set
    End Property

    '********************************************************************
    '*  Key Attribute Property For xmlString Class
    '********************************************************************
    Public Property aKey As Object
        Get
            Call InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Key", value)
        End Set
    End Property

    '********************************************************************
    '*  KeyCase Attribute Property For xmlString Class
    '********************************************************************
    Public Property aKeyCase As Object
        Get
            Call InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(value As Object)
            Call InitElement()
            ' Values outside Title, Lower, Upper and Mixed raise only when mvarSTValidations is
            ' set; otherwise they are still stored by the line after End Select.
            Select Case value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRDocumentsCount.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            mvarXMLElement.SetAttribute("KeyCase", value)

        End Set
    End Property

    '********************************************************************
    '*  Type Attribute Property For xmlString Class
    '********************************************************************
    Public Property aType As Object
        Get
            Call InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(value As Object)
            Call InitElement()
            ' No check is made on the value here, unlike aKeyCase.
            mvarXMLElement.SetAttribute("Type", value)
        End Set
    End Property

    '********************************************************************
    '*  Subtype  Attribute Property For xmlString Class
    '********************************************************************
    Public Property aSubtype As Object
        Get
            Call InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Subtype", value)
        End Set
    End Property

    '********************************************************************
    '*  href  Attribute Property For xmlString Class
    '********************************************************************
    Public Property ahref As Object
        Get
            Call InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("href", value)
        End Set
    End Property

    '**********************************************************
    '*   vstring property for xEMRDocumentsCount Class
    '**********************************************************
    Public Property vString As String
        Get
            Call InitElement()
            ' The getter reads text only, so markup inside loaded content is not returned, only
            ' its character data.
            vString = mvarXMLElement.InnerText
        End Get
        Set(value As String)
            Call InitElement()
            If value IsNot Nothing Then
                ' A value of Nothing skips this test and is handed to InnerText. The empty string
                ' and a lone vbNullChar set the flag.
                If (value.Length = 0 Or value = vbNullChar) Then
                    mvarIsEmpty = True
                Else
                    mvarIsEmpty = False
                End If
            Else
                mvarIsEmpty = False
            End If

            If mvarIsEmpty Then
                ' With the empty string, setting InnerXml removes every child and leaves no text
                ' node, so the getter then returns "".
                mvarXMLElement.InnerXml = value
            Else
                ' InnerText replaces all existing content with one text node, so child elements
                ' loaded earlier are discarded.
                mvarXMLElement.InnerText = value
            End If
        End Set
    End Property


End Class

''' <summary>
''' Wraps an EMR:AddressDetails root that has no vString. Its content is a Base64 payload written by
''' AnyXMLNode or AnyXMLString and read back by either of them.
''' </summary>
Public Class xEMRAddressDetails
    'xmlString definitions
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    Private mvarXMLElement As System.Xml.XmlElement
    Private mvarXMLDOM As System.Xml.XmlDocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer

    '***************** CLASS PROPERTIES FOR xEMRAddressDetails ******************
    Public  ReadOnly Property ClsNamespace As String
        Get
            ClsNamespace = mvarClsNamespace
        End Get
    End Property

    Public ReadOnly Property NamespacePrefix As String
        Get
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property

    '***************** AUXILIAR FUNCTIONS FOR xEMRAddressDetails ************************
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            ' Once appended, this element is the document root, and both Any properties read and
            ' write its InnerText.
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    '***************** XmlNode Property for xEMRAddressDetails *****************
    Public ReadOnly Property xmlNode As System.Xml.XmlElement
        Get
            ' GenerateXML removes child elements only, so the Base64 text written by the Any
            ' setters survives reading xmlNode.
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    '********* XmlNode Loading Function for xEMRAddressDetails **********
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean


        Try

            With mvarXMLDOM
                If .DocumentElement IsNot Nothing Then .RemoveChild(.DocumentElement)
                ' Loaded text is not validated as Base64. Malformed text surfaces only when
                ' AnyXMLNode or AnyXMLString is read later.
                If objXMLNode IsNot Nothing Then .AppendChild(.ImportNode(objXMLNode, True))
                LoadNodes()
            End With

            LoadXMLNode = True
        Catch objError As Exception

            ' When the import fails, the Any getters then work on whatever root remains, possibly
            ' a freshly created empty one.
            LoadXMLNode = False
        End Try
    End Function

    '********* Constructor of Class xEMRAddressDetails ******************
    Public Sub New()
        Call InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        ' Combined with the prefix, InitElement creates the element as EMR:AddressDetails.
        mvarClsSchemaName = "AddressDetails"
    End Sub

    '***************** AUXILIAR FUNCTIONS FOR xEMRAddressDetails ************************
    'DOM initialization Sub for the associated XMLElement of xEMRAddressDetails Class
    Private Sub InitDOM()
        mvarXMLDOM = New Xml.XmlDocument
    End Sub

    '***************** XML GENERATION FUNCTIONS FOR xEMRAddressDetails ************************
    'XML GENERATION function for xEMRAddressDetails Class
    Private Sub GenerateXML()
        Call InitElement()

        'Remove all nodes before adding them again
        Dim objNodes As System.Xml.XmlNodeList
        ' The Base64 payload is a text node, so this selection never removes it.
        objNodes = mvarXMLElement.SelectNodes("./*")

        For Each objNode As System.Xml.XmlNode In objNodes
            mvarXMLElement.RemoveChild(objNode)
        Next

        Dim objNodeAux As System.Xml.XmlNode
        Dim objNewAttr As System.Xml.XmlAttribute

        objNodes = Nothing
        objNodeAux = Nothing
        objNewAttr = Nothing
    End Sub

    '***************** DOM LOADING FUNCTIONS FOR xEMRAddressDetails ************************
    'DOM LOADING function for xEMRAddressDetails Class
    Private Sub LoadNodes()
        'Fill all properties with data of each node
        mvarXMLElement = mvarXMLDOM.DocumentElement
    End Sub

    '********************************************************************
    '*  ID Attribute Property For xmlString Class
    '********************************************************************
    Public Property aID As Object
        Get
            Call InitElement()
            ' Attributes sit beside the Base64 text on the same element, and the Any setters do
            ' not change them.
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("ID", value)
        End Set
    End Property

    '********************************************************************
    '*  Class Attribute Property For xmlString Class
    '********************************************************************
    Public Property aClass As Object
        Get
            Call InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Class", value)
        End Set
    End Property

    '********************************************************************
    '*  Alias Attribute Property For xmlString Class
    '********************************************************************
    Public Property aAlias As Object
        Get
            Call InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Alias", value)
        End Set
    End Property

    '********************************************************************
    '*  Key Attribute Property For xmlString Class
    '********************************************************************
    Public Property aKey As Object
        Get
            Call InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Key", value)
        End Set
    End Property

    '********************************************************************
    '*  KeyCase Attribute Property For xmlString Class
    '********************************************************************
    Public Property aKeyCase As Object
        Get
            Call InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(value As Object)
            Call InitElement()
            ' Same acceptance rule as the other wrappers: four names, and the raise depends on
            ' mvarSTValidations.
            Select Case value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRAddressDetails.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            mvarXMLElement.SetAttribute("KeyCase", value)

        End Set
    End Property

    '********************************************************************
    '*  Type Attribute Property For xmlString Class
    '********************************************************************
    Public Property aType As Object
        Get
            Call InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Type", value)
        End Set
    End Property

    '********************************************************************
    '*  Subtype  Attribute Property For xmlString Class
    '********************************************************************
    Public Property aSubtype As Object
        Get
            Call InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Subtype", value)
        End Set
    End Property

    '********************************************************************
    '*  href  Attribute Property For xmlString Class
    '********************************************************************
    Public Property ahref As Object
        Get
            Call InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("href", value)
        End Set
    End Property

    '**********************************************************
    '*   anyXMLNode property for xEMRAddressDetails Class
    '**********************************************************
    Public Property AnyXMLNode As System.Xml.XmlNode
        Get
            Call InitElement()
            Dim objSimpleXML As Xml.XmlDocument
            ' A fresh document is parsed on every read, so repeated reads return independent
            ' nodes.
            objSimpleXML = New Xml.XmlDocument
            ' The element text must be Base64 of the XML's UTF-8 bytes, as
            ' the setters below write it. Text that is not Base64 raises FormatException. Empty
            ' text decodes to an empty string, which LoadXml rejects with XmlException.
            objSimpleXML.LoadXml(System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(mvarXMLElement.InnerText)))
            Dim objNode As Xml.XmlNode
            ' The clone still belongs to the throwaway document. Callers must import it before
            ' appending it elsewhere, and changes to it do not reach the stored text.
            objNode = objSimpleXML.DocumentElement.CloneNode(True)
            AnyXMLNode = objNode
        End Get
        Set(value As System.Xml.XmlNode)
            Call InitElement()
            ' Nothing throws before anything is written, so the stored payload is unchanged.
            If value IsNot Nothing Then
                If TypeOf value Is System.Xml.XmlNode Or TypeOf value Is System.Xml.XmlElement Then
                    ' Stores the whole OuterXml, including the node's own tag, as Base64 of its
                    ' UTF-8 bytes. For example, OuterXml "<a/>" becomes the text
                    ' "PGEvPg==". Earlier content of the element is replaced. AnyXMLNode and
                    ' AnyXMLString decode this same form, so the encoding must stay the same on
                    ' both sides.
                    mvarXMLElement.InnerText = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(value.OuterXml))
                Else
                Throw New Exception("Object value is not type of either XmlNode or XmlElement")
                End If
            Else
                Throw New Exception("Object value is Nothing")
            End If
        End Set
    End Property

    '**********************************************************
    '*   anyXMLString property for xEMRAddressDetails Class
    '**********************************************************
    Public Property AnyXMLString As String
        Get
            Call InitElement()
            ' Base64 output never contains ':', so text beginning with "Mixed:" cannot come from
            ' these setters. For such text, the getter returns Nothing instead of decoding.
            If Not (mvarXMLElement.InnerText.StartsWith("Mixed:")) Then
                ' The decoded string is returned without parsing, so "PGEvPg==" yields "<a/>".
                ' Empty text yields "" here, and text that is not Base64 throws FormatException.
                AnyXMLString = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(mvarXMLElement.InnerText))
            Else
                AnyXMLString = Nothing
            End If
        End Get
        Set(value As String)
            Call InitElement()
            Dim objXMLDOM As Xml.XmlDocument
            objXMLDOM = New Xml.XmlDocument
            Try

                ' Nothing, empty or whitespace-only input leaves the stored content unchanged.
                If value IsNot Nothing AndAlso value.Trim.Length > 0 Then
                    ' LoadXml serves only as a well-formedness check; the parsed document is
                    ' discarded afterwards.
                    objXMLDOM.LoadXml(value)
                    If objXMLDOM.InnerXml <> "" Then
                        ' The original string is encoded, not a re-serialization of it, so its
                        ' whitespace and any XML declaration round-trip exactly through
                        ' AnyXMLString.
                        mvarXMLElement.InnerText = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(value))
                    Else
                        ' This Exception is not an XmlException, so it passes the Catch below and
                        ' reaches the caller with the same message.
                        Throw New Exception("XmlString is not WelFormed")
                    End If
                End If

            Catch objexception As Xml.XmlException
                ' Only XmlException is translated into this generic Exception; other exception
                ' types propagate unchanged.
                Throw New Exception("XmlString is not WelFormed")
            End Try
        End Set
    End Property


End Class

''' <summary>
''' Wraps an EMR:AddressDetailsNamespace root and stores plain text through vString, with the same
''' attribute members as the other text wrappers.
''' </summary>
Public Class xEMRAddressDetailsNamespace
    'xmlString definitions
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    Private mvarXMLElement As System.Xml.XmlElement
    Private mvarXMLDOM As System.Xml.XmlDocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer

    '***************** CLASS PROPERTIES FOR xEMRAddressDetailsNamespace ******************
    Public  ReadOnly Property ClsNamespace As String
        Get
            ClsNamespace = mvarClsNamespace
        End Get
    End Property

    Public ReadOnly Property NamespacePrefix As String
        Get
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property

    '***************** AUXILIAR FUNCTIONS FOR xEMRAddressDetailsNamespace ************************
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            ' The element is attached only once; afterwards the Nothing test above skips this
            ' whole block.
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    '***************** XmlNode Property for xEMRAddressDetailsNamespace *****************
    Public ReadOnly Property xmlNode As System.Xml.XmlElement
        Get
            ' The element is created if absent and stripped of child elements before it is handed
            ' out.
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    '********* XmlNode Loading Function for xEMRAddressDetailsNamespace **********
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean


        Try

            With mvarXMLDOM
                If .DocumentElement IsNot Nothing Then .RemoveChild(.DocumentElement)
                ' After the import, the root belongs to this document, so its attributes and text
                ' can be edited through the properties.
                If objXMLNode IsNot Nothing Then .AppendChild(.ImportNode(objXMLNode, True))
                LoadNodes()
            End With

            LoadXMLNode = True
        Catch objError As Exception

            ' A False result gives no reason; callers only learn that the import or the append
            ' threw.
            LoadXMLNode = False
        End Try
    End Function

    '********* Constructor of Class xEMRAddressDetailsNamespace ******************
    Public Sub New()
        Call InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        ' Sets the local name; together with prefix "EMR" it yields the qualified name InitElement
        ' uses.
        mvarClsSchemaName = "AddressDetailsNamespace"
    End Sub

    '***************** AUXILIAR FUNCTIONS FOR xEMRAddressDetailsNamespace ************************
    'DOM initialization Sub for the associated XMLElement of xEMRAddressDetailsNamespace Class
    Private Sub InitDOM()
        mvarXMLDOM = New Xml.XmlDocument
    End Sub

    '***************** XML GENERATION FUNCTIONS FOR xEMRAddressDetailsNamespace ************************
    'XML GENERATION function for xEMRAddressDetailsNamespace Class
    Private Sub GenerateXML()
        Call InitElement()

        'Remove all nodes before adding them again
        Dim objNodes As System.Xml.XmlNodeList
        ' Child elements are collected first and removed one by one below, while text content is
        ' kept.
        objNodes = mvarXMLElement.SelectNodes("./*")

        For Each objNode As System.Xml.XmlNode In objNodes
            mvarXMLElement.RemoveChild(objNode)
        Next

        Dim objNodeAux As System.Xml.XmlNode
        Dim objNewAttr As System.Xml.XmlAttribute

        objNodes = Nothing
        objNodeAux = Nothing
        objNewAttr = Nothing
    End Sub

    '***************** DOM LOADING FUNCTIONS FOR xEMRAddressDetailsNamespace ************************
    'DOM LOADING function for xEMRAddressDetailsNamespace Class
    Private Sub LoadNodes()
        'Fill all properties with data of each node
        mvarXMLElement = mvarXMLDOM.DocumentElement
    End Sub

    '********************************************************************
    '*  ID Attribute Property For xmlString Class
    '********************************************************************
    Public Property aID As Object
        Get
            Call InitElement()
            ' This getter may create the element as a side effect, so even a read leaves a root in
            ' the document.
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(value As Object)
            Call InitElement()
            ' Setting an ID replaces any previous value. No uniqueness check is made against other
            ' elements.
            mvarXMLElement.SetAttribute("ID", value)
        End Set
    End Property

    '********************************************************************
    '*  Class Attribute Property For xmlString Class
    '********************************************************************
    Public Property aClass As Object
        Get
            Call InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Class", value)
        End Set
    End Property

    '********************************************************************
    '*  Alias Attribute Property For xmlString Class
    '********************************************************************
    Public Property aAlias As Object
        Get
            Call InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Alias", value)
        End Set
    End Property

    '********************************************************************
    '*  Key Attribute Property For xmlString Class
    '********************************************************************
    Public Property aKey As Object
        Get
            Call InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Key", value)
        End Set
    End Property

    '********************************************************************
    '*  KeyCase Attribute Property For xmlString Class
    '********************************************************************
    Public Property aKeyCase As Object
        Get
            Call InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(value As Object)
            Call InitElement()
            ' Select Case compares value with each listed string in turn; a match runs the empty
            ' Case and falls to the write.
            Select Case value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRAddressDetailsNamespace.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            mvarXMLElement.SetAttribute("KeyCase", value)

        End Set
    End Property

    '********************************************************************
    '*  Type Attribute Property For xmlString Class
    '********************************************************************
    Public Property aType As Object
        Get
            Call InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Type", value)
        End Set
    End Property

    '********************************************************************
    '*  Subtype  Attribute Property For xmlString Class
    '********************************************************************
    Public Property aSubtype As Object
        Get
            Call InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(value As Object)
            Call InitElement()
            ' Subtype is stored independently of Type; clearing one leaves the other as it was.
            mvarXMLElement.SetAttribute("Subtype", value)
        End Set
    End Property

    '********************************************************************
    '*  href  Attribute Property For xmlString Class
    '********************************************************************
    Public Property ahref As Object
        Get
            Call InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("href", value)
        End Set
    End Property

    '**********************************************************
    '*   vstring property for xEMRAddressDetailsNamespace Class
    '**********************************************************
    Public Property vString As String
        Get
            Call InitElement()
            ' Returns all descendant text joined together, or "" when the element has no content.
            vString = mvarXMLElement.InnerText
        End Get
        Set(value As String)
            Call InitElement()
            If value IsNot Nothing Then
                ' Nothing bypasses this check and goes to InnerText. Only "" and vbNullChar choose
                ' the InnerXml path.
                If (value.Length = 0 Or value = vbNullChar) Then
                    mvarIsEmpty = True
                Else
                    mvarIsEmpty = False
                End If
            Else
                mvarIsEmpty = False
            End If

            If mvarIsEmpty Then
                ' InnerXml parses its input as markup, which is why only the empty and vbNullChar
                ' cases reach it; ordinary text takes the escaping InnerText path.
                mvarXMLElement.InnerXml = value
            Else
                mvarXMLElement.InnerText = value
            End If
        End Set
    End Property


End Class
