' Wraps a GetDiagnosis XML element and keeps its child elements as typed wrapper objects, one for
' each of eleven child names from Diagnosis to ErrorMessage. LoadXMLNode copies an incoming node
' into a private XmlDocument, and LoadNodes then builds or reloads a wrapper for each child it
' finds. The xmlNode property works the other way: GenerateXML clears the element's child elements
' and rebuilds them from whichever wrappers are set. The attribute properties read and write the
' root element directly, so attributes survive a rebuild while child content always comes from the
' wrappers.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports System.Xml.XPath
Public Class xEMRGetDiagnosis
	''' <summary>
	''' When empty, InitElement creates the root without a prefix; the constructor sets it to EMR.
	''' </summary>
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	''' <summary>
	''' Namespace of the root element; also returned by ClsNamespace.
	''' </summary>
	Private mvarClsNamespace As String
	''' <summary>
	''' Local name of the root element, joined to the prefix in InitElement.
	''' </summary>
	Private mvarClsSchemaName As String
	''' <summary>
	''' Root element; Nothing until InitElement creates it or LoadNodes binds it to the loaded
	''' document element.
	''' </summary>
	Private mvarXMLElement As XmlElement
	''' <summary>
	''' Owns every node this class builds or imports; nodes from other documents must be imported
	''' before they can be attached here.
	''' </summary>
	Private mvarXMLDOM As XmlDocument
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer
	''' <summary>
	''' A Nothing wrapper means GenerateXML writes no element for that child; a set wrapper, even an
	''' empty one, produces one.
	''' </summary>
	Private mvareDiagnosis As xEMRDiagnosis
	Private mvareICD As xEMRICD
	Private mvareNotes As xEMRNotes
	Private mvareInstance As xEMRInstance
	Private mvareCreatedDate As xEMRCreatedDate
	Private mvareCreatedBy As xEMRCreatedBy
	Private mvareUpdatedDate As xEMRUpdatedDate
	Private mvareUpdatedBy As xEMRUpdatedBy
	Private mvareRunMode As xEMRRunMode
	Private mvareErrorStatus As xEMRErrorStatus
	Private mvareErrorMessage As xEMRErrorMessage
    ''' <summary>
    ''' Lets a parent create this element in the right namespace, in the same way GenerateXML uses
    ''' each child's ClsNamespace.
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
    ''' Creates the root element on first use, so the attribute and child properties work before any
    ''' load.
    ''' </summary>
    Private Sub InitElement()
        If (mvarXMLElement Is Nothing) Then
            If (mvarNamespacePrefix = "") Then
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                ' With the constructor's values the qualified name is EMR:GetDiagnosis in the
                ' class namespace.
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            ' Becomes the document element; the Nothing guard keeps it to one append, since an
            ' XmlDocument holds only one root.
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
	End Sub
    ''' <summary>
    ''' Each read rebuilds the child elements from the current wrappers, so the returned element
    ''' reflects changes made through the e properties since the last read.
    ''' </summary>
    Public ReadOnly Property xmlNode() As XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property
    ''' <summary>
    ''' Replaces the whole content of this object with a copy of the given node and returns False if
    ''' any step throws.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Try
            With mvarXMLDOM
                ' The old root must go first because the document cannot take a second document
                ' element.
                If Not (.DocumentElement Is Nothing) Then .RemoveChild(.DocumentElement)
                ' ImportNode with deep set to True copies the node and its subtree, so later edits
                ' to the caller's node do not reach this object.
                If Not (objXMLNode Is Nothing) Then .AppendChild(.ImportNode(objXMLNode, True))
                ' With a Nothing argument the document is left empty, LoadNodes binds
                ' mvarXMLElement to Nothing, and the first SelectSingleNode throws, so the
                ' function returns False; the next InitElement then creates a fresh root.
                LoadNodes()
            End With
            LoadXMLNode = True
        Catch objException As Exception
            ' Wrapper fields that LoadNodes had already updated before the failure keep their new
            ' values.
            LoadXMLNode = False
        End Try
    End Function
    ''' <summary>
    ''' InitDOM must run before anything that touches mvarXMLDOM; the root element itself is created
    ''' lazily.
    ''' </summary>
    Public Sub New()
        InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "GetDiagnosis"
    End Sub
    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument
    End Sub
    ''' <summary>
    ''' Rebuilds the child elements of the root in a fixed order: Diagnosis, ICD, Notes, Instance,
    ''' CreatedDate, CreatedBy, UpdatedDate, UpdatedBy, RunMode, ErrorStatus, ErrorMessage.
    ''' </summary>
    Private Sub GenerateXML()
        InitElement()
        Dim objExistingNodes As XmlNodeList
        Dim objNewNode As XmlNode
        Dim objTempNode As XmlNode
        Dim objTempAttribute As XmlAttribute

        objExistingNodes = mvarXMLElement.SelectNodes("./*")
        For Each objTempNode In objExistingNodes
            mvarXMLElement.RemoveChild(objTempNode)
        Next
        objExistingNodes = Nothing

        ' Every block below repeats one pattern: it creates an element for the child, copies the
        ' wrapper's attributes onto it, then imports the wrapper's child nodes.
        If (Not (mvareDiagnosis Is Nothing)) Then
            ' The element name always uses the EMR prefix, whatever mvarNamespacePrefix holds,
            ' with the namespace taken from the child wrapper.
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:Diagnosis", mvareDiagnosis.ClsNamespace))
            For Each objTempAttribute In mvareDiagnosis.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objTempAttribute.Clone)
            Next
            ' ImportNode is required because the wrapper's nodes belong to its own document; deep
            ' import carries the whole subtree.
            For Each objTempNode In mvareDiagnosis.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objTempNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If
        If (Not (mvareICD Is Nothing)) Then
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:ICD", mvareICD.ClsNamespace))
            For Each objTempAttribute In mvareICD.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objTempAttribute.Clone)
            Next
            For Each objTempNode In mvareICD.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objTempNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If
        If (Not (mvareNotes Is Nothing)) Then
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:Notes", mvareNotes.ClsNamespace))
            For Each objTempAttribute In mvareNotes.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objTempAttribute.Clone)
            Next
            For Each objTempNode In mvareNotes.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objTempNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If
        If (Not (mvareInstance Is Nothing)) Then
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
            For Each objTempAttribute In mvareInstance.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objTempAttribute.Clone)
            Next
            For Each objTempNode In mvareInstance.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objTempNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If
        If (Not (mvareCreatedDate Is Nothing)) Then
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:CreatedDate", mvareCreatedDate.ClsNamespace))
            For Each objTempAttribute In mvareCreatedDate.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objTempAttribute.Clone)
            Next
            For Each objTempNode In mvareCreatedDate.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objTempNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If
        If (Not (mvareCreatedBy Is Nothing)) Then
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:CreatedBy", mvareCreatedBy.ClsNamespace))
            For Each objTempAttribute In mvareCreatedBy.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objTempAttribute.Clone)
            Next
            For Each objTempNode In mvareCreatedBy.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objTempNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If
        If (Not (mvareUpdatedDate Is Nothing)) Then
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:UpdatedDate", mvareUpdatedDate.ClsNamespace))
            For Each objTempAttribute In mvareUpdatedDate.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objTempAttribute.Clone)
            Next
            For Each objTempNode In mvareUpdatedDate.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objTempNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If
        If (Not (mvareUpdatedBy Is Nothing)) Then
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:UpdatedBy", mvareUpdatedBy.ClsNamespace))
            For Each objTempAttribute In mvareUpdatedBy.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objTempAttribute.Clone)
            Next
            For Each objTempNode In mvareUpdatedBy.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objTempNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If
        If (Not (mvareRunMode Is Nothing)) Then
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
            For Each objTempAttribute In mvareRunMode.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objTempAttribute.Clone)
            Next
            For Each objTempNode In mvareRunMode.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objTempNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If
        If (Not (mvareErrorStatus Is Nothing)) Then
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
            For Each objTempAttribute In mvareErrorStatus.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objTempAttribute.Clone)
            Next
            For Each objTempNode In mvareErrorStatus.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objTempNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If
        ' This is the last of the eleven blocks, so ErrorMessage is always written last when
        ' present.
        If (Not (mvareErrorMessage Is Nothing)) Then
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
            For Each objTempAttribute In mvareErrorMessage.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objTempAttribute.Clone)
            Next
            For Each objTempNode In mvareErrorMessage.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objTempNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If
        objTempNode = Nothing
        objTempAttribute = Nothing
    End Sub
    ''' <summary>
    ''' Rebinds mvarXMLElement to the loaded root and syncs each wrapper with the child element of
    ''' the matching name.
    ''' </summary>
    Private Sub LoadNodes()
        Dim objNode As XmlNode
        Dim objNodes As XmlNodeList
        ' From here on, the attribute properties and GenerateXML work on the imported element.
        mvarXMLElement = mvarXMLDOM.DocumentElement
        With mvarXMLElement

            ' The EMR prefix is resolved through the namespace manager held by
            ' modxResponseEMR0011VBn40, so a match depends on its mapping for that prefix; only
            ' the first matching child is taken.
            objNode = .SelectSingleNode("EMR:Diagnosis", modxResponseEMR0011VBn40.NSManager)
            If (Not (objNode Is Nothing)) Then
                ' An existing wrapper is reused and reloaded. A child missing from the new XML
                ' drops its old wrapper, so values from an earlier load or set are not written
                ' out again by GenerateXML.
                If (mvareDiagnosis Is Nothing) Then mvareDiagnosis = New xEMRDiagnosis
                ' The child's LoadXMLNode result is ignored, so a child that fails to load does
                ' not make this load return False.
                mvareDiagnosis.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareDiagnosis = Nothing
            End If
            objNode = .SelectSingleNode("EMR:ICD", modxResponseEMR0011VBn40.NSManager)
            If (Not (objNode Is Nothing)) Then
                If (mvareICD Is Nothing) Then mvareICD = New xEMRICD
                mvareICD.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareICD = Nothing
            End If
            objNode = .SelectSingleNode("EMR:Notes", modxResponseEMR0011VBn40.NSManager)
            If (Not (objNode Is Nothing)) Then
                If (mvareNotes Is Nothing) Then mvareNotes = New xEMRNotes
                mvareNotes.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareNotes = Nothing
            End If
            objNode = .SelectSingleNode("EMR:Instance", modxResponseEMR0011VBn40.NSManager)
            If (Not (objNode Is Nothing)) Then
                If (mvareInstance Is Nothing) Then mvareInstance = New xEMRInstance
                mvareInstance.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareInstance = Nothing
            End If
            objNode = .SelectSingleNode("EMR:CreatedDate", modxResponseEMR0011VBn40.NSManager)
            If (Not (objNode Is Nothing)) Then
                If (mvareCreatedDate Is Nothing) Then mvareCreatedDate = New xEMRCreatedDate
                mvareCreatedDate.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareCreatedDate = Nothing
            End If
            objNode = .SelectSingleNode("EMR:CreatedBy", modxResponseEMR0011VBn40.NSManager)
            If (Not (objNode Is Nothing)) Then
                If (mvareCreatedBy Is Nothing) Then mvareCreatedBy = New xEMRCreatedBy
                mvareCreatedBy.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareCreatedBy = Nothing
            End If
            objNode = .SelectSingleNode("EMR:UpdatedDate", modxResponseEMR0011VBn40.NSManager)
            If (Not (objNode Is Nothing)) Then
                If (mvareUpdatedDate Is Nothing) Then mvareUpdatedDate = New xEMRUpdatedDate
                mvareUpdatedDate.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareUpdatedDate = Nothing
            End If
            objNode = .SelectSingleNode("EMR:UpdatedBy", modxResponseEMR0011VBn40.NSManager)
            If (Not (objNode Is Nothing)) Then
                If (mvareUpdatedBy Is Nothing) Then mvareUpdatedBy = New xEMRUpdatedBy
                mvareUpdatedBy.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareUpdatedBy = Nothing
            End If
            objNode = .SelectSingleNode("EMR:RunMode", modxResponseEMR0011VBn40.NSManager)
            If (Not (objNode Is Nothing)) Then
                If (mvareRunMode Is Nothing) Then mvareRunMode = New xEMRRunMode
                mvareRunMode.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareRunMode = Nothing
            End If
            objNode = .SelectSingleNode("EMR:ErrorStatus", modxResponseEMR0011VBn40.NSManager)
            If (Not (objNode Is Nothing)) Then
                If (mvareErrorStatus Is Nothing) Then mvareErrorStatus = New xEMRErrorStatus
                mvareErrorStatus.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareErrorStatus = Nothing
            End If
            objNode = .SelectSingleNode("EMR:ErrorMessage", modxResponseEMR0011VBn40.NSManager)
            If (Not (objNode Is Nothing)) Then
                If (mvareErrorMessage Is Nothing) Then mvareErrorMessage = New xEMRErrorMessage
                mvareErrorMessage.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareErrorMessage = Nothing
            End If
        End With
        objNodes = Nothing
        objNode = Nothing
    End Sub
    ''' <summary>
    ''' Attribute getters return an empty string when the attribute is absent, as GetAttribute does;
    ''' setters create or overwrite it on the root element.
    ''' </summary>
    Public Property aID() As Object
        Get
            InitElement()
            Return mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("ID", Value)
        End Set
    End Property
    Public Property aClass() As Object
        Get
            InitElement()
            Return mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Class", Value)
        End Set
    End Property
    Public Property aAlias() As Object
        Get
            InitElement()
            Return mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Alias", Value)
        End Set
    End Property
    Public Property aKey() As Object
        Get
            InitElement()
            Return mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Key", Value)
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as the other attributes, except that the setter checks the value against a
    ''' fixed set first.
    ''' </summary>
    Public Property aKeyCase() As Object
        Get
            InitElement()
            Return mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            ' Title, Lower, Upper and Mixed are accepted by falling through to the SetAttribute
            ' below.
            Select Case Value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    ' The error is raised only when mvarSTValidations is true; otherwise an
                    ' unlisted value such as Proper is stored as it is.
                    If (mvarSTValidations) Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGetDiagnosis.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            mvarXMLElement.SetAttribute("KeyCase", Value)
        End Set
    End Property
    Public Property aType() As Object
        Get
            InitElement()
            Return mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Type", Value)
        End Set
    End Property
    Public Property aSubtype() As Object
        Get
            InitElement()
            Return mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", Value)
        End Set
    End Property
    Public Property ahref() As Object
        Get
            InitElement()
            Return mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("href", Value)
        End Set
    End Property
    ''' <summary>
    ''' The getter creates an empty wrapper when none exists, so simply reading eDiagnosis makes the
    ''' next GenerateXML emit a Diagnosis element.
    ''' </summary>
    Public Property eDiagnosis() As xEMRDiagnosis
        Get
            InitElement()
            If (mvareDiagnosis Is Nothing) Then mvareDiagnosis = New xEMRDiagnosis
            eDiagnosis = mvareDiagnosis
        End Get
        Set(ByVal Value As xEMRDiagnosis)
            InitElement()
            ' Assigning Nothing removes Diagnosis from the next rebuild; a wrapper that is passed
            ' in is held by reference, so later changes to it appear in the output.
            mvareDiagnosis = Value
        End Set
    End Property
    ''' <summary>
    ''' Same lazy-create getter and by-reference setter as eDiagnosis; each e property below follows
    ''' this pattern for its own child.
    ''' </summary>
    Public Property eICD() As xEMRICD
        Get
            InitElement()
            If (mvareICD Is Nothing) Then mvareICD = New xEMRICD
            eICD = mvareICD
        End Get
        Set(ByVal Value As xEMRICD)
            InitElement()
            mvareICD = Value
        End Set
    End Property
    Public Property eNotes() As xEMRNotes
        Get
            InitElement()
            If (mvareNotes Is Nothing) Then mvareNotes = New xEMRNotes
            eNotes = mvareNotes
        End Get
        Set(ByVal Value As xEMRNotes)
            InitElement()
            mvareNotes = Value
        End Set
    End Property
    Public Property eInstance() As xEMRInstance
        Get
            InitElement()
            If (mvareInstance Is Nothing) Then mvareInstance = New xEMRInstance
            eInstance = mvareInstance
        End Get
        Set(ByVal Value As xEMRInstance)
            InitElement()
            mvareInstance = Value
        End Set
    End Property
    Public Property eCreatedDate() As xEMRCreatedDate
        Get
            InitElement()
            If (mvareCreatedDate Is Nothing) Then mvareCreatedDate = New xEMRCreatedDate
            eCreatedDate = mvareCreatedDate
        End Get
        Set(ByVal Value As xEMRCreatedDate)
            InitElement()
            mvareCreatedDate = Value
        End Set
    End Property
    Public Property eCreatedBy() As xEMRCreatedBy
        Get
            InitElement()
            If (mvareCreatedBy Is Nothing) Then mvareCreatedBy = New xEMRCreatedBy
            eCreatedBy = mvareCreatedBy
        End Get
        Set(ByVal Value As xEMRCreatedBy)
            InitElement()
            mvareCreatedBy = Value
        End Set
    End Property
    Public Property eUpdatedDate() As xEMRUpdatedDate
        Get
            InitElement()
            If (mvareUpdatedDate Is Nothing) Then mvareUpdatedDate = New xEMRUpdatedDate
            eUpdatedDate = mvareUpdatedDate
        End Get
        Set(ByVal Value As xEMRUpdatedDate)
            InitElement()
            mvareUpdatedDate = Value
        End Set
    End Property
    Public Property eUpdatedBy() As xEMRUpdatedBy
        Get
            InitElement()
            If (mvareUpdatedBy Is Nothing) Then mvareUpdatedBy = New xEMRUpdatedBy
            eUpdatedBy = mvareUpdatedBy
        End Get
        Set(ByVal Value As xEMRUpdatedBy)
            InitElement()
            mvareUpdatedBy = Value
        End Set
    End Property
    Public Property eRunMode() As xEMRRunMode
        Get
            InitElement()
            If (mvareRunMode Is Nothing) Then mvareRunMode = New xEMRRunMode
            eRunMode = mvareRunMode
        End Get
        Set(ByVal Value As xEMRRunMode)
            InitElement()
            mvareRunMode = Value
        End Set
    End Property
    Public Property eErrorStatus() As xEMRErrorStatus
        Get
            InitElement()
            If (mvareErrorStatus Is Nothing) Then mvareErrorStatus = New xEMRErrorStatus
            eErrorStatus = mvareErrorStatus
        End Get
        Set(ByVal Value As xEMRErrorStatus)
            InitElement()
            mvareErrorStatus = Value
        End Set
    End Property
    ''' <summary>
    ''' Like the others, reading this property just to test for an error message creates an empty
    ''' ErrorMessage element in the next output.
    ''' </summary>
    Public Property eErrorMessage() As xEMRErrorMessage
        Get
            InitElement()
            If (mvareErrorMessage Is Nothing) Then mvareErrorMessage = New xEMRErrorMessage
            eErrorMessage = mvareErrorMessage
        End Get
        Set(ByVal Value As xEMRErrorMessage)
            InitElement()
            mvareErrorMessage = Value
        End Set
    End Property

End Class
