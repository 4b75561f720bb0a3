' Wraps one GetTemplate XML element held in a private XmlDocument, mapping it to twelve optional
' child wrapper objects and eight attributes stored directly on the element. Data comes in through
' LoadXMLNode, which imports a node and has LoadNodes hand each recognised child element to a
' wrapper object. Data goes out through xmlNode, which rebuilds the child elements from those
' wrappers on every read. Attribute properties act on the root element at once, while element
' properties only swap wrapper objects, so wrapper changes reach the XML only at the next xmlNode
' read. InitElement creates the root element lazily on first use.
Option Strict Off
Option Explicit On

Imports System.Xml

Public Class xEMRGetTemplate
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    ''' <summary>
    ''' Root element of the document. It stays Nothing until InitElement runs, and after a load it
    ''' points to whatever element was imported, whatever that element's name is.
    ''' </summary>
    Private mvarXMLElement As XmlElement
    ''' <summary>
    ''' Owns every node this class builds. It is created once in the constructor and reused, so
    ''' loads and regenerations replace its content rather than the document itself.
    ''' </summary>
    Private mvarXMLDOM As XmlDocument
    Private mvarIsEmpty As Boolean
    Dim iStatus As Integer
    ''' <summary>
    ''' One wrapper per optional child element. Nothing means the child is left out of the generated
    ''' XML, and LoadNodes either reloads or clears each one.
    ''' </summary>
    Private mvareName As xEMRName
    Private mvareProcedure As xEMRProcedure
    Private mvareTemplate As xEMRTemplate
    Private mvareInstance As xEMRInstance
    Private mvareCreatedDate As xEMRCreatedDate
    Private mvareCreatedBy As xEMRCreatedBy
    Private mvareUpdatedDate As xEMRUpdatedDate
    Private mvareUpdatedBy As xEMRUpdatedBy
    Private mvareRunMode As xEMRRunMode
    Private mvareErrorStatus As xEMRErrorStatus
    Private mvareErrorMessage As xEMRErrorMessage
    Private mvareQuery As xEMRQuery
    ''' <summary>
    ''' Namespace the root element is created in; it is fixed by the constructor and has no setter.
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
    ''' Builds the root element only once, so every property can call it freely. With the default
    ''' prefix the qualified name is "EMR:GetTemplate", and with an empty prefix it is just
    ''' "GetTemplate", both in the class namespace.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            ' The element joins the document as its root, so the removal in LoadXMLNode and the
            ' DocumentElement read in LoadNodes both find it.
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub
    ''' <summary>
    ''' Every read rebuilds the child elements first, so the result reflects the current wrappers.
    ''' The caller gets the live root rather than a copy, and each later read rebuilds its children
    ''' again.
    ''' </summary>
    Public ReadOnly Property xmlNode() As XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property
    ''' <summary>
    ''' Replaces the document content with a deep copy of the given node, then re-reads the wrappers
    ''' from it. Returns True on success and False if any step throws, and no exception is passed
    ''' on.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean

        Try
            With mvarXMLDOM
                ' An XmlDocument holds a single root element, so the old one has to be removed
                ' before the import can be appended.
                If Not .DocumentElement Is Nothing Then
                    .RemoveChild(.DocumentElement)
                End If

                ' With Nothing the document is left without a root. LoadNodes then has no element
                ' to search, so the call ends in the Catch and returns False.
                If Not objXMLNode Is Nothing Then
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If

                ' Must come after the import, because LoadNodes takes its root element from the
                ' document just filled.
                LoadNodes()
            End With

            LoadXMLNode = True

        Catch ex As Exception
            ' Any failure lands here, including one inside a wrapper's own LoadXMLNode. By then
            ' the document may already have lost its old root.
            LoadXMLNode = False

        End Try
    End Function

    ''' <summary>
    ''' The DOM exists from construction on, but the root element is not built until a property,
    ''' xmlNode or a load needs it.
    ''' </summary>
    Public Sub New()

        Call InitDOM()

        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "GetTemplate"

    End Sub
    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument
    End Sub
    ''' <summary>
    ''' Rebuilds the root's child elements from the wrapper fields in a fixed order: Name,
    ''' Procedure, Template, Instance, CreatedDate, CreatedBy, UpdatedDate, UpdatedBy, RunMode,
    ''' ErrorStatus, ErrorMessage, Query. For example, with only eName and eQuery set, the root ends
    ''' up with exactly an EMR:Name child followed by an EMR:Query child.
    ''' </summary>
    Private Sub GenerateXML()

        Dim objnodes As XmlNodeList
        Dim objnode As XmlNode
        Dim objcode As XmlNode
        Dim objattr As XmlAttribute

        'Generate no content nodes: The requested nodes will follow.
        Call InitElement()

        objnodes = mvarXMLElement.SelectNodes("./*")
        For Each objnode In objnodes
            mvarXMLElement.RemoveChild(objnode)
        Next
        objnodes = Nothing
        '-----------------------------------
        If Not mvareName Is Nothing Then
            ' The child is created under a fixed "EMR" prefix in the wrapper's own namespace and
            ' filled from the wrapper's xmlNode. The wrapper's element itself is never moved into
            ' this document.
            objnode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Name", mvareName.ClsNamespace))

            ' Copies each attribute of the wrapper's element onto the new child element.
            For Each objattr In mvareName.xmlNode.Attributes
                objnode.Attributes.SetNamedItem(objattr.Clone)
            Next

            ' The wrapper's children are deep-cloned and then imported, so the wrapper keeps its
            ' own nodes and this document gets independent copies.
            For Each objcode In mvareName.xmlNode.ChildNodes
                Call objnode.AppendChild(mvarXMLDOM.ImportNode(objcode.CloneNode(True), True))
            Next
            objnode = Nothing
        End If
        '-----------------------------------
        If Not mvareProcedure Is Nothing Then
            objnode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Procedure", mvareProcedure.ClsNamespace))

            For Each objattr In mvareProcedure.xmlNode.Attributes
                objnode.Attributes.SetNamedItem(objattr.Clone)
            Next

            For Each objcode In mvareProcedure.xmlNode.ChildNodes
                Call objnode.AppendChild(mvarXMLDOM.ImportNode(objcode.CloneNode(True), True))
            Next
            objnode = Nothing
        End If
        '-----------------------------------
        If Not mvareTemplate Is Nothing Then
            objnode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Template", mvareTemplate.ClsNamespace))

            For Each objattr In mvareTemplate.xmlNode.Attributes
                objnode.Attributes.SetNamedItem(objattr.Clone)
            Next

            For Each objcode In mvareTemplate.xmlNode.ChildNodes
                Call objnode.AppendChild(mvarXMLDOM.ImportNode(objcode.CloneNode(True), True))
            Next
            objnode = Nothing
        End If
        '-----------------------------------
        If Not mvareInstance Is Nothing Then
            objnode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))

            For Each objattr In mvareInstance.xmlNode.Attributes
                objnode.Attributes.SetNamedItem(objattr.Clone)
            Next

            For Each objcode In mvareInstance.xmlNode.ChildNodes
                Call objnode.AppendChild(mvarXMLDOM.ImportNode(objcode.CloneNode(True), True))
            Next
            objnode = Nothing
        End If
        '-----------------------------------
        If Not mvareCreatedDate Is Nothing Then
            objnode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:CreatedDate", mvareCreatedDate.ClsNamespace))

            For Each objattr In mvareCreatedDate.xmlNode.Attributes
                objnode.Attributes.SetNamedItem(objattr.Clone)
            Next

            For Each objcode In mvareCreatedDate.xmlNode.ChildNodes
                Call objnode.AppendChild(mvarXMLDOM.ImportNode(objcode.CloneNode(True), True))
            Next
            objnode = Nothing
        End If
        '-----------------------------------
        If Not mvareCreatedBy Is Nothing Then
            objnode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:CreatedBy", mvareCreatedBy.ClsNamespace))

            For Each objattr In mvareCreatedBy.xmlNode.Attributes
                objnode.Attributes.SetNamedItem(objattr.Clone)
            Next

            For Each objcode In mvareCreatedBy.xmlNode.ChildNodes
                Call objnode.AppendChild(mvarXMLDOM.ImportNode(objcode.CloneNode(True), True))
            Next
            objnode = Nothing
        End If
        '-----------------------------------
        If Not mvareUpdatedDate Is Nothing Then
            objnode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:UpdatedDate", mvareUpdatedDate.ClsNamespace))

            For Each objattr In mvareUpdatedDate.xmlNode.Attributes
                objnode.Attributes.SetNamedItem(objattr.Clone)
            Next

            For Each objcode In mvareUpdatedDate.xmlNode.ChildNodes
                Call objnode.AppendChild(mvarXMLDOM.ImportNode(objcode.CloneNode(True), True))
            Next
            objnode = Nothing
        End If
        '-----------------------------------
        If Not mvareUpdatedBy Is Nothing Then
            objnode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:UpdatedBy", mvareUpdatedBy.ClsNamespace))

            For Each objattr In mvareUpdatedBy.xmlNode.Attributes
                objnode.Attributes.SetNamedItem(objattr.Clone)
            Next

            For Each objcode In mvareUpdatedBy.xmlNode.ChildNodes
                Call objnode.AppendChild(mvarXMLDOM.ImportNode(objcode.CloneNode(True), True))
            Next
            objnode = Nothing
        End If
        '-----------------------------------
        If Not mvareRunMode Is Nothing Then
            objnode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))

            For Each objattr In mvareRunMode.xmlNode.Attributes
                objnode.Attributes.SetNamedItem(objattr.Clone)
            Next

            For Each objcode In mvareRunMode.xmlNode.ChildNodes
                Call objnode.AppendChild(mvarXMLDOM.ImportNode(objcode.CloneNode(True), True))
            Next
            objnode = Nothing
        End If
        '-----------------------------------
        If Not mvareErrorStatus Is Nothing Then
            objnode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))

            For Each objattr In mvareErrorStatus.xmlNode.Attributes
                objnode.Attributes.SetNamedItem(objattr.Clone)
            Next

            For Each objcode In mvareErrorStatus.xmlNode.ChildNodes
                Call objnode.AppendChild(mvarXMLDOM.ImportNode(objcode.CloneNode(True), True))
            Next
            objnode = Nothing
        End If
        '-----------------------------------
        If Not mvareErrorMessage Is Nothing Then
            objnode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))

            For Each objattr In mvareErrorMessage.xmlNode.Attributes
                objnode.Attributes.SetNamedItem(objattr.Clone)
            Next

            For Each objcode In mvareErrorMessage.xmlNode.ChildNodes
                Call objnode.AppendChild(mvarXMLDOM.ImportNode(objcode.CloneNode(True), True))
            Next
            objnode = Nothing
        End If
        '-----------------------------------
        If Not mvareQuery Is Nothing Then
            ' Query comes last. Each block appends, so moving a block changes the element order in
            ' the output.
            objnode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Query", mvareQuery.ClsNamespace))

            For Each objattr In mvareQuery.xmlNode.Attributes
                objnode.Attributes.SetNamedItem(objattr.Clone)
            Next

            For Each objcode In mvareQuery.xmlNode.ChildNodes
                Call objnode.AppendChild(mvarXMLDOM.ImportNode(objcode.CloneNode(True), True))
            Next
            objnode = Nothing
        End If
        '-----------------------------------
        objcode = Nothing
        objattr = Nothing
    End Sub
    ''' <summary>
    ''' A child found in the loaded XML is loaded into the existing child object if one is held. A
    ''' child absent from the XML drops whatever object was held before, so earlier values do not
    ''' survive a reload. Only the first matching element of each name is read.
    ''' </summary>
    Private Sub LoadNodes()
        Dim objnodes As XmlNodeList
        Dim objnode As XmlNode
        Dim objcode As XmlElement

        'Reload Schema: new mvarXML dom been loaded
        '---------------------------------------------------------------
        mvarXMLElement = mvarXMLDOM.DocumentElement
        '---------------------------------------------------------------
        objcode = mvarXMLElement

        ' Searches only the "EMR" prefix, resolved through NSManager, whatever NamespacePrefix
        ' holds; the first matching element wins.
        objnode = objcode.SelectSingleNode("EMR:Name", NSManager)
        If Not objnode Is Nothing Then
            ' An existing wrapper is reused and reloaded, so a reference a caller got earlier from
            ' eName keeps pointing at the current Name data.
            If mvareName Is Nothing Then
                mvareName = New xEMRName
            End If

            mvareName.LoadXMLNode(objnode)
            objnode = Nothing
        Else
            ' Clearing here means a later xmlNode read leaves out EMR:Name until eName is read or
            ' set again.
            mvareName = Nothing
        End If
        '-----------------------------------
        objnode = objcode.SelectSingleNode("EMR:Procedure", NSManager)
        If Not objnode Is Nothing Then
            If mvareProcedure Is Nothing Then
                mvareProcedure = New xEMRProcedure
            End If

            mvareProcedure.LoadXMLNode(objnode)
            objnode = Nothing
        Else
            mvareProcedure = Nothing
        End If
        '-----------------------------------
        objnode = objcode.SelectSingleNode("EMR:Template", NSManager)
        ' Example: loading a root whose only children are EMR:Template and EMR:RunMode fills those
        ' two wrappers and sets the other ten fields to Nothing.
        If Not objnode Is Nothing Then
            If mvareTemplate Is Nothing Then
                mvareTemplate = New xEMRTemplate
            End If

            mvareTemplate.LoadXMLNode(objnode)
            objnode = Nothing
        Else
            mvareTemplate = Nothing
        End If
        '-----------------------------------
        objnode = objcode.SelectSingleNode("EMR:Instance", NSManager)
        If Not objnode Is Nothing Then
            If mvareInstance Is Nothing Then
                mvareInstance = New xEMRInstance
            End If

            mvareInstance.LoadXMLNode(objnode)
            objnode = Nothing
        Else
            mvareInstance = Nothing
        End If
        '-----------------------------------
        objnode = objcode.SelectSingleNode("EMR:CreatedDate", NSManager)
        If Not objnode Is Nothing Then
            If mvareCreatedDate Is Nothing Then
                mvareCreatedDate = New xEMRCreatedDate
            End If

            mvareCreatedDate.LoadXMLNode(objnode)
            objnode = Nothing
        Else
            mvareCreatedDate = Nothing
        End If
        '-----------------------------------
        objnode = objcode.SelectSingleNode("EMR:CreatedBy", NSManager)
        If Not objnode Is Nothing Then
            If mvareCreatedBy Is Nothing Then
                mvareCreatedBy = New xEMRCreatedBy
            End If

            mvareCreatedBy.LoadXMLNode(objnode)
            objnode = Nothing
        Else
            mvareCreatedBy = Nothing
        End If
        '-----------------------------------
        objnode = objcode.SelectSingleNode("EMR:UpdatedDate", NSManager)
        If Not objnode Is Nothing Then
            If mvareUpdatedDate Is Nothing Then
                mvareUpdatedDate = New xEMRUpdatedDate
            End If

            mvareUpdatedDate.LoadXMLNode(objnode)
            objnode = Nothing
        Else
            mvareUpdatedDate = Nothing
        End If
        '-----------------------------------
        objnode = objcode.SelectSingleNode("EMR:UpdatedBy", NSManager)
        If Not objnode Is Nothing Then
            If mvareUpdatedBy Is Nothing Then
                mvareUpdatedBy = New xEMRUpdatedBy
            End If

            mvareUpdatedBy.LoadXMLNode(objnode)
            objnode = Nothing
        Else
            mvareUpdatedBy = Nothing
        End If
        '-----------------------------------
        objnode = objcode.SelectSingleNode("EMR:RunMode", NSManager)
        If Not objnode Is Nothing Then
            If mvareRunMode Is Nothing Then
                mvareRunMode = New xEMRRunMode
            End If

            mvareRunMode.LoadXMLNode(objnode)
            objnode = Nothing
        Else
            mvareRunMode = Nothing
        End If
        '-----------------------------------
        objnode = objcode.SelectSingleNode("EMR:ErrorStatus", NSManager)
        If Not objnode Is Nothing Then
            If mvareErrorStatus Is Nothing Then
                mvareErrorStatus = New xEMRErrorStatus
            End If

            mvareErrorStatus.LoadXMLNode(objnode)
            objnode = Nothing
        Else
            mvareErrorStatus = Nothing
        End If
        '-----------------------------------
        objnode = objcode.SelectSingleNode("EMR:ErrorMessage", NSManager)
        If Not objnode Is Nothing Then
            If mvareErrorMessage Is Nothing Then
                mvareErrorMessage = New xEMRErrorMessage
            End If

            mvareErrorMessage.LoadXMLNode(objnode)
            objnode = Nothing
        Else
            mvareErrorMessage = Nothing
        End If
        '-----------------------------------
        objnode = objcode.SelectSingleNode("EMR:Query", NSManager)
        If Not objnode Is Nothing Then
            If mvareQuery Is Nothing Then
                mvareQuery = New xEMRQuery
            End If

            mvareQuery.LoadXMLNode(objnode)
            objnode = Nothing
        Else
            mvareQuery = Nothing
        End If
        '-----------------------------------
        objcode = Nothing
        objnodes = Nothing
        objnode = Nothing
    End Sub
    ''' <summary>
    ''' Attribute properties read and write the root directly, so their values take effect at once
    ''' and survive xmlNode rebuilds. GetAttribute returns an empty string for an absent attribute,
    ''' so an unset ID reads as "".
    ''' </summary>
    Public Property aID() As Object
        Get
            Call InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            ' With Option Strict Off, the Object value is converted to a string at run time for
            ' SetAttribute.
            mvarXMLElement.SetAttribute("ID", Value)
        End Set
    End Property
    Public Property aClass() As Object
        Get
            Call InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Class", Value)
        End Set
    End Property
    Public Property aAlias() As Object
        Get
            Call InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Alias", Value)
        End Set
    End Property
    Public Property aKey() As Object
        Get
            Call InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Key", Value)
        End Set
    End Property
    Public Property aKeyCase() As Object
        Get
            Call InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            ' Title, Lower, Upper and Mixed pass silently. Any other value raises an error only
            ' when mvarSTValidations is true, using an error number offset from vbObjectError.
            Select Case Value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    If mvarSTValidations Then
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGetTemplate.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select
            ' Reached for every value that did not raise, so with validations off an unlisted
            ' value such as "Camel" is still stored.
            mvarXMLElement.SetAttribute("KeyCase", Value)
        End Set
    End Property
    Public Property aType() As Object
        Get
            Call InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Type", Value)
        End Set
    End Property
    Public Property aSubtype() As Object
        Get
            Call InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Subtype", Value)
        End Set
    End Property
    Public Property ahref() As Object
        Get
            Call InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("href", Value)
        End Set
    End Property
    ''' <summary>
    ''' The getter creates an empty wrapper on demand, so merely reading eName makes the next
    ''' xmlNode output include an EMR:Name element. Read it only when that child is wanted.
    ''' </summary>
    Public Property eName() As xEMRName
        Get
            Call InitElement()
            If mvareName Is Nothing Then
                mvareName = New xEMRName
            End If

            eName = mvareName
        End Get
        Set(ByVal Value As xEMRName)
            ' The wrapper is kept by reference, so later edits made through the caller's variable
            ' show up in the next xmlNode output. Assigning Nothing drops the child from that
            ' output.
            Call InitElement()
            mvareName = Value
        End Set
    End Property
    Public Property eProcedure() As xEMRProcedure
        Get
            Call InitElement()
            If mvareProcedure Is Nothing Then
                mvareProcedure = New xEMRProcedure
            End If

            eProcedure = mvareProcedure
        End Get
        Set(ByVal Value As xEMRProcedure)
            Call InitElement()
            mvareProcedure = Value
        End Set
    End Property
    Public Property eTemplate() As xEMRTemplate
        Get
            Call InitElement()
            If mvareTemplate Is Nothing Then
                mvareTemplate = New xEMRTemplate
            End If

            eTemplate = mvareTemplate
        End Get
        Set(ByVal Value As xEMRTemplate)
            Call InitElement()
            mvareTemplate = Value
        End Set
    End Property
    Public Property eInstance() As xEMRInstance
        Get
            Call InitElement()
            If mvareInstance Is Nothing Then
                mvareInstance = New xEMRInstance
            End If

            eInstance = mvareInstance
        End Get
        Set(ByVal Value As xEMRInstance)
            Call InitElement()
            mvareInstance = Value
        End Set
    End Property
    Public Property eCreatedDate() As xEMRCreatedDate
        Get
            Call InitElement()
            If mvareCreatedDate Is Nothing Then
                mvareCreatedDate = New xEMRCreatedDate
            End If

            eCreatedDate = mvareCreatedDate
        End Get
        Set(ByVal Value As xEMRCreatedDate)
            Call InitElement()
            mvareCreatedDate = Value
        End Set
    End Property
    Public Property eCreatedBy() As xEMRCreatedBy
        Get
            Call InitElement()
            If mvareCreatedBy Is Nothing Then
                mvareCreatedBy = New xEMRCreatedBy
            End If

            eCreatedBy = mvareCreatedBy
        End Get
        Set(ByVal Value As xEMRCreatedBy)
            Call InitElement()
            mvareCreatedBy = Value
        End Set
    End Property
    Public Property eUpdatedDate() As xEMRUpdatedDate
        Get
            Call InitElement()
            If mvareUpdatedDate Is Nothing Then
                mvareUpdatedDate = New xEMRUpdatedDate
            End If

            eUpdatedDate = mvareUpdatedDate
        End Get
        Set(ByVal Value As xEMRUpdatedDate)
            Call InitElement()
            mvareUpdatedDate = Value
        End Set
    End Property
    Public Property eUpdatedBy() As xEMRUpdatedBy
        Get
            Call InitElement()
            If mvareUpdatedBy Is Nothing Then
                mvareUpdatedBy = New xEMRUpdatedBy
            End If

            eUpdatedBy = mvareUpdatedBy
        End Get
        Set(ByVal Value As xEMRUpdatedBy)
            Call InitElement()
            mvareUpdatedBy = Value
        End Set
    End Property
    Public Property eRunMode() As xEMRRunMode
        Get
            Call InitElement()
            If mvareRunMode Is Nothing Then
                mvareRunMode = New xEMRRunMode
            End If

            eRunMode = mvareRunMode
        End Get
        Set(ByVal Value As xEMRRunMode)
            Call InitElement()
            mvareRunMode = Value
        End Set
    End Property
    ''' <summary>
    ''' ErrorStatus and ErrorMessage follow the same rule: reading either getter alone is enough to
    ''' emit an empty error element.
    ''' </summary>
    Public Property eErrorStatus() As xEMRErrorStatus
        Get
            Call InitElement()
            If mvareErrorStatus Is Nothing Then
                mvareErrorStatus = New xEMRErrorStatus
            End If

            eErrorStatus = mvareErrorStatus
        End Get
        Set(ByVal Value As xEMRErrorStatus)
            Call InitElement()
            mvareErrorStatus = Value
        End Set
    End Property
    Public Property eErrorMessage() As xEMRErrorMessage
        Get
            Call InitElement()
            If mvareErrorMessage Is Nothing Then
                mvareErrorMessage = New xEMRErrorMessage
            End If

            eErrorMessage = mvareErrorMessage
        End Get
        Set(ByVal Value As xEMRErrorMessage)
            Call InitElement()
            mvareErrorMessage = Value
        End Set
    End Property
    ''' <summary>
    ''' Same lazy creation as the other element properties. Query is the last child GenerateXML
    ''' emits, so setting it never shifts the position of the others.
    ''' </summary>
    Public Property eQuery() As xEMRQuery
        Get
            Call InitElement()
            If mvareQuery Is Nothing Then
                mvareQuery = New xEMRQuery
            End If

            eQuery = mvareQuery
        End Get
        Set(ByVal Value As xEMRQuery)
            Call InitElement()
            mvareQuery = Value
        End Set
    End Property
End Class
