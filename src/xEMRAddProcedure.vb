' Wraps one AddProcedure element in a private XmlDocument and maps it to objects. Root attributes
' are read and written directly on the element. Up to four child elements (Instance, RunMode,
' ErrorStatus, ErrorMessage) are held as separate child objects. LoadXMLNode imports a copy of an
' incoming node as the document root, and LoadNodes then builds or reloads a child object for each
' child element it finds. Reading xmlNode runs GenerateXML, which discards the root's element
' children and rebuilds them, in a fixed order, from whichever child objects are set. InitElement
' runs first in every accessor, so the root exists before any attribute or child is touched.
Option Strict Off
Option Explicit On

Imports System.Xml

Public Class xEMRAddProcedure
    ''' <summary>
    ''' Prefix used to build the root's qualified name; the constructor sets it to EMR and nothing
    ''' here changes it.
    ''' </summary>
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    ''' <summary>
    ''' Root element of mvarXMLDOM, created lazily by InitElement or taken from the document root by
    ''' LoadNodes. It is kept across xmlNode reads, so attributes set through the a-properties
    ''' survive regeneration.
    ''' </summary>
    Private mvarXMLElement As XmlElement
    ''' <summary>
    ''' Private document that owns the root and every node built here; content from LoadXMLNode and
    ''' from child objects is brought in with ImportNode.
    ''' </summary>
    Private mvarXMLDOM As XmlDocument
    Private mvarIsEmpty As Boolean
    
    Private iStatus As Integer

    ''' <summary>
    ''' Child objects; Nothing means the element is left out of the generated XML. LoadNodes resets
    ''' one to Nothing when its element is absent, and the e-property getters create one on demand.
    ''' </summary>
    Private mvareInstance As xEMRInstance
    Private mvareRunMode As xEMRRunMode
    Private mvareErrorStatus As xEMRErrorStatus
    Private mvareErrorMessage As xEMRErrorMessage
    
    ''' <summary>
    ''' Exposed so a containing object can create a wrapper element in the right namespace, as
    ''' GenerateXML does with each child's ClsNamespace.
    ''' </summary>
    ReadOnly Property ClsNamespace As String
        Get
            ClsNamespace = mvarClsNamespace
        End Get
    End Property
    
    ReadOnly Property NamespacePrefix As String
        Get
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property
    
    ''' <summary>
    ''' Creates the root only once: later calls see a non-null mvarXMLElement and return. Since the
    ''' prefix is EMR, the name comes out as EMR:AddProcedure. Appending it makes it the document
    ''' element, which LoadXMLNode removes before importing.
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
    ''' Each read rebuilds the child elements, so the result reflects the child objects as they are
    ''' now. The element returned is the live root of mvarXMLDOM, so a caller placing it in another
    ''' document must import it there.
    ''' </summary>
    Public ReadOnly Property xmlNode() As XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property
    
    ''' <summary>
    ''' The argument is only read, never reassigned, despite ByRef. Any exception from the import or
    ''' from LoadNodes is swallowed and reported as False, and by that point the previous root may
    ''' already have been removed.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Dim lDOM As XmlDocument
        
        Try
            
            lDOM = mvarXMLDOM
            
            ' The old root must go first because an XmlDocument holds only one document element.
            ' The incoming element's name is not checked, so whatever element is passed becomes
            ' the root.
            If Not lDOM.DocumentElement Is Nothing Then lDOM.RemoveChild(lDOM.DocumentElement)
            ' Passing Nothing leaves the document without a root; LoadNodes then fails on the null
            ' element and the call returns False. The next accessor then builds a fresh empty root
            ' through InitElement.
            If Not objXMLNode Is Nothing Then lDOM.AppendChild(lDOM.ImportNode(objXMLNode, True))
    
            LoadNodes()
            lDOM = Nothing
            LoadXMLNode = True
        Catch e As Exception
            LoadXMLNode = False
        End Try
    End Function
    
    ''' <summary>
    ''' InitDOM must run before anything calls InitElement. The root element itself is not created
    ''' here but on first use.
    ''' </summary>
    Public Sub New()
        InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "AddProcedure"
    End Sub
    
    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument
    End Sub
    
    ''' <summary>
    ''' Rebuilds the root's element children from scratch on every call. They are emitted as
    ''' Instance, RunMode, ErrorStatus, ErrorMessage regardless of the order in which they were
    ''' loaded or set. Root attributes are left as they are.
    ''' </summary>
    Private Sub GenerateXML()
        Dim iXMLNode As XmlNode
        Dim iXMLChild As XmlNode
        Dim iXMLAttribute As XmlAttribute
        Dim iNode As XmlNode
        
        InitElement()
        
            For Each iNode In mvarXMLElement.SelectNodes("./*")
                mvarXMLElement.RemoveChild(iNode)
            Next
            
            If Not mvareInstance Is Nothing Then
                ' The wrapper name is always written with the EMR prefix, while its namespace
                ' comes from the child object's ClsNamespace. Each child's xmlNode is read twice
                ' below, once for attributes and once for child nodes, and each read regenerates
                ' that child's XML.
                iXMLNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
                
                For Each iXMLAttribute In mvareInstance.xmlNode.Attributes
                    iXMLNode.Attributes.SetNamedItem(iXMLAttribute.Clone)
                Next
                
                For Each iXMLChild In mvareInstance.xmlNode.ChildNodes
                    ' Child nodes are deep-copied and imported so they belong to mvarXMLDOM rather
                    ' than to the child object's own document.
                    iXMLNode.AppendChild(mvarXMLDOM.ImportNode(iXMLChild.CloneNode(True), True))
                Next
                
                iXMLNode = Nothing
            End If
                        
            If Not mvareRunMode Is Nothing Then
                iXMLNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
                
                For Each iXMLAttribute In mvareRunMode.xmlNode.Attributes
                    iXMLNode.Attributes.SetNamedItem(iXMLAttribute.Clone)
                Next
                
                For Each iXMLChild In mvareRunMode.xmlNode.ChildNodes
                    iXMLNode.AppendChild(mvarXMLDOM.ImportNode(iXMLChild.CloneNode(True), True))
                Next
                
                iXMLNode = Nothing
            End If
                        
            If Not mvareErrorStatus Is Nothing Then
                iXMLNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
                
                For Each iXMLAttribute In mvareErrorStatus.xmlNode.Attributes
                    iXMLNode.Attributes.SetNamedItem(iXMLAttribute.Clone)
                Next
                
                For Each iXMLChild In mvareErrorStatus.xmlNode.ChildNodes
                    iXMLNode.AppendChild(mvarXMLDOM.ImportNode(iXMLChild.CloneNode(True), True))
                Next
                
                iXMLNode = Nothing
            End If
                        
            If Not mvareErrorMessage Is Nothing Then
                iXMLNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
                
                For Each iXMLAttribute In mvareErrorMessage.xmlNode.Attributes
                    iXMLNode.Attributes.SetNamedItem(iXMLAttribute.Clone)
                Next
                
                For Each iXMLChild In mvareErrorMessage.xmlNode.ChildNodes
                    iXMLNode.AppendChild(mvarXMLDOM.ImportNode(iXMLChild.CloneNode(True), True))
                Next
                
                iXMLNode = Nothing
            End If
                
        iXMLChild = Nothing
        iXMLAttribute = Nothing
    End Sub
    
    ''' <summary>
    ''' Reads only the first match for each child name, and duplicates are ignored. An existing
    ''' child object is reloaded in place rather than replaced. A child missing from the input drops
    ''' its current object, which is not written again on the next xmlNode read.
    ''' </summary>
    Private Sub LoadNodes()
        Dim iXMLNode As XmlNode
        Dim iXMLNodes As XmlNodeList
        
        ' The root is whatever element LoadXMLNode imported, so later attribute accessors and
        ' GenerateXML work on that loaded element instead of creating a new one.
        mvarXMLElement = mvarXMLDOM.DocumentElement
        
        With mvarXMLElement
            
            ' The EMR prefix in this path is resolved through NSManager. Matching therefore
            ' depends on the namespace that NSManager binds to EMR, not on the prefix written in
            ' the input.
            iXMLNode = .SelectSingleNode("EMR:Instance", NSManager)
            If Not iXMLNode Is Nothing Then
                If mvareInstance Is Nothing Then
                    mvareInstance = New xEMRInstance
                End If
                
                ' The Boolean result is discarded, so a child that fails to load is not reported
                ' through this class's LoadXMLNode.
                Call mvareInstance.LoadXMLNode(iXMLNode)
                iXMLNode = Nothing
            Else
                mvareInstance = Nothing
            End If
            
            iXMLNode = .SelectSingleNode("EMR:RunMode", NSManager)
            If Not iXMLNode Is Nothing Then
                If mvareRunMode Is Nothing Then
                    mvareRunMode = New xEMRRunMode
                End If
                
                Call mvareRunMode.LoadXMLNode(iXMLNode)
                iXMLNode = Nothing
            Else
                mvareRunMode = Nothing
            End If
            
            iXMLNode = .SelectSingleNode("EMR:ErrorStatus", NSManager)
            If Not iXMLNode Is Nothing Then
                If mvareErrorStatus Is Nothing Then
                    mvareErrorStatus = New xEMRErrorStatus
                End If
                
                Call mvareErrorStatus.LoadXMLNode(iXMLNode)
                iXMLNode = Nothing
            Else
                mvareErrorStatus = Nothing
            End If
            
            iXMLNode = .SelectSingleNode("EMR:ErrorMessage", NSManager)
            If Not iXMLNode Is Nothing Then
                If mvareErrorMessage Is Nothing Then
                    mvareErrorMessage = New xEMRErrorMessage
                End If
                
                Call mvareErrorMessage.LoadXMLNode(iXMLNode)
                iXMLNode = Nothing
            Else
                mvareErrorMessage = Nothing
            End If
                
        End With
        
        iXMLNodes = Nothing
        iXMLNode = Nothing
    End Sub
    
    ''' <summary>
    ''' Attribute accessors work directly on the root, and GenerateXML removes only element
    ''' children, so these values persist. GetAttribute returns an empty string for a missing
    ''' attribute, so an unset ID reads as "" rather than Nothing.
    ''' </summary>
    Public Property aID() As Object
        Get
            InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            ' With Option Strict Off, the Object value is converted to String at run time for
            ' SetAttribute.
            mvarXMLElement.SetAttribute("ID", Value)
        End Set
    End Property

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
            ' Only Title, Lower, Upper and Mixed pass the check. Any other value raises only when
            ' mvarSTValidations is true; otherwise it falls through and is written unchanged. For
            ' example, "Upper" is stored. "Sentence" raises with validations on, leaving the
            ' previous KeyCase in place, and is stored when they are off.
            Select Case Value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    If (mvarSTValidations) Then
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRAddProcedure.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select
            mvarXMLElement.SetAttribute("KeyCase", Value)
        End Set
    End Property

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

    ''' <summary>
    ''' The getter creates an empty child when none is set, so just reading this property makes an
    ''' Instance element appear on the next xmlNode read. The setter keeps the reference itself, so
    ''' later changes made through the caller's object show up in generated XML. Assigning Nothing
    ''' drops the element.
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
    ''' Same lazy creation as eInstance: reading this getter alone is enough for a RunMode element
    ''' to be emitted.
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
    ''' Reading this creates an empty ErrorStatus that will then be written; set it to Nothing to
    ''' omit the element.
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
    ''' Like the other element properties, the setter stores the given object by reference, and
    ''' Nothing removes ErrorMessage from the output.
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

End Class
