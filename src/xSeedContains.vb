' Wraps two XML elements of a query schema, Seed:Contains and Seed:DateRange, as objects that each
' own a private XmlDocument holding one root element. The attribute properties read and write
' directly on that root, while child parts (a name and value, or a name with begin and end dates)
' are kept as separate sub-objects and only written into the root when xmlNode rebuilds it through
' GenerateXML. LoadXMLNode works the other way: it imports a deep copy of a given node as the new
' root, and LoadNodes then rebuilds or drops each sub-object from the matching child element. The
' properties and GenerateXML first call InitElement, which creates the root lazily, so they can be
' used in any order after construction.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports System.String


''' <summary>
''' The root's qualified name is Seed:Contains, and its children are always written in the fixed
''' order Name then Value, whichever property was set first.
''' </summary>
Public Class xSeedContains
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    ''' <summary>
    ''' The root element: either the imported copy after LoadXMLNode or the one built by
    ''' InitElement, and Nothing until one of those runs.
    ''' </summary>
    Private mvarXMLElement As System.Xml.XmlElement
    ''' <summary>
    ''' Private document that owns the root and every node GenerateXML creates; a document can hold
    ''' only one root, which is why InitElement and LoadXMLNode guard against an existing one.
    ''' </summary>
    Private mvarXMLDOM As System.Xml.XmlDocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer

    ''' <summary>
    ''' Sub-objects held by reference; a field left at Nothing means that child element is left out
    ''' of the generated XML.
    ''' </summary>
    Private mvareName As xSeedName
    Private mvareValue As xSeedValue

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
    ''' Builds the root only once; with the constructor's values the qualified name is Seed:Contains
    ''' in mvarClsNamespace, and an empty prefix would give the bare schema name instead.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            ' Appending makes the element the document's root, so LoadXMLNode can later find and
            ' remove it through DocumentElement.
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    ''' <summary>
    ''' Regenerates the children on every read and returns the same live element, so a caller's
    ''' edits to its child elements are discarded by the next read, while edits to its attributes
    ''' survive.
    ''' </summary>
    ReadOnly Property xmlNode() As XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Replaces the whole state from objXMLNode. The old root is removed before the import, so if a
    ''' later step throws, the result is False with the previous content already gone. The
    ''' sub-objects' own LoadXMLNode results are ignored.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Try
            With mvarXMLDOM
                If Not .DocumentElement Is Nothing Then
                    .RemoveChild(.DocumentElement)
                End If

                ' With Nothing the document stays empty; LoadNodes then sets mvarXMLElement to
                ' Nothing and fails in its With block, so the result is False and the next
                ' InitElement builds a fresh, empty root.
                If Not objXMLNode Is Nothing Then
                    ' ImportNode with deep set to True copies the node and its subtree into this
                    ' document, leaving the caller's node untouched; its attributes come along,
                    ' which is how the a-properties read loaded values.
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If
            End With
            LoadNodes()
            LoadXMLNode = True

        Catch e As Exception
            LoadXMLNode = False
        End Try
    End Function

    ''' <summary>
    ''' Prefix, namespace and schema name must be set here before anything calls InitElement,
    ''' because that is the only place they are read.
    ''' </summary>
    Public Sub New()
        Call InitDOM()
        mvarNamespacePrefix = "Seed"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/Seed/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/Seed/01/"
        mvarClsSchemaName = "Contains"


    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New System.Xml.XmlDocument
    End Sub

    Private Sub GenerateXML()
        Dim xmlNodeWork As XmlNode
        Dim xmlNodeOrig As XmlNode
        Dim xmlNodeList As XmlNodeList
        Dim xmlAttr As XmlAttribute

        Call InitElement()

        xmlNodeList = mvarXMLElement.SelectNodes("./*")
        For Each xmlNodeWork In xmlNodeList
            Call mvarXMLElement.RemoveChild(xmlNodeWork)
        Next
        xmlNodeList = Nothing

        'CLASS ELEMENTS/CHILDREN/ATTRIBUTES
        If Not mvareName Is Nothing Then
            ' The child takes a fixed Seed prefix but the sub-object's own namespace. Reading
            ' mvareName.xmlNode makes the sub-object regenerate its own XML, and its attributes
            ' and children are then copied into this document, not moved.
            xmlNodeWork = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "Seed:Name", mvareName.ClsNamespace))
            For Each xmlAttr In mvareName.xmlNode.Attributes
                xmlNodeWork.Attributes.SetNamedItem(xmlAttr.Clone)
            Next
            For Each xmlNodeOrig In mvareName.xmlNode.ChildNodes
                xmlNodeWork.AppendChild(mvarXMLDOM.ImportNode(xmlNodeOrig.CloneNode(True), True))
            Next
            xmlNodeWork = Nothing
        End If
        ' Same copy for the Value child; it is appended after Name, so the output order is always
        ' Name then Value.
        If Not mvareValue Is Nothing Then
            xmlNodeWork = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "Seed:Value", mvareValue.ClsNamespace))
            For Each xmlAttr In mvareValue.xmlNode.Attributes
                xmlNodeWork.Attributes.SetNamedItem(xmlAttr.Clone)
            Next
            For Each xmlNodeOrig In mvareValue.xmlNode.ChildNodes
                xmlNodeWork.AppendChild(mvarXMLDOM.ImportNode(xmlNodeOrig.CloneNode(True), True))
            Next
            xmlNodeWork = Nothing
        End If
        xmlNodeOrig = Nothing
        xmlAttr = Nothing
    End Sub

    ''' <summary>
    ''' Points mvarXMLElement at the imported root and syncs each sub-object with the first child
    ''' matching its prefixed name, resolved through NSManager; a child in a namespace that
    ''' NSManager does not map to Seed counts as missing. Attributes need no copying, since they
    ''' stay on the root itself.
    ''' </summary>
    Private Sub LoadNodes()

        mvarXMLElement = mvarXMLDOM.DocumentElement

        Dim xmlNodeWork As XmlNode
        Dim xmlNodeList As XmlNodeList

        With mvarXMLElement

            'LOAD CLASS ELEMENTS/CHILDREN/ATTRIBUTES
            xmlNodeWork = .SelectSingleNode("Seed:Name", NSManager)
            If Not xmlNodeWork Is Nothing Then
                ' An existing sub-object is reloaded in place, not replaced. A child missing from
                ' the loaded node drops the previous sub-object and its values.
                If mvareName Is Nothing Then
                    mvareName = New xSeedName
                End If
                mvareName.LoadXMLNode(xmlNodeWork)
                xmlNodeWork = Nothing
            Else
                mvareName = Nothing
            End If
            xmlNodeWork = .SelectSingleNode("Seed:Value", NSManager)
            If Not xmlNodeWork Is Nothing Then
                If mvareValue Is Nothing Then
                    mvareValue = New xSeedValue
                End If
                mvareValue.LoadXMLNode(xmlNodeWork)
                xmlNodeWork = Nothing
            Else
                mvareValue = Nothing
            End If
        End With
        xmlNodeList = Nothing
        xmlNodeWork = Nothing

    End Sub

#Region "Properties"
    ''' <summary>
    ''' Untyped property, so under Option Strict Off the value travels as Object and the Select Case
    ''' and string building below convert it at run time.
    ''' </summary>
    Public Property aConjunction()
        Get
            Call InitElement()
            ' GetAttribute returns an empty string when the attribute is absent, so a fresh object
            ' reads empty for every a-property.
            aConjunction = mvarXMLElement.GetAttribute("Conjunction")
        End Get
        Set(ByVal Value)
            Call InitElement()
            Select Case Value
                Case "And", "Or", "And Not", "Or Not", "Stop"
                ' A value outside the list raises only when mvarSTValidations is true, and
                ' Err.Raise then stops before SetAttribute. Example: setting Xor with validations
                ' on raises Invalid enumeration value 'Xor' for element Contains, since LocalName
                ' drops the Seed prefix; with validations off, Xor is written as given.
                Case Else
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xSeedContains.aConjunction", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)

            End Select
            mvarXMLElement.SetAttribute("Conjunction", Value)
        End Set
    End Property
    ''' <summary>
    ''' Free-form attribute: any value is written with no check, as for aClass, aAlias, aKey, aType,
    ''' aSubtype and ahref.
    ''' </summary>
    Public Property aID()
        Get
            Call InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value)
            Call InitElement()
            mvarXMLElement.SetAttribute("ID", Value)
        End Set
    End Property
    Public Property aClass()
        Get
            Call InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal Value)
            Call InitElement()
            mvarXMLElement.SetAttribute("Class", Value)
        End Set
    End Property
    Public Property aAlias()
        Get
            Call InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal Value)
            Call InitElement()
            mvarXMLElement.SetAttribute("Alias", Value)
        End Set
    End Property
    Public Property aKey()
        Get
            Call InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal Value)
            Call InitElement()
            mvarXMLElement.SetAttribute("Key", Value)
        End Set
    End Property
    Public Property aKeyCase()
        Get
            Call InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value)
            Call InitElement()
            Select Case Value
                Case "Title", "Lower", "Upper", "Mixed"
                ' Same check as aConjunction, with Title, Lower, Upper and Mixed as the allowed
                ' values and aKeyCase named as the error source.
                Case Else
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xSeedContains.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)

            End Select
            mvarXMLElement.SetAttribute("KeyCase", Value)
        End Set
    End Property
    Public Property aType()
        Get
            Call InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal Value)
            Call InitElement()
            mvarXMLElement.SetAttribute("Type", Value)
        End Set
    End Property
    Public Property aSubtype()
        Get
            Call InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal Value)
            Call InitElement()
            mvarXMLElement.SetAttribute("Subtype", Value)
        End Set
    End Property
    Public Property ahref()
        Get
            Call InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal Value)
            Call InitElement()
            mvarXMLElement.SetAttribute("href", Value)
        End Set
    End Property

    ''' <summary>
    ''' Reading creates an empty xSeedName on demand, so a read alone makes the next xmlNode output
    ''' include an empty Seed:Name element. Setting stores the reference, not a copy, so later
    ''' changes to that object appear in the next output; setting Nothing drops the child.
    ''' </summary>
    Public Property eName() As xSeedName
        Get
            Call InitElement()
            If mvareName Is Nothing Then
                mvareName = New xSeedName
            End If
            eName = mvareName
        End Get
        Set(ByVal Value As xSeedName)
            Call InitElement()
            mvareName = Value
        End Set
    End Property
    ''' <summary>
    ''' Same on-demand creation and shared reference as eName, applied to the Value child.
    ''' </summary>
    Public Property eValue() As xSeedValue
        Get
            Call InitElement()
            If mvareValue Is Nothing Then
                mvareValue = New xSeedValue
            End If
            eValue = mvareValue
        End Get
        Set(ByVal Value As xSeedValue)
            Call InitElement()
            mvareValue = Value
        End Set
    End Property
#End Region

End Class

''' <summary>
''' Follows the same pattern as xSeedContains for the DateRange element, with three optional
''' children always written in the order Name, BeginDate, EndDate. The attribute properties and
''' their enumeration checks match the other class; only the error source text differs.
''' </summary>
Public Class xSeedDateRange
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    Private mvarXMLElement As System.Xml.XmlElement
    Private mvarXMLDOM As System.Xml.XmlDocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer

    ''' <summary>
    ''' Each sub-object is optional; Nothing leaves its child out of the output, and the
    ''' e-properties create an empty one when read.
    ''' </summary>
    Private mvareName As xSeedName
    Private mvareBeginDate As xSeedBeginDate
    Private mvareEndDate As xSeedEndDate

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
    ''' With the constructor's values the root's qualified name is Seed:DateRange in
    ''' mvarClsNamespace.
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
    ''' Each read rebuilds all three children and returns the same live element, so a caller's
    ''' changes to the child elements last only until the next read.
    ''' </summary>
    ReadOnly Property xmlNode() As XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Removes the old root before importing a deep copy, so a failure part way returns False after
    ''' the previous content is already gone; the results of the sub-objects' own loads are ignored.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Try
            With mvarXMLDOM
                If Not .DocumentElement Is Nothing Then
                    .RemoveChild(.DocumentElement)
                End If

                ' Passing Nothing leaves the document empty, LoadNodes then fails on the Nothing
                ' root, and the next InitElement starts a new empty DateRange element.
                If Not objXMLNode Is Nothing Then
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If
            End With
            LoadNodes()
            LoadXMLNode = True

        Catch e As Exception
            LoadXMLNode = False
        End Try
    End Function

    ''' <summary>
    ''' The schema name set here determines the root name used by InitElement and the LocalName in
    ''' validation messages.
    ''' </summary>
    Public Sub New()
        Call InitDOM()
        mvarNamespacePrefix = "Seed"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/Seed/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/Seed/01/"
        mvarClsSchemaName = "DateRange"

    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New System.Xml.XmlDocument
    End Sub

    ''' <summary>
    ''' Every element child is removed before rebuilding so repeated reads do not duplicate them,
    ''' while non-element nodes under the root are kept.
    ''' </summary>
    Private Sub GenerateXML()
        Dim xmlNodeWork As XmlNode
        Dim xmlNodeOrig As XmlNode
        Dim xmlNodeList As XmlNodeList
        Dim xmlAttr As XmlAttribute

        Call InitElement()

        xmlNodeList = mvarXMLElement.SelectNodes("./*")
        For Each xmlNodeWork In xmlNodeList
            Call mvarXMLElement.RemoveChild(xmlNodeWork)
        Next
        xmlNodeList = Nothing

        'CLASS ELEMENTS/CHILDREN/ATTRIBUTES
        If Not mvareName Is Nothing Then
            ' Uses the fixed Seed prefix with the sub-object's own namespace; the sub-object's
            ' attributes and children are cloned or imported into this document rather than moved.
            xmlNodeWork = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "Seed:Name", mvareName.ClsNamespace))
            For Each xmlAttr In mvareName.xmlNode.Attributes
                xmlNodeWork.Attributes.SetNamedItem(xmlAttr.Clone)
            Next
            For Each xmlNodeOrig In mvareName.xmlNode.ChildNodes
                xmlNodeWork.AppendChild(mvarXMLDOM.ImportNode(xmlNodeOrig.CloneNode(True), True))
            Next
            xmlNodeWork = Nothing
        End If
        ' BeginDate is appended after Name and before EndDate, so the date order in the output
        ' does not depend on which property was set first.
        If Not mvareBeginDate Is Nothing Then
            xmlNodeWork = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "Seed:BeginDate", mvareBeginDate.ClsNamespace))
            For Each xmlAttr In mvareBeginDate.xmlNode.Attributes
                xmlNodeWork.Attributes.SetNamedItem(xmlAttr.Clone)
            Next
            For Each xmlNodeOrig In mvareBeginDate.xmlNode.ChildNodes
                xmlNodeWork.AppendChild(mvarXMLDOM.ImportNode(xmlNodeOrig.CloneNode(True), True))
            Next
            xmlNodeWork = Nothing
        End If
        If Not mvareEndDate Is Nothing Then
            xmlNodeWork = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "Seed:EndDate", mvareEndDate.ClsNamespace))
            For Each xmlAttr In mvareEndDate.xmlNode.Attributes
                xmlNodeWork.Attributes.SetNamedItem(xmlAttr.Clone)
            Next
            For Each xmlNodeOrig In mvareEndDate.xmlNode.ChildNodes
                xmlNodeWork.AppendChild(mvarXMLDOM.ImportNode(xmlNodeOrig.CloneNode(True), True))
            Next
            xmlNodeWork = Nothing
        End If
        xmlNodeOrig = Nothing
        xmlAttr = Nothing
    End Sub

    ''' <summary>
    ''' Each child is looked up by its Seed-prefixed name through NSManager, and only the first
    ''' match is used.
    ''' </summary>
    Private Sub LoadNodes()

        mvarXMLElement = mvarXMLDOM.DocumentElement

        Dim xmlNodeWork As XmlNode
        Dim xmlNodeList As XmlNodeList

        With mvarXMLElement

            'LOAD CLASS ELEMENTS/CHILDREN/ATTRIBUTES
            xmlNodeWork = .SelectSingleNode("Seed:Name", NSManager)
            If Not xmlNodeWork Is Nothing Then
                If mvareName Is Nothing Then
                    mvareName = New xSeedName
                End If
                mvareName.LoadXMLNode(xmlNodeWork)
                xmlNodeWork = Nothing
            Else
                mvareName = Nothing
            End If
            xmlNodeWork = .SelectSingleNode("Seed:BeginDate", NSManager)
            If Not xmlNodeWork Is Nothing Then
                If mvareBeginDate Is Nothing Then
                    mvareBeginDate = New xSeedBeginDate
                End If
                mvareBeginDate.LoadXMLNode(xmlNodeWork)
                xmlNodeWork = Nothing
            Else
                ' A date child missing from the loaded node clears its field. Example: loading a
                ' range that has only BeginDate leaves mvareEndDate at Nothing, so the next output
                ' has no EndDate unless eEndDate is read or set.
                mvareBeginDate = Nothing
            End If
            xmlNodeWork = .SelectSingleNode("Seed:EndDate", NSManager)
            If Not xmlNodeWork Is Nothing Then
                If mvareEndDate Is Nothing Then
                    mvareEndDate = New xSeedEndDate
                End If
                mvareEndDate.LoadXMLNode(xmlNodeWork)
                xmlNodeWork = Nothing
            Else
                mvareEndDate = Nothing
            End If
        End With
        xmlNodeList = Nothing
        xmlNodeWork = Nothing

    End Sub

#Region "Properties"
    Public Property aConjunction()
        Get
            Call InitElement()
            aConjunction = mvarXMLElement.GetAttribute("Conjunction")
        End Get
        Set(ByVal Value)
            Call InitElement()
            Select Case Value
                Case "And", "Or", "And Not", "Or Not", "Stop"
                Case Else
                    ' Raises only when mvarSTValidations is true, and the raise skips
                    ' SetAttribute. Example: Xor gives Invalid enumeration value 'Xor' for element
                    ' DateRange; with validations off, Xor is stored as given.
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xSeedDateRange.aConjunction", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)

            End Select
            mvarXMLElement.SetAttribute("Conjunction", Value)
        End Set
    End Property
    Public Property aID()
        Get
            Call InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value)
            Call InitElement()
            mvarXMLElement.SetAttribute("ID", Value)
        End Set
    End Property
    Public Property aClass()
        Get
            Call InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal Value)
            Call InitElement()
            mvarXMLElement.SetAttribute("Class", Value)
        End Set
    End Property
    Public Property aAlias()
        Get
            Call InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal Value)
            Call InitElement()
            mvarXMLElement.SetAttribute("Alias", Value)
        End Set
    End Property
    Public Property aKey()
        Get
            Call InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal Value)
            Call InitElement()
            mvarXMLElement.SetAttribute("Key", Value)
        End Set
    End Property
    Public Property aKeyCase()
        Get
            Call InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value)
            Call InitElement()
            Select Case Value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    ' Title, Lower, Upper and Mixed pass; any other value is checked as in
                    ' aConjunction, with aKeyCase named as the error source.
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xSeedDateRange.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)

            End Select
            mvarXMLElement.SetAttribute("KeyCase", Value)
        End Set
    End Property
    Public Property aType()
        Get
            Call InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal Value)
            Call InitElement()
            mvarXMLElement.SetAttribute("Type", Value)
        End Set
    End Property
    Public Property aSubtype()
        Get
            Call InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal Value)
            Call InitElement()
            mvarXMLElement.SetAttribute("Subtype", Value)
        End Set
    End Property
    Public Property ahref()
        Get
            Call InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal Value)
            Call InitElement()
            mvarXMLElement.SetAttribute("href", Value)
        End Set
    End Property

    ''' <summary>
    ''' Reading creates an empty xSeedName if none exists, so the next output gains an empty
    ''' Seed:Name child; the setter keeps the caller's object by reference.
    ''' </summary>
    Public Property eName() As xSeedName
        Get
            Call InitElement()
            If mvareName Is Nothing Then
                mvareName = New xSeedName
            End If
            eName = mvareName
        End Get
        Set(ByVal Value As xSeedName)
            Call InitElement()
            mvareName = Value
        End Set
    End Property
    ''' <summary>
    ''' Same on-demand creation and shared reference as eName; assigning Nothing removes BeginDate
    ''' from the next output.
    ''' </summary>
    Public Property eBeginDate() As xSeedBeginDate
        Get
            Call InitElement()
            If mvareBeginDate Is Nothing Then
                mvareBeginDate = New xSeedBeginDate
            End If
            eBeginDate = mvareBeginDate
        End Get
        Set(ByVal Value As xSeedBeginDate)
            Call InitElement()
            mvareBeginDate = Value
        End Set
    End Property
    ''' <summary>
    ''' Same rules as eBeginDate for the EndDate child, which is always written last.
    ''' </summary>
    Public Property eEndDate() As xSeedEndDate
        Get
            Call InitElement()
            If mvareEndDate Is Nothing Then
                mvareEndDate = New xSeedEndDate
            End If
            eEndDate = mvareEndDate
        End Get
        Set(ByVal Value As xSeedEndDate)
            Call InitElement()
            mvareEndDate = Value
        End Set
    End Property
#End Region

End Class
