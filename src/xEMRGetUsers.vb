' Wraps one GetUsers XML element held in a private XmlDocument, exposing its attributes as
' properties and up to seven optional child objects as typed element properties. LoadXMLNode
' imports an external node into the document, and LoadNodes then rebuilds the child objects from
' the loaded children. Reading xmlNode goes the other way: GenerateXML discards the element's
' children and rewrites them from whichever child objects are set. Between those calls the child
' objects, not the element's children, hold the element content. InitElement must run before any
' attribute or element access, so each attribute and element property calls it to create the root
' element on first use.
Option Strict Off
Option Explicit On

Imports System.Xml

Public Class xEMRGetUsers
    Private mvarNamespacePrefix As String 'local copy
    Private mvarNamespace As String
    ''' <summary>
    ''' Namespace URI given to the root element by InitElement and returned by ClsNamespace; the
    ''' constructor sets it.
    ''' </summary>
    Private mvarClsNamespace As String
    ''' <summary>
    ''' Local name of the root element; the constructor sets it to "GetUsers".
    ''' </summary>
    Private mvarClsSchemaName As String

    ''' <summary>
    ''' Root element of mvarXMLDOM; stays Nothing until InitElement creates it or LoadNodes points
    ''' it at a loaded document element.
    ''' </summary>
    Private mvarXMLElement As XmlElement
    Private mvarXMLDOM As XmlDocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer

    ''' <summary>
    ''' Child objects, one per possible child element; a field left as Nothing means GenerateXML
    ''' writes no element of that name.
    ''' </summary>
    Private mvareUsers As xEMRUsers
    Private mvareUsersNamespace As xEMRUsersNamespace
    Private mvareInstance As xEMRInstance
    Private mvareRunMode As xEMRRunMode
    Private mvareErrorStatus As xEMRErrorStatus
    Private mvareErrorMessage As xEMRErrorMessage
    Private mvareQuery As xEMRQuery

#Region "Child Class Helpers"

    Public ReadOnly Property ClsNamespace() As String
        Get
            'used when retrieving class or class namespace
            ClsNamespace = mvarClsNamespace

        End Get
    End Property

    Public ReadOnly Property NamespacePrefix() As String
        Get
            'used when retrieving class namespace prefix
            NamespacePrefix = mvarNamespacePrefix

        End Get
    End Property

    ''' <summary>
    ''' Runs only while mvarXMLElement is Nothing, so repeated calls from every property create the
    ''' root once and then do nothing.
    ''' </summary>
    Private Sub InitElement()
        'used to initialize the private node (XmlElement)
        If mvarXMLElement Is Nothing Then
            Dim oNewNode As XmlNode
            '+++ VB/Rules - note that both the prefix and the uri are required
            '+++ on all elements (if defined)
            If mvarNamespacePrefix = "" Then
                oNewNode = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                oNewNode = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLElement = oNewNode
            ' The new element becomes the document element, which is where LoadXMLNode later looks
            ' to remove it.
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub


    ''' <summary>
    ''' Returns the live root element rather than a copy, after GenerateXML has rebuilt its
    ''' children, so each read throws away any child nodes edited directly on the element.
    ''' </summary>
    Public ReadOnly Property xmlNode() As XmlElement
        Get
            ' Return node
            GenerateXML()
            xmlNode = mvarXMLElement

        End Get
    End Property

    ''' <summary>
    ''' Returns False if any step throws, and True otherwise; after a failure the document may
    ''' already have lost its previous root.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Try
            With mvarXMLDOM
                ' Clean up current nodes before load
                If Not (.DocumentElement Is Nothing) Then
                    .RemoveChild(.DocumentElement)
                End If
                ' If objXMLNode is Nothing the document is left without a root, and LoadNodes has
                ' no element to query; its exception is caught and the result is False.
                If Not (objXMLNode Is Nothing) Then
                    ' ImportNode with deep set to True copies the whole subtree into this
                    ' document, so the caller's node is neither moved nor shared.
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If
                ' Child objects whose elements are absent from the loaded XML are dropped, so they
                ' do not appear in the next generated output.
                LoadNodes()
            End With
        Catch ex As Exception
            LoadXMLNode = False
            Exit Function
        End Try
        LoadXMLNode = True

    End Function

    ''' <summary>
    ''' Only sets the DOM and naming fields; the root element itself is not created until a property
    ''' first needs it.
    ''' </summary>
    Public Sub New()
        'used when initializing a class, retrieving the namespace, or namespace prefix
        InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "GetUsers"

    End Sub

    Private Sub InitDOM()
        'used to initialize the private DOM
        mvarXMLDOM = New XmlDocument
    End Sub

    ''' <summary>
    ''' Removes every child element of the root and appends fresh ones from the child objects in a
    ''' fixed order: Users, UsersNamespace, Instance, RunMode, ErrorStatus, ErrorMessage, Query.
    ''' Attributes on the root are untouched, so values set through aID, aKeyCase and the rest
    ''' survive regeneration.
    ''' </summary>
    Private Sub GenerateXML()
        InitElement()
        Dim oNode As XmlNode
        Dim oCloneNode As XmlNode
        Dim oAttr As XmlAttribute
        Dim oNodeList As XmlNodeList = mvarXMLElement.SelectNodes("./*")
        For Each oNode In oNodeList
            mvarXMLElement.RemoveChild(oNode)
        Next oNode
        oNodeList = Nothing

        If Not mvareUsers Is Nothing Then
            ' The child element is named with a fixed "EMR:" prefix and takes its namespace URI
            ' from the child object's ClsNamespace, while its content comes from reading the
            ' child's xmlNode.
            oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Users", mvareUsers.ClsNamespace))
            For Each oAttr In mvareUsers.xmlNode.Attributes
                ' SetNamedItem replaces any attribute of the same name, and Clone gives the new
                ' element its own copy rather than moving the child's attribute.
                oNode.Attributes.SetNamedItem(oAttr.Clone)

            Next oAttr
            For Each oCloneNode In mvareUsers.xmlNode.ChildNodes
                ' Deep copies are imported, so later changes to the child object appear in this
                ' element only on the next GenerateXML.
                oNode.AppendChild(mvarXMLDOM.ImportNode(oCloneNode.CloneNode(True), True))
            Next oCloneNode
            oNode = Nothing
        End If
        If Not mvareUsersNamespace Is Nothing Then
            oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:UsersNamespace", mvareUsersNamespace.ClsNamespace))
            For Each oAttr In mvareUsersNamespace.xmlNode.Attributes
                oNode.Attributes.SetNamedItem(oAttr.Clone)

            Next oAttr
            For Each oCloneNode In mvareUsersNamespace.xmlNode.ChildNodes
                oNode.AppendChild(mvarXMLDOM.ImportNode(oCloneNode.CloneNode(True), True))
            Next oCloneNode
            oNode = Nothing
        End If
        If Not mvareInstance Is Nothing Then
            oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
            For Each oAttr In mvareInstance.xmlNode.Attributes
                oNode.Attributes.SetNamedItem(oAttr.Clone)

            Next oAttr
            For Each oCloneNode In mvareInstance.xmlNode.ChildNodes
                oNode.AppendChild(mvarXMLDOM.ImportNode(oCloneNode.CloneNode(True), True))
            Next oCloneNode
            oNode = Nothing
        End If
        If Not mvareRunMode Is Nothing Then
            oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
            For Each oAttr In mvareRunMode.xmlNode.Attributes
                oNode.Attributes.SetNamedItem(oAttr.Clone)

            Next oAttr
            For Each oCloneNode In mvareRunMode.xmlNode.ChildNodes
                oNode.AppendChild(mvarXMLDOM.ImportNode(oCloneNode.CloneNode(True), True))
            Next oCloneNode
            oNode = Nothing
        End If
        If Not mvareErrorStatus Is Nothing Then
            oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
            For Each oAttr In mvareErrorStatus.xmlNode.Attributes
                oNode.Attributes.SetNamedItem(oAttr.Clone)

            Next oAttr
            For Each oCloneNode In mvareErrorStatus.xmlNode.ChildNodes
                oNode.AppendChild(mvarXMLDOM.ImportNode(oCloneNode.CloneNode(True), True))
            Next oCloneNode
            oNode = Nothing
        End If
        If Not mvareErrorMessage Is Nothing Then
            oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
            For Each oAttr In mvareErrorMessage.xmlNode.Attributes
                oNode.Attributes.SetNamedItem(oAttr.Clone)

            Next oAttr
            For Each oCloneNode In mvareErrorMessage.xmlNode.ChildNodes
                oNode.AppendChild(mvarXMLDOM.ImportNode(oCloneNode.CloneNode(True), True))
            Next oCloneNode
            oNode = Nothing
        End If
        If Not mvareQuery Is Nothing Then
            oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Query", mvareQuery.ClsNamespace))
            For Each oAttr In mvareQuery.xmlNode.Attributes
                oNode.Attributes.SetNamedItem(oAttr.Clone)

            Next oAttr
            For Each oCloneNode In mvareQuery.xmlNode.ChildNodes
                oNode.AppendChild(mvarXMLDOM.ImportNode(oCloneNode.CloneNode(True), True))
            Next oCloneNode
            oNode = Nothing
        End If

        oCloneNode = Nothing
        oAttr = Nothing

    End Sub

    ''' <summary>
    ''' Points mvarXMLElement at the loaded root, then for each of the seven names either loads the
    ''' matching child object or clears it. For example, a loaded element containing only EMR:Query
    ''' leaves six fields Nothing and mvareQuery loaded, so the next xmlNode emits only EMR:Query.
    ''' </summary>
    Private Sub LoadNodes()


        Dim targetNode As XmlNode
        Dim nodelist As XmlNodeList
        mvarXMLElement = mvarXMLDOM.DocumentElement

        With mvarXMLElement

            ' The relative name selects only direct children of the root, and SelectSingleNode
            ' returns the first match, so a second element of the same name is ignored; the prefix
            ' is resolved through NSManager.
            targetNode = .SelectSingleNode("" & "EMR:Users", NSManager)
            If Not targetNode Is Nothing Then
                ' An existing child object is reused and reloaded rather than replaced, so callers
                ' holding a reference from eUsers keep seeing current data.
                If mvareUsers Is Nothing Then
                    mvareUsers = New xEMRUsers
                End If
                mvareUsers.LoadXMLNode(targetNode)
                targetNode = Nothing
            Else
                mvareUsers = Nothing
            End If

            ' Same load-or-clear pattern as Users; the remaining five names below follow it too.
            targetNode = .SelectSingleNode("" & "EMR:UsersNamespace", NSManager)
            If Not targetNode Is Nothing Then
                If mvareUsersNamespace Is Nothing Then
                    mvareUsersNamespace = New xEMRUsersNamespace
                End If
                mvareUsersNamespace.LoadXMLNode(targetNode)
                targetNode = Nothing
            Else
                mvareUsersNamespace = Nothing
            End If

            targetNode = .SelectSingleNode("" & "EMR:Instance", NSManager)
            If Not targetNode Is Nothing Then
                If mvareInstance Is Nothing Then
                    mvareInstance = New xEMRInstance
                End If
                mvareInstance.LoadXMLNode(targetNode)
                targetNode = Nothing
            Else
                mvareInstance = Nothing
            End If

            targetNode = .SelectSingleNode("" & "EMR:RunMode", NSManager)
            If Not targetNode Is Nothing Then
                If mvareRunMode Is Nothing Then
                    mvareRunMode = New xEMRRunMode
                End If
                mvareRunMode.LoadXMLNode(targetNode)
                targetNode = Nothing
            Else
                mvareRunMode = Nothing
            End If

            targetNode = .SelectSingleNode("" & "EMR:ErrorStatus", NSManager)
            If Not targetNode Is Nothing Then
                If mvareErrorStatus Is Nothing Then
                    mvareErrorStatus = New xEMRErrorStatus
                End If
                mvareErrorStatus.LoadXMLNode(targetNode)
                targetNode = Nothing
            Else
                mvareErrorStatus = Nothing
            End If

            targetNode = .SelectSingleNode("" & "EMR:ErrorMessage", NSManager)
            If Not targetNode Is Nothing Then
                If mvareErrorMessage Is Nothing Then
                    mvareErrorMessage = New xEMRErrorMessage
                End If
                mvareErrorMessage.LoadXMLNode(targetNode)
                targetNode = Nothing
            Else
                mvareErrorMessage = Nothing
            End If

            targetNode = .SelectSingleNode("" & "EMR:Query", NSManager)
            If Not targetNode Is Nothing Then
                If mvareQuery Is Nothing Then
                    mvareQuery = New xEMRQuery
                End If
                mvareQuery.LoadXMLNode(targetNode)
                targetNode = Nothing
            Else
                mvareQuery = Nothing
            End If

        End With

        nodelist = Nothing
        targetNode = Nothing

    End Sub

#End Region

#Region "ID/IDRef Handled Attributes"

    ''' Define elements based on element tag names defined in the schema that
    ''' are flagged with attributes of type "ID" and "IDREF" or IDREFS
#End Region

    ''' <summary>
    ''' Attributes live directly on the root element, unlike child elements, so they need no
    ''' regeneration; GetAttribute yields an empty string when the attribute is absent.
    ''' </summary>
    Public Property aID() As Object
        Get
            InitElement()
            aID = mvarXMLElement.GetAttribute("ID")

        End Get
        Set(ByVal Value As Object)
            InitElement()
            ' Value is an Object passed where a String is expected; with Option Strict Off it is
            ' converted at run time.
            mvarXMLElement.SetAttribute("ID", Value)

        End Set
    End Property


    ''' <summary>
    ''' Same direct get and set on the root element as aID, for the "Class" attribute.
    ''' </summary>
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

    ''' <summary>
    ''' Same direct get and set as aID, for the "Alias" attribute.
    ''' </summary>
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

    ''' <summary>
    ''' Same direct get and set as aID, for the "Key" attribute.
    ''' </summary>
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

            ' Only "Title", "Lower", "Upper" and "Mixed" pass silently. Any other value raises an
            ' error only when mvarSTValidations is true; otherwise it falls through and is stored
            ' unchanged.
            Select Case Value
                Case "Title", "Lower", "Upper", "Mixed"

                Case Else
                    If mvarSTValidations Then
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGetUsers.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)

                    End If
            End Select

            ' Reached for each accepted value, and for a rejected value whenever validation is
            ' off.
            mvarXMLElement.SetAttribute("KeyCase", Value)

        End Set
    End Property

    ''' <summary>
    ''' Same direct get and set as aID, for the "Type" attribute.
    ''' </summary>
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

    ''' <summary>
    ''' Same direct get and set as aID, for the "Subtype" attribute.
    ''' </summary>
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

    ''' <summary>
    ''' Same direct get and set as aID, for the lowercase "href" attribute.
    ''' </summary>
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


#Region "Element Handlers"

    ''' Define elements based on element tag names defined in the schema

#End Region

    ''' <summary>
    ''' The getter never returns Nothing: it creates an empty child on first read, and that alone
    ''' makes GenerateXML emit an EMR:Users element. Setting Nothing removes the element from the
    ''' next output.
    ''' </summary>
    Public Property eUsers() As xEMRUsers
        Get
            InitElement()
            If mvareUsers Is Nothing Then
                mvareUsers = New xEMRUsers
            End If
            eUsers = mvareUsers

        End Get
        Set(ByVal Value As xEMRUsers)
            InitElement()
            mvareUsers = Value
        End Set
    End Property

    ''' <summary>
    ''' Same lazy creation as eUsers: reading creates an empty child that will be emitted, and
    ''' assigning Nothing drops the element.
    ''' </summary>
    Public Property eUsersNamespace() As xEMRUsersNamespace
        Get
            InitElement()
            If mvareUsersNamespace Is Nothing Then
                mvareUsersNamespace = New xEMRUsersNamespace
            End If
            eUsersNamespace = mvareUsersNamespace

        End Get
        Set(ByVal Value As xEMRUsersNamespace)
            InitElement()
            mvareUsersNamespace = Value
        End Set
    End Property

    ''' <summary>
    ''' Same lazy creation as eUsers; the assigned object is stored by reference, so later edits to
    ''' it show up at the next xmlNode read.
    ''' </summary>
    Public Property eInstance() As xEMRInstance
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

    ''' <summary>
    ''' Same lazy creation as eUsers; assigning Nothing stops the EMR:RunMode element from being
    ''' written.
    ''' </summary>
    Public Property eRunMode() As xEMRRunMode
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
    ''' Same lazy creation as eUsers; reading it alone is enough to add an EMR:ErrorStatus element
    ''' to the output.
    ''' </summary>
    Public Property eErrorStatus() As xEMRErrorStatus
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
    ''' Same lazy creation as eUsers; assigning Nothing drops EMR:ErrorMessage from the next output.
    ''' </summary>
    Public Property eErrorMessage() As xEMRErrorMessage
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

    ''' <summary>
    ''' Same lazy creation as eUsers; EMR:Query is written last among the children because
    ''' GenerateXML handles it last.
    ''' </summary>
    Public Property eQuery() As xEMRQuery
        Get
            InitElement()
            If mvareQuery Is Nothing Then
                mvareQuery = New xEMRQuery
            End If
            eQuery = mvareQuery

        End Get
        Set(ByVal Value As xEMRQuery)
            InitElement()
            mvareQuery = Value
        End Set
    End Property

End Class
