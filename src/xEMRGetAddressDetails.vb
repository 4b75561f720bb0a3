' Builds and reads one XML element, GetAddressDetails in the class namespace with the EMR prefix,
' inside an XmlDocument that the object owns. It maps that element to six optional child part
' objects and a set of plain attributes. The attribute properties read and write the root element
' directly. The parts exist only as object fields until the xmlNode getter runs GenerateXML, which
' rebuilds the root's child elements from them. LoadXMLNode works the other way: it replaces the
' root with a copy of a given node, and LoadNodes hands each matching child to its part object.
' InitElement creates the root only when first needed, so each member that touches the root calls
' InitElement first.
Option Explicit On
Imports System.Xml
Public Class xEMRGetAddressDetails
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    ''' <summary>
    ''' Root element of mvarXMLDOM. It is Nothing until InitElement runs. After LoadXMLNode it
    ''' points at the imported copy and keeps that node's name, not the one built here.
    ''' </summary>
    Private mvarXMLElement As XmlElement
    ''' <summary>
    ''' Document that owns every node this object creates. It is made once in the constructor, so
    ''' the root and all generated children belong to it.
    ''' </summary>
    Private mvarXMLDOM As XmlDocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer
    ''' <summary>
    ''' Child part objects. A field that is Nothing means the part is left out of the generated XML.
    ''' GenerateXML writes the parts that are set in the order of these declarations.
    ''' </summary>
    Private mvareAddressDetails As xEMRAddressDetails
    Private mvareAddressDetailsNamespace As xEMRAddressDetailsNamespace
    Private mvareRunMode As xEMRRunMode
    Private mvareErrorStatus As xEMRErrorStatus
    Private mvareErrorMessage As xEMRErrorMessage
    Private mvareQuery As xEMRQuery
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
    ''' Creates the root on first use and appends it to the owned document; later calls do nothing.
    ''' With the constructor's values the qualified name is EMR:GetAddressDetails, and an empty
    ''' prefix would give an unprefixed name in the same namespace. A document holds only one root,
    ''' which is why the append sits inside the Nothing check.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = CType(mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace), XmlElement)
            Else
                mvarXMLElement = CType(mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace), XmlElement)
            End If
            mvarXMLDOM.appendChild(mvarXMLElement)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the children from the part fields on every read and returns the live root, not a
    ''' copy. A caller that keeps the element therefore sees later rebuilds, and its edits change
    ''' this object's document.
    ''' </summary>
    Public ReadOnly Property xmlNode() As XmlElement
        Get
            Call GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property
    ''' <summary>
    ''' Returns True once the node is copied in and parsed, and False if anything throws. A False
    ''' result can come after the old root has already been removed.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        ' Load this class from the passed xml node
        ' load each element
        ' load elements
        ' Assume that objNode is in the correct format...
        Dim objDOM As XmlDocument, objElement As XmlElement
        Try
            objDOM = mvarXMLDOM

            ' Add the node to the target
            If Not objDOM.documentElement Is Nothing Then objDOM.removeChild(objDOM.documentElement)

            ' importNode makes a deep copy owned by this document, so the caller's node is never
            ' attached here and later changes to it do not reach this object. With Nothing, no new
            ' root is added, so LoadNodes has no element to query and the call ends in the Catch
            ' with False. The parts keep their earlier values, and the next InitElement builds a
            ' fresh empty root.
            If Not objXMLNode Is Nothing Then objDOM.appendChild(objDOM.importNode(objXMLNode, True))

            ' Load it into the variables
            Call LoadNodes()
            objDOM = Nothing
            LoadXMLNode = True
        Catch err_ As Exception
            LoadXMLNode = False
        End Try

    End Function
    ''' <summary>
    ''' Only sets the names and creates the document; the root element is not built until a member
    ''' calls InitElement. mvarClsNamespace is both the namespace the root is created in and the
    ''' value ClsNamespace reports to callers.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Dim objDOM As XmlDocument, objElement As XmlElement, iCount As Integer, objXMLDOMAttribute As XmlAttribute

        ' Setup DOM
        Call InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "GetAddressDetails"
        End Sub
    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument

    End Sub
    ''' <summary>
    ''' Turns the part fields into child elements of the root. For each part that is set, it creates
    ''' an element named EMR plus the part name in that part's ClsNamespace. It then copies the
    ''' attributes and deep-imports the children of the part's own xmlNode, so the output holds
    ''' copies. Example: with only eRunMode and eQuery set, the root ends up with two children,
    ''' RunMode then Query, whatever order they were assigned in.
    ''' </summary>
    Private Sub GenerateXML()
        Dim objElement As XmlElement, objNode As XmlNode, objNodeList As XmlNodeList, objChildNode As XmlNode, objAttribute As XmlAttribute

        Call InitElement()

        ' Remove all the current child nodes
        objNodeList = mvarXMLElement.SelectNodes("./*")
        For Each objNode In objNodeList
            Call mvarXMLElement.RemoveChild(objNode)
        Next
        objNodeList = Nothing

        ' Now add all the current child nodes
        If Not (mvareAddressDetails Is Nothing) Then
            objNode = mvarXMLElement.appendChild(mvarXMLDOM.createNode(XmlNodeType.Element, "EMR:AddressDetails", mvareAddressDetails.ClsNamespace))
            For Each objAttribute In CType(mvareAddressDetails.xmlNode, XmlNode).Attributes
                objNode.Attributes.setNamedItem(objAttribute.Clone())
            Next
            For Each objChildNode In CType(mvareAddressDetails.xmlNode, XmlNode).childNodes
                ' cloneNode followed by importNode yields a copy owned by mvarXMLDOM. A node from
                ' the part's own document could not be appended here directly.
                objNode.appendChild(mvarXMLDOM.importNode(objChildNode.cloneNode(True), True))
            Next
            objNode = Nothing
        End If
        ' Same copy pattern as above for each remaining part; only the element name and the field
        ' differ.
        If Not (mvareAddressDetailsNamespace Is Nothing) Then
            objNode = mvarXMLElement.appendChild(mvarXMLDOM.createNode(XmlNodeType.Element, "EMR:AddressDetailsNamespace", mvareAddressDetailsNamespace.ClsNamespace))
            For Each objAttribute In CType(mvareAddressDetailsNamespace.xmlNode, XmlNode).Attributes
                objNode.Attributes.setNamedItem(objAttribute.Clone())
            Next
            For Each objChildNode In CType(mvareAddressDetailsNamespace.xmlNode, XmlNode).childNodes
                objNode.appendChild(mvarXMLDOM.importNode(objChildNode.cloneNode(True), True))
            Next
            objNode = Nothing
        End If
        If Not (mvareRunMode Is Nothing) Then
            objNode = mvarXMLElement.appendChild(mvarXMLDOM.createNode(XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
            For Each objAttribute In CType(mvareRunMode.xmlNode, XmlNode).Attributes
                objNode.Attributes.setNamedItem(objAttribute.Clone())
            Next
            For Each objChildNode In CType(mvareRunMode.xmlNode, XmlNode).childNodes
                objNode.appendChild(mvarXMLDOM.importNode(objChildNode.cloneNode(True), True))
            Next
            objNode = Nothing
        End If
        If Not (mvareErrorStatus Is Nothing) Then
            objNode = mvarXMLElement.appendChild(mvarXMLDOM.createNode(XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
            For Each objAttribute In CType(mvareErrorStatus.xmlNode, XmlNode).Attributes
                objNode.Attributes.setNamedItem(objAttribute.Clone())
            Next
            For Each objChildNode In CType(mvareErrorStatus.xmlNode, XmlNode).childNodes
                objNode.appendChild(mvarXMLDOM.importNode(objChildNode.cloneNode(True), True))
            Next
            objNode = Nothing
        End If
        If Not (mvareErrorMessage Is Nothing) Then
            objNode = mvarXMLElement.appendChild(mvarXMLDOM.createNode(XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
            For Each objAttribute In CType(mvareErrorMessage.xmlNode, XmlNode).Attributes
                objNode.Attributes.setNamedItem(objAttribute.Clone())
            Next
            For Each objChildNode In CType(mvareErrorMessage.xmlNode, XmlNode).childNodes
                objNode.appendChild(mvarXMLDOM.importNode(objChildNode.cloneNode(True), True))
            Next
            objNode = Nothing
        End If
        If Not (mvareQuery Is Nothing) Then
            objNode = mvarXMLElement.appendChild(mvarXMLDOM.createNode(XmlNodeType.Element, "EMR:Query", mvareQuery.ClsNamespace))
            For Each objAttribute In CType(mvareQuery.xmlNode, XmlNode).Attributes
                objNode.Attributes.setNamedItem(objAttribute.Clone())
            Next
            For Each objChildNode In CType(mvareQuery.xmlNode, XmlNode).childNodes
                objNode.appendChild(mvarXMLDOM.importNode(objChildNode.cloneNode(True), True))
            Next
            objNode = Nothing
        End If

        objChildNode = Nothing
        objAttribute = Nothing
    End Sub
    ''' <summary>
    ''' Reads the loaded root back into the part fields. It must run after the document's root has
    ''' been replaced, because it rebinds mvarXMLElement to whatever documentElement is now. Each
    ''' part is looked up by its EMR-prefixed name through NSManager. selectSingleNode returns the
    ''' first match only, so a second AddressDetails child in the input is ignored.
    ''' </summary>
    Private Sub LoadNodes()
        Dim objElement As XmlElement = Nothing, objNode As XmlNode = Nothing, objXmlElement As XmlElement, objNodeList As XmlNodeList
        Dim mvarNewXMLElement As XmlElement, mvarXMLAttribute As XmlElement

            ' The XML Element may change if the definition of this file in the schema
            ' has a non-tree type structure
            mvarXMLElement = CType(mvarXMLDOM.documentElement, XmlElement)

        With mvarXMLElement
            ' Jump to the next child element and check for multiples...
            objNode = .selectSingleNode("EMR:AddressDetails", NSManager)
            ' An existing part object is reused and reloaded in place. A part absent from the
            ' input is cleared and is not written by the next GenerateXML.
            If Not objNode Is Nothing Then
                ' The part is created only when missing, so any reference a caller already holds
                ' still points at the object that gets reloaded.
                If mvareAddressDetails Is Nothing Then mvareAddressDetails = New xEMRAddressDetails
                Call mvareAddressDetails.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareAddressDetails = Nothing
            End If
            objNode = .selectSingleNode("EMR:AddressDetailsNamespace", NSManager)
            If Not objNode Is Nothing Then
                If mvareAddressDetailsNamespace Is Nothing Then mvareAddressDetailsNamespace = New xEMRAddressDetailsNamespace
                Call mvareAddressDetailsNamespace.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareAddressDetailsNamespace = Nothing
            End If
            objNode = .selectSingleNode("EMR:RunMode", NSManager)
            If Not objNode Is Nothing Then
                If mvareRunMode Is Nothing Then mvareRunMode = New xEMRRunMode
                Call mvareRunMode.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareRunMode = Nothing
            End If
            objNode = .selectSingleNode("EMR:ErrorStatus", NSManager)
            If Not objNode Is Nothing Then
                If mvareErrorStatus Is Nothing Then mvareErrorStatus = New xEMRErrorStatus
                Call mvareErrorStatus.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareErrorStatus = Nothing
            End If
            objNode = .selectSingleNode("EMR:ErrorMessage", NSManager)
            If Not objNode Is Nothing Then
                If mvareErrorMessage Is Nothing Then mvareErrorMessage = New xEMRErrorMessage
                Call mvareErrorMessage.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareErrorMessage = Nothing
            End If
            objNode = .selectSingleNode("EMR:Query", NSManager)
            If Not objNode Is Nothing Then
                If mvareQuery Is Nothing Then mvareQuery = New xEMRQuery
                Call mvareQuery.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareQuery = Nothing
            End If
        End With
        objNodeList = Nothing
        objNode = Nothing

    End Sub
    ''' <summary>
    ''' Attribute accessors work on the root directly, so values take effect at once without
    ''' GenerateXML. getAttribute returns an empty string when ID is absent, and the other attribute
    ''' properties below behave the same way.
    ''' </summary>
    Public Property aID() As Object
        Get
            Call InitElement()
            aID = mvarXMLElement.getAttribute("ID")
        End Get
        Set(ByVal objValue As Object)
              Call InitElement()
                mvarXMLElement.setAttribute("ID", CType(objValue, String))

        End Set
    End Property
    Public Property aClass() As Object
        Get
            Call InitElement()
            aClass = mvarXMLElement.getAttribute("Class")
        End Get
        Set(ByVal objValue As Object)
              Call InitElement()
                mvarXMLElement.setAttribute("Class", CType(objValue, String))

        End Set
    End Property
    Public Property aAlias() As Object
        Get
            Call InitElement()
            aAlias = mvarXMLElement.getAttribute("Alias")
        End Get
        Set(ByVal objValue As Object)
              Call InitElement()
                mvarXMLElement.setAttribute("Alias", CType(objValue, String))

        End Set
    End Property
    Public Property aKey() As Object
        Get
            Call InitElement()
            aKey = mvarXMLElement.getAttribute("Key")
        End Get
        Set(ByVal objValue As Object)
              Call InitElement()
                mvarXMLElement.setAttribute("Key", CType(objValue, String))

        End Set
    End Property
    Public Property aKeyCase() As Object
        Get
            Call InitElement()
            aKeyCase = mvarXMLElement.getAttribute("KeyCase")
        End Get
        Set(ByVal objValue As Object)
            Call InitElement()
            ' Only Title, Lower, Upper and Mixed pass through this check silently. Any other value
            ' raises only when mvarSTValidations is set; otherwise it falls through and is stored
            ' as given. Example: with the flag off, "Camel" is written to KeyCase unchanged.
            Select Case objValue
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGetAddressDetails.aKeyCase", "Invalid enumeration value '" + objValue + "'" + " for element " + mvarXMLElement.localName)
            End Select
            mvarXMLElement.setAttribute("KeyCase", CType(objValue, String))
        End Set
    End Property
    Public Property aType() As Object
        Get
            Call InitElement()
            aType = mvarXMLElement.getAttribute("Type")
        End Get
        Set(ByVal objValue As Object)
              Call InitElement()
                mvarXMLElement.setAttribute("Type", CType(objValue, String))

        End Set
    End Property
    Public Property aSubtype() As Object
        Get
            Call InitElement()
            aSubtype = mvarXMLElement.getAttribute("Subtype")
        End Get
        Set(ByVal objValue As Object)
              Call InitElement()
                mvarXMLElement.setAttribute("Subtype", CType(objValue, String))

        End Set
    End Property
    Public Property ahref() As Object
        Get
            Call InitElement()
            ahref = mvarXMLElement.getAttribute("href")
        End Get
        Set(ByVal objValue As Object)
              Call InitElement()
                mvarXMLElement.setAttribute("href", CType(objValue, String))

        End Set
    End Property
    ''' <summary>
    ''' Reading a part property creates an empty part when none exists, so just reading
    ''' eAddressDetails makes an AddressDetails element appear in the next generated XML. Assigning
    ''' Nothing removes it again. The other part properties below follow the same rule.
    ''' </summary>
    Public Property eAddressDetails() As xEMRAddressDetails
        Get
            Call InitElement()
            If mvareAddressDetails Is Nothing Then mvareAddressDetails = New xEMRAddressDetails
            eAddressDetails = mvareAddressDetails
        End Get
        Set(ByVal objValue As xEMRAddressDetails)
              Call InitElement()
                mvareAddressDetails = objValue

        End Set
    End Property
    Public Property eAddressDetailsNamespace() As xEMRAddressDetailsNamespace
        Get
            Call InitElement()
            If mvareAddressDetailsNamespace Is Nothing Then mvareAddressDetailsNamespace = New xEMRAddressDetailsNamespace
            eAddressDetailsNamespace = mvareAddressDetailsNamespace
        End Get
        Set(ByVal objValue As xEMRAddressDetailsNamespace)
              Call InitElement()
                mvareAddressDetailsNamespace = objValue

        End Set
    End Property
    Public Property eRunMode() As xEMRRunMode
        Get
            Call InitElement()
            If mvareRunMode Is Nothing Then mvareRunMode = New xEMRRunMode
            eRunMode = mvareRunMode
        End Get
        Set(ByVal objValue As xEMRRunMode)
              Call InitElement()
                mvareRunMode = objValue

        End Set
    End Property
    Public Property eErrorStatus() As xEMRErrorStatus
        Get
            Call InitElement()
            If mvareErrorStatus Is Nothing Then mvareErrorStatus = New xEMRErrorStatus
            eErrorStatus = mvareErrorStatus
        End Get
        Set(ByVal objValue As xEMRErrorStatus)
              Call InitElement()
                mvareErrorStatus = objValue

        End Set
    End Property
    Public Property eErrorMessage() As xEMRErrorMessage
        Get
            Call InitElement()
            If mvareErrorMessage Is Nothing Then mvareErrorMessage = New xEMRErrorMessage
            eErrorMessage = mvareErrorMessage
        End Get
        Set(ByVal objValue As xEMRErrorMessage)
              Call InitElement()
                mvareErrorMessage = objValue

        End Set
    End Property
    Public Property eQuery() As xEMRQuery
        Get
            Call InitElement()
            If mvareQuery Is Nothing Then mvareQuery = New xEMRQuery
            eQuery = mvareQuery
        End Get
        Set(ByVal objValue As xEMRQuery)
              Call InitElement()
                mvareQuery = objValue

        End Set
    End Property

End Class
