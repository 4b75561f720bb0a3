' Wraps one XML element in its own XmlDocument and maps it to typed properties: simple attributes
' (ID, Class, Key, KeyCase and others) are read and written directly on the element, while seven
' optional child elements are held as separate wrapper objects. Loading goes LoadXMLNode →
' LoadNodes, which imports a node and hands each recognised child element to a new or reused
' wrapper. Reading xmlNode goes the other way, through GenerateXML, which rebuilds the child
' elements from those wrappers. Between the two, the wrapper objects, not the DOM, hold the child
' content.
Option Strict Off
Option Explicit On
Imports System.Xml

''' <summary>
''' Each child field is either Nothing, meaning its element is left out of the generated XML, or a
''' wrapper whose own xmlNode is copied in on every rebuild.
''' </summary>
Public Class xEMRGetDocumentTypes
    ''' <summary>
    ''' An empty prefix makes InitElement create an unprefixed root; the constructor sets "EMR", so
    ''' by default the root is named "EMR:GetDocumentTypes".
    ''' </summary>
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    ''' <summary>
    ''' Root element of mvarXMLDOM, created lazily by InitElement or replaced by the loaded document
    ''' element in LoadNodes; it keeps this object's attributes between rebuilds.
    ''' </summary>
    Private mvarXMLElement As XmlElement
    Private mvarXMLDOM As XmlDocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer
    Private mvareDocumentTypes As xEMRDocumentTypes
    Private mvareDocumentTypesNamespace As xEMRDocumentTypesNamespace
    Private mvareInstance As xEMRInstance
    Private mvareRunMode As xEMRRunMode
    Private mvareErrorStatus As xEMRErrorStatus
    Private mvareErrorMessage As xEMRErrorMessage
    Private mvareQuery As xEMRQuery
    ''' <summary>
    ''' Creates the root only when none is held, so every property accessor can call it freely;
    ''' repeated calls reuse the same element.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = CType(mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace), XmlElement)
            Else
                mvarXMLElement = CType(mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace), XmlElement)
            End If
            ' The new element becomes the document's root element; the Nothing check above stops a
            ' second root being appended on later calls.
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub
    ''' <summary>
    ''' Each read rebuilds the child elements from the current wrapper objects, so the returned
    ''' element reflects changes made through the e-properties since the last read.
    ''' </summary>
    Public ReadOnly Property xmlNode() As XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property
    ''' <summary>
    ''' Replaces the whole document with a deep copy of objXMLNode, then repopulates the wrapper
    ''' fields from it; returns False instead of raising if any step throws.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Try
            With mvarXMLDOM
                If Not .DocumentElement Is Nothing Then
                    ' The old root has to go first, because the document can hold only one element
                    ' at the top level.
                    .RemoveChild(.DocumentElement)
                End If

                If Not (objXMLNode Is Nothing) Then
                    ' ImportNode copies the node into this document, so later edits here never
                    ' touch the caller's node.
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If

                ' With Nothing passed in there is no document element, so LoadNodes fails on the
                ' Nothing root and the function returns False after the old content has already
                ' been removed.
                LoadNodes()
            End With

            LoadXMLNode = True
        Catch ex As Exception
            LoadXMLNode = False
        End Try
    End Function
    ''' <summary>
    ''' Only the document is created here; the root element itself waits until InitElement first
    ''' runs.
    ''' </summary>
    Public Sub New()
        InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        ' Together with the prefix this is the qualified name InitElement gives the root.
        mvarClsSchemaName = "GetDocumentTypes"
    End Sub
    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument
    End Sub
    ''' <summary>
    ''' Rebuilds the element's children from the wrapper fields, in a fixed order: DocumentTypes,
    ''' DocumentTypesNamespace, Instance, RunMode, ErrorStatus, ErrorMessage, Query.
    ''' </summary>
    Private Sub GenerateXML()
        Dim oNode As XmlNode
        Dim cNode As XmlNode
        Dim oAttribute As XmlAttribute

        ' The root must exist before its children are cleared; the loop below removes only child
        ' elements, so attributes set through aID, aKey and the rest survive each rebuild.
        InitElement()

        ' Clear out the elements
        For Each cNode In mvarXMLElement.SelectNodes("./*")
            mvarXMLElement.RemoveChild(cNode)
        Next

        ' The element name always uses the literal "EMR:" prefix and takes its namespace from the
        ' wrapper's own ClsNamespace, whatever mvarNamespacePrefix holds.
        If Not mvareDocumentTypes Is Nothing Then
            With mvareDocumentTypes

                ' Grab the root element for this class
                oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:DocumentTypes", .ClsNamespace))
                ' Load up the attributes collection
                For Each oAttribute In .xmlNode.Attributes
                    ' SetNamedItem replaces any attribute with the same name, so repeated names
                    ' never create duplicates.
                    oNode.Attributes.SetNamedItem(oAttribute.Clone)
                Next

                ' Load up the child elements
                For Each cNode In .xmlNode.ChildNodes
                    ' The wrapper's nodes belong to its own document, so each one is deep-cloned
                    ' and imported before it is appended here.
                    oNode.AppendChild(mvarXMLDOM.ImportNode(cNode.CloneNode(True), True))
                Next

            End With
        End If

        ' Same copy pattern as above; each present wrapper adds exactly one element, so the output
        ' has at most one of each kind.
        If Not mvareDocumentTypesNamespace Is Nothing Then
            With mvareDocumentTypesNamespace

                ' Grab the root element for this class
                oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:DocumentTypesNamespace", .ClsNamespace))
                ' Load up the attributes collection
                For Each oAttribute In .xmlNode.Attributes
                    oNode.Attributes.SetNamedItem(oAttribute.Clone)
                Next

                ' Load up the child elements
                For Each cNode In .xmlNode.ChildNodes
                    oNode.AppendChild(mvarXMLDOM.ImportNode(cNode.CloneNode(True), True))
                Next

            End With
        End If

        If Not mvareInstance Is Nothing Then
            With mvareInstance

                ' Grab the root element for this class
                oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Instance", .ClsNamespace))
                ' Load up the attributes collection
                For Each oAttribute In .xmlNode.Attributes
                    oNode.Attributes.SetNamedItem(oAttribute.Clone)
                Next

                ' Load up the child elements
                For Each cNode In .xmlNode.ChildNodes
                    oNode.AppendChild(mvarXMLDOM.ImportNode(cNode.CloneNode(True), True))
                Next

            End With
        End If

        If Not mvareRunMode Is Nothing Then
            With mvareRunMode

                ' Grab the root element for this class
                oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:RunMode", .ClsNamespace))
                ' Load up the attributes collection
                For Each oAttribute In .xmlNode.Attributes
                    oNode.Attributes.SetNamedItem(oAttribute.Clone)
                Next

                ' Load up the child elements
                For Each cNode In .xmlNode.ChildNodes
                    oNode.AppendChild(mvarXMLDOM.ImportNode(cNode.CloneNode(True), True))
                Next

            End With
        End If

        If Not mvareErrorStatus Is Nothing Then
            With mvareErrorStatus

                ' Grab the root element for this class
                oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorStatus", .ClsNamespace))
                ' Load up the attributes collection
                For Each oAttribute In .xmlNode.Attributes
                    oNode.Attributes.SetNamedItem(oAttribute.Clone)
                Next

                ' Load up the child elements
                For Each cNode In .xmlNode.ChildNodes
                    oNode.AppendChild(mvarXMLDOM.ImportNode(cNode.CloneNode(True), True))
                Next

            End With
        End If

        If Not mvareErrorMessage Is Nothing Then
            With mvareErrorMessage

                ' Grab the root element for this class
                oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorMessage", .ClsNamespace))
                ' Load up the attributes collection
                For Each oAttribute In .xmlNode.Attributes
                    oNode.Attributes.SetNamedItem(oAttribute.Clone)
                Next

                ' Load up the child elements
                For Each cNode In .xmlNode.ChildNodes
                    oNode.AppendChild(mvarXMLDOM.ImportNode(cNode.CloneNode(True), True))
                Next

            End With
        End If

        ' Query is the last element appended, so it always follows any of the other six that are
        ' present.
        If Not mvareQuery Is Nothing Then
            With mvareQuery

                ' Grab the root element for this class
                oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Query", .ClsNamespace))
                ' Load up the attributes collection
                For Each oAttribute In .xmlNode.Attributes
                    oNode.Attributes.SetNamedItem(oAttribute.Clone)
                Next

                ' Load up the child elements
                For Each cNode In .xmlNode.ChildNodes
                    oNode.AppendChild(mvarXMLDOM.ImportNode(cNode.CloneNode(True), True))
                Next

            End With
        End If

        cNode = Nothing
        oAttribute = Nothing
    End Sub
    ''' <summary>
    ''' Syncs the wrapper fields with the loaded document: for each known child name, the first
    ''' matching element is loaded into an existing or new wrapper, and a missing element clears
    ''' that field to Nothing.
    ''' </summary>
    Private Sub LoadNodes()
        Dim oNode As XmlNode
        Dim oNodeList As XmlNodeList
        Dim oElement As XmlElement
        ' From here on, the loaded root is the element that attribute properties and GenerateXML
        ' work on.
        mvarXMLElement = mvarXMLDOM.DocumentElement

        With mvarXMLElement

            ' Grab each child element
            oNode = .SelectSingleNode("EMR:DocumentTypes", NSManager)
            If Not oNode Is Nothing Then
                ' Instantiate the new object
                If mvareDocumentTypes Is Nothing Then
                    mvareDocumentTypes = New xEMRDocumentTypes
                End If

                ' An existing wrapper is reused rather than replaced, so references handed out
                ' earlier by eDocumentTypes now see the newly loaded content.
                mvareDocumentTypes.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                ' Clearing the field means the next GenerateXML leaves this element out instead of
                ' writing back stale content.
                mvareDocumentTypes = Nothing
            End If
            oNode = .SelectSingleNode("EMR:DocumentTypesNamespace", NSManager)
            If Not oNode Is Nothing Then
                ' Instantiate the new object
                If mvareDocumentTypesNamespace Is Nothing Then
                    mvareDocumentTypesNamespace = New xEMRDocumentTypesNamespace
                End If

                mvareDocumentTypesNamespace.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareDocumentTypesNamespace = Nothing
            End If
            oNode = .SelectSingleNode("EMR:Instance", NSManager)
            If Not oNode Is Nothing Then
                ' Instantiate the new object
                If mvareInstance Is Nothing Then
                    mvareInstance = New xEMRInstance
                End If

                mvareInstance.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareInstance = Nothing
            End If
            oNode = .SelectSingleNode("EMR:RunMode", NSManager)
            If Not oNode Is Nothing Then
                ' Instantiate the new object
                If mvareRunMode Is Nothing Then
                    mvareRunMode = New xEMRRunMode
                End If

                mvareRunMode.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareRunMode = Nothing
            End If
            oNode = .SelectSingleNode("EMR:ErrorStatus", NSManager)
            If Not oNode Is Nothing Then
                ' Instantiate the new object
                If mvareErrorStatus Is Nothing Then
                    mvareErrorStatus = New xEMRErrorStatus
                End If

                mvareErrorStatus.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareErrorStatus = Nothing
            End If
            oNode = .SelectSingleNode("EMR:ErrorMessage", NSManager)
            If Not oNode Is Nothing Then
                ' Instantiate the new object
                If mvareErrorMessage Is Nothing Then
                    mvareErrorMessage = New xEMRErrorMessage
                End If

                mvareErrorMessage.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareErrorMessage = Nothing
            End If
            oNode = .SelectSingleNode("EMR:Query", NSManager)
            If Not oNode Is Nothing Then
                ' Instantiate the new object
                If mvareQuery Is Nothing Then
                    mvareQuery = New xEMRQuery
                End If

                mvareQuery.LoadXMLNode(oNode)
                oNode = Nothing
            Else
                mvareQuery = Nothing
            End If
        End With
        oElement = Nothing
        oNodeList = Nothing
        oNode = Nothing
    End Sub
    ''' <summary>
    ''' Namespace the root is created in, and the namespace other classes can read when they build
    ''' an element for this one.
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
    ''' Attribute properties read and write straight on the root element; GetAttribute returns an
    ''' empty string for an absent attribute, so an unset ID reads back as "".
    ''' </summary>
    Public Property aID() As Object
        Get
            InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("ID", CStr(value))
        End Set
    End Property
    Public Property aClass() As Object
        Get
            InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Class", CStr(value))
        End Set
    End Property
    Public Property aAlias() As Object
        Get
            InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Alias", CStr(value))
        End Set
    End Property
    Public Property aKey() As Object
        Get
            InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Key", CStr(value))
        End Set
    End Property
    ''' <summary>
    ''' Only KeyCase checks its value; the other attribute setters store whatever string CStr
    ''' produces.
    ''' </summary>
    Public Property aKeyCase() As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(value As Object)
            InitElement()
            ' For example, "Upper" matches a case and passes silently, while "upper" falls to Case
            ' Else, because the comparison is case-sensitive under the default Option Compare
            ' Binary.
            Select Case value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    ' The error is raised only when mvarSTValidations is True; otherwise an
                    ' unlisted value still reaches SetAttribute below.
                    If mvarSTValidations Then _
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGetDocumentTypes.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select

            ' Reached for listed values, and also for unlisted ones when validation is off.
            mvarXMLElement.SetAttribute("KeyCase", CStr(value))
        End Set
    End Property
    Public Property aType() As Object
        Get
            InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Type", CStr(value))
        End Set
    End Property
    Public Property aSubtype() As Object
        Get
            InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", CStr(value))
        End Set
    End Property
    Public Property ahref() As Object
        Get
            InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("href", CStr(value))
        End Set
    End Property
    ''' <summary>
    ''' The getter creates an empty wrapper on first access, and from then on the field is not
    ''' Nothing, so the next xmlNode read emits an EMR:DocumentTypes element even if nothing was set
    ''' on it.
    ''' </summary>
    Public Property eDocumentTypes() As xEMRDocumentTypes
        Get
            InitElement()
            If mvareDocumentTypes Is Nothing Then
                mvareDocumentTypes = New xEMRDocumentTypes
            End If
            eDocumentTypes = mvareDocumentTypes
        End Get
        Set(value As xEMRDocumentTypes)
            InitElement()
            ' Only the field changes here; the XML picks up the new wrapper (or drops the element
            ' when set to Nothing) on the next xmlNode read.
            mvareDocumentTypes = value
        End Set
    End Property
    Public Property eDocumentTypesNamespace() As xEMRDocumentTypesNamespace
        Get
            InitElement()
            If mvareDocumentTypesNamespace Is Nothing Then
                mvareDocumentTypesNamespace = New xEMRDocumentTypesNamespace
            End If
            eDocumentTypesNamespace = mvareDocumentTypesNamespace
        End Get
        Set(value As xEMRDocumentTypesNamespace)
            InitElement()
            mvareDocumentTypesNamespace = value
        End Set
    End Property
    ''' <summary>
    ''' The lazy-create getter and field-only setter follow the same pattern as eDocumentTypes, so
    ''' merely reading eInstance is enough to add an Instance element to the output.
    ''' </summary>
    Public Property eInstance() As xEMRInstance
        Get
            InitElement()
            If mvareInstance Is Nothing Then
                mvareInstance = New xEMRInstance
            End If
            eInstance = mvareInstance
        End Get
        Set(value As xEMRInstance)
            InitElement()
            mvareInstance = value
        End Set
    End Property
    Public Property eRunMode() As xEMRRunMode
        Get
            InitElement()
            If mvareRunMode Is Nothing Then
                mvareRunMode = New xEMRRunMode
            End If
            eRunMode = mvareRunMode
        End Get
        Set(value As xEMRRunMode)
            InitElement()
            mvareRunMode = value
        End Set
    End Property
    ''' <summary>
    ''' Reading eErrorStatus to check for an error also creates the element, which will then appear
    ''' in the generated XML.
    ''' </summary>
    Public Property eErrorStatus() As xEMRErrorStatus
        Get
            InitElement()
            If mvareErrorStatus Is Nothing Then
                mvareErrorStatus = New xEMRErrorStatus
            End If
            eErrorStatus = mvareErrorStatus
        End Get
        Set(value As xEMRErrorStatus)
            InitElement()
            mvareErrorStatus = value
        End Set
    End Property
    Public Property eErrorMessage() As xEMRErrorMessage
        Get
            InitElement()
            If mvareErrorMessage Is Nothing Then
                mvareErrorMessage = New xEMRErrorMessage
            End If
            eErrorMessage = mvareErrorMessage
        End Get
        Set(value As xEMRErrorMessage)
            InitElement()
            mvareErrorMessage = value
        End Set
    End Property
    ''' <summary>
    ''' Last of the element properties; like the others, assigning Nothing here removes the Query
    ''' element from the next rebuild.
    ''' </summary>
    Public Property eQuery() As xEMRQuery
        Get
            InitElement()
            If mvareQuery Is Nothing Then
                mvareQuery = New xEMRQuery
            End If
            eQuery = mvareQuery
        End Get
        Set(value As xEMRQuery)
            InitElement()
            mvareQuery = value
        End Set
    End Property
End Class
