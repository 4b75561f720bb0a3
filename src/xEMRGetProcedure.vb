' Keeps one XML element, named GetProcedure with the EMR prefix, inside a private XmlDocument. Its
' attributes are exposed as loosely typed properties, and up to eleven optional child elements are
' exposed as child wrapper objects. Attributes are written straight onto the element. Child
' objects are held in fields and only become XML when xmlNode is read: GenerateXML then drops
' every element child and rebuilds them from the fields in a fixed order. LoadXMLNode works the
' other way, importing a node as the document root and letting LoadNodes refill the child fields
' from it. The root is created lazily by InitElement, which the attribute and child accessors call
' before touching it.
Option Strict Off
Option Explicit On

'''<summary>
''' A Get or Retrieve Response Root
'''</summary>
'''<remarks>
'''</remarks>
Public Class xEMRGetProcedure
	
	''' <summary>
	''' Prefix used in the root's qualified name; an empty string makes InitElement create an
	''' unprefixed name.
	''' </summary>
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	''' <summary>
	''' Namespace URI given to the root element when InitElement creates it.
	''' </summary>
	Private mvarClsNamespace As String
	''' <summary>
	''' Local name of the root element, combined with the prefix in InitElement.
	''' </summary>
	Private mvarClsSchemaName As String
	
	''' <summary>
	''' The root element. It is Nothing until InitElement or a load sets it, and LoadNodes replaces
	''' it with the imported document element.
	''' </summary>
	Private mvarXMLElement As System.Xml.XmlElement
	
	''' <summary>
	''' Owns the root and every generated child node; nodes from another document are imported
	''' before they are attached here.
	''' </summary>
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
    ''' Creates the root element once, on first use, so each accessor can run in any order after
    ''' construction without checking for Nothing itself.
    ''' </summary>
    Private Sub InitElement()
		If mvarXMLElement Is Nothing Then
			' With the constructor's values the name is "EMR:GetProcedure" in the class namespace;
			' with an empty prefix it would be plain "GetProcedure" in that same namespace.
			If mvarNamespacePrefix = "" Then
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
			Else
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
			End If
            ' An XmlDocument holds only one document element, so this append succeeds only while
            ' the document has none, as after construction or after a load that left no root.
            mvarXMLDOM.AppendChild(mvarXMLElement)
            
        End If
    End Sub

    ''' <summary>
    ''' Each read rebuilds the element children from the child objects and returns the live element
    ''' itself. Element children edited through the returned node are replaced on the next read,
    ''' while attributes set on it survive because GenerateXML removes only elements.
    ''' </summary>
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Replaces the loaded content and returns False on any exception, without passing on the
    ''' cause. Child objects already held are reused. A child whose element is missing from the new
    ''' input is cleared.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
        ' Import and LoadNodes share one Try. If LoadNodes fails part way, the child fields it
        ' already handled keep their new state while the call still returns False.
        Try
            With mvarXMLDOM
                If Not .DocumentElement Is Nothing Then
                    ' Removing the old root first is required because the document accepts only
                    ' one root. The field mvarXMLElement still points at the detached element
                    ' until LoadNodes reassigns it.
                    .RemoveChild(.DocumentElement)
                End If
                ' ImportNode with deep True copies the node and its whole subtree into this
                ' document; the caller's node is not attached or changed. With Nothing input the
                ' document stays empty, LoadNodes sets mvarXMLElement to Nothing, the member
                ' access inside its With throws, and the call returns False; the next InitElement
                ' then builds a fresh empty root.
                If Not objXMLNode Is Nothing Then .AppendChild(.ImportNode(objXMLNode, True))
                LoadNodes()
            End With
            LoadXMLNode = True
        Catch ex As Exception
            LoadXMLNode = False
        End Try
    End Function

    Public Sub New()
        MyBase.New()
        ' The document must exist before any accessor runs, since InitElement creates the root
        ' through it; the root itself is not created here.
        InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "GetProcedure"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New System.Xml.XmlDocument
    End Sub

    ''' <summary>
    ''' Rebuilds the root's element children from the child fields. Fields that are Nothing produce
    ''' no element, and the order of the blocks below fixes the order of the output elements.
    ''' </summary>
    Private Sub GenerateXML()
        Dim objNode As System.Xml.XmlNode
        Dim objNewNode As System.Xml.XmlNode
        Dim objAttribute As System.Xml.XmlAttribute
        Dim nodes As System.Xml.XmlNodeList

        InitElement()
        nodes = mvarXMLElement.SelectNodes("./*")
        For Each objNode In nodes
            mvarXMLElement.RemoveChild(objNode)
        Next
        nodes = Nothing
        ' A child getter creates its object on first read, so merely reading eProcedure is enough
        ' to make an empty Procedure element appear here.
        If Not (mvareProcedure Is Nothing) Then
            ' The qualified name always uses the literal "EMR" prefix, whatever
            ' mvarNamespacePrefix holds, and the element takes the child object's ClsNamespace as
            ' its namespace URI.
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Procedure", mvareProcedure.ClsNamespace))
            For Each objAttribute In mvareProcedure.xmlNode.Attributes
                ' Attributes of the child object's element are copied one by one; SetNamedItem
                ' replaces an attribute of the same name rather than adding a duplicate.
                objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            For Each objNode In mvareProcedure.xmlNode.ChildNodes
                ' Child content is deep-cloned and imported, so the generated element is a copy.
                ' Later changes to the child object show up only after xmlNode is read again.
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If
        If Not (mvareCPT Is Nothing) Then
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:CPT", mvareCPT.ClsNamespace))
            For Each objAttribute In mvareCPT.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            For Each objNode In mvareCPT.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If
        If Not (mvareNotes Is Nothing) Then
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Notes", mvareNotes.ClsNamespace))
            For Each objAttribute In mvareNotes.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            For Each objNode In mvareNotes.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If
        If Not (mvareInstance Is Nothing) Then
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
            For Each objAttribute In mvareInstance.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            For Each objNode In mvareInstance.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If
        ' The same copy pattern repeats for each field; a new child element needs its own block
        ' here and a matching lookup in LoadNodes, or it will not round-trip.
        If Not (mvareCreatedDate Is Nothing) Then
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:CreatedDate", mvareCreatedDate.ClsNamespace))
            For Each objAttribute In mvareCreatedDate.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            For Each objNode In mvareCreatedDate.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If
        If Not (mvareCreatedBy Is Nothing) Then
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:CreatedBy", mvareCreatedBy.ClsNamespace))
            For Each objAttribute In mvareCreatedBy.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            For Each objNode In mvareCreatedBy.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If
        If Not (mvareUpdatedDate Is Nothing) Then
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:UpdatedDate", mvareUpdatedDate.ClsNamespace))
            For Each objAttribute In mvareUpdatedDate.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            For Each objNode In mvareUpdatedDate.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If
        If Not (mvareUpdatedBy Is Nothing) Then
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:UpdatedBy", mvareUpdatedBy.ClsNamespace))
            For Each objAttribute In mvareUpdatedBy.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            For Each objNode In mvareUpdatedBy.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If
        If Not (mvareRunMode Is Nothing) Then
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
            For Each objAttribute In mvareRunMode.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            For Each objNode In mvareRunMode.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If
        ' ErrorStatus and ErrorMessage come last, so in the output they always follow the content
        ' elements whenever they are present.
        If Not (mvareErrorStatus Is Nothing) Then
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
            For Each objAttribute In mvareErrorStatus.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            For Each objNode In mvareErrorStatus.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If
        If Not (mvareErrorMessage Is Nothing) Then
            objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
            For Each objAttribute In mvareErrorMessage.xmlNode.Attributes
                objNewNode.Attributes.SetNamedItem(objAttribute.Clone)
            Next
            For Each objNode In mvareErrorMessage.xmlNode.ChildNodes
                objNewNode.AppendChild(mvarXMLDOM.ImportNode(objNode.CloneNode(True), True))
            Next
            objNewNode = Nothing
        End If
        objNode = Nothing
        objAttribute = Nothing
    End Sub

    ''' <summary>
    ''' Refills the child fields from the document's current root. The order of elements in the
    ''' input does not matter here, although GenerateXML writes them back in its own fixed order.
    ''' </summary>
    Private Sub LoadNodes()
        Dim objNode As System.Xml.XmlNode
        Dim nodes As System.Xml.XmlNodeList

        ' Repoints the root field at the imported element; its name is not checked, so any element
        ' passed to LoadXMLNode becomes the root.
        mvarXMLElement = mvarXMLDOM.DocumentElement
        With mvarXMLElement
            ' NSManager resolves the "EMR" prefix in the query, and SelectSingleNode takes only
            ' the first match, so a second Procedure element in the input is never loaded into a
            ' field.
            objNode = .SelectSingleNode("EMR:Procedure", NSManager)
            If Not (objNode Is Nothing) Then
                ' An existing child object is reused and loads on top of its previous state; one
                ' missing from the new XML is dropped.
                If mvareProcedure Is Nothing Then
                    mvareProcedure = New xEMRProcedure
                End If
                mvareProcedure.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareProcedure = Nothing
            End If
            objNode = .SelectSingleNode("EMR:CPT", NSManager)
            If Not (objNode Is Nothing) Then
                If mvareCPT Is Nothing Then
                    mvareCPT = New xEMRCPT
                End If
                mvareCPT.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareCPT = Nothing
            End If
            objNode = .SelectSingleNode("EMR:Notes", NSManager)
            If Not (objNode Is Nothing) Then
                If mvareNotes Is Nothing Then
                    mvareNotes = New xEMRNotes
                End If
                mvareNotes.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareNotes = Nothing
            End If
            objNode = .SelectSingleNode("EMR:Instance", NSManager)
            If Not (objNode Is Nothing) Then
                If mvareInstance Is Nothing Then
                    mvareInstance = New xEMRInstance
                End If
                mvareInstance.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareInstance = Nothing
            End If
            objNode = .SelectSingleNode("EMR:CreatedDate", NSManager)
            If Not (objNode Is Nothing) Then
                If mvareCreatedDate Is Nothing Then
                    mvareCreatedDate = New xEMRCreatedDate
                End If
                mvareCreatedDate.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareCreatedDate = Nothing
            End If
            objNode = .SelectSingleNode("EMR:CreatedBy", NSManager)
            If Not (objNode Is Nothing) Then
                If mvareCreatedBy Is Nothing Then
                    mvareCreatedBy = New xEMRCreatedBy
                End If
                mvareCreatedBy.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareCreatedBy = Nothing
            End If
            objNode = .SelectSingleNode("EMR:UpdatedDate", NSManager)
            If Not (objNode Is Nothing) Then
                If mvareUpdatedDate Is Nothing Then
                    mvareUpdatedDate = New xEMRUpdatedDate
                End If
                mvareUpdatedDate.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareUpdatedDate = Nothing
            End If
            objNode = .SelectSingleNode("EMR:UpdatedBy", NSManager)
            If Not (objNode Is Nothing) Then
                If mvareUpdatedBy Is Nothing Then
                    mvareUpdatedBy = New xEMRUpdatedBy
                End If
                mvareUpdatedBy.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareUpdatedBy = Nothing
            End If
            objNode = .SelectSingleNode("EMR:RunMode", NSManager)
            If Not (objNode Is Nothing) Then
                If mvareRunMode Is Nothing Then
                    mvareRunMode = New xEMRRunMode
                End If
                mvareRunMode.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareRunMode = Nothing
            End If
            objNode = .SelectSingleNode("EMR:ErrorStatus", NSManager)
            If Not (objNode Is Nothing) Then
                If mvareErrorStatus Is Nothing Then
                    mvareErrorStatus = New xEMRErrorStatus
                End If
                mvareErrorStatus.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareErrorStatus = Nothing
            End If
            ' Element children with names not looked up here stay under the root after loading,
            ' but no field holds them, so the next GenerateXML removes them.
            objNode = .SelectSingleNode("EMR:ErrorMessage", NSManager)
            If Not (objNode Is Nothing) Then
                If mvareErrorMessage Is Nothing Then
                    mvareErrorMessage = New xEMRErrorMessage
                End If
                mvareErrorMessage.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareErrorMessage = Nothing
            End If
        End With
        nodes = Nothing
        objNode = Nothing
    End Sub

    ''' <summary>
    ''' GetAttribute returns an empty string when the attribute is absent. Under Option Strict Off
    ''' the Object value is converted to String on set, and attributes written here stay on the root
    ''' across GenerateXML calls.
    ''' </summary>
    Public Property aID() As Object
        Get
            InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value As Object)
            InitElement()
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

    ''' <summary>
    ''' Allowed values are Title, Lower, Upper and Mixed, compared case-sensitively under the
    ''' default binary string comparison.
    ''' </summary>
    Public Property aKeyCase() As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            Select Case Value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    ' A rejected value raises an error only when mvarSTValidations is true; for
                    ' example "upper" raises then, but is stored unchanged when the flag is false.
                    If mvarSTValidations Then
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGetProcedure.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select
            ' Reached for the four listed values and for any value when validation is off; a
            ' raised error skips it, so the old attribute value stays.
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

    ''' <summary>
    ''' Stored under the literal name "href" with no namespace, the same as the other attribute
    ''' properties.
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

    ''' <summary>
    ''' Nothing means no Procedure element is generated; LoadNodes also sets it to Nothing when the
    ''' loaded XML lacks that element.
    ''' </summary>
    Private mvareProcedure As xEMRProcedure
    ''' <summary>
    ''' The getter creates an empty child object when none is held, so reading it never returns
    ''' Nothing. Setting Nothing removes the element from the next generated output.
    ''' </summary>
    Public Property eProcedure() As xEMRProcedure
        Get
            InitElement()
            If mvareProcedure Is Nothing Then
                mvareProcedure = New xEMRProcedure
            End If
            eProcedure = mvareProcedure
        End Get
        Set(ByVal Value As xEMRProcedure)
            InitElement()
            ' Stores the caller's reference, so later changes to that object still reach the XML
            ' on the next xmlNode read.
            mvareProcedure = Value
        End Set
    End Property


    Private mvareCPT As xEMRCPT
    ''' <summary>
    ''' Same lazy pattern as eProcedure; the CPT element is written second in GenerateXML.
    ''' </summary>
    Public Property eCPT() As xEMRCPT
        Get
            InitElement()
            If mvareCPT Is Nothing Then
                mvareCPT = New xEMRCPT
            End If
            eCPT = mvareCPT
        End Get
        Set(ByVal Value As xEMRCPT)
            InitElement()
            mvareCPT = Value
        End Set
    End Property


    Private mvareNotes As xEMRNotes
    Public Property eNotes() As xEMRNotes
        Get
            InitElement()
            If mvareNotes Is Nothing Then
                mvareNotes = New xEMRNotes
            End If
            eNotes = mvareNotes
        End Get
        Set(ByVal Value As xEMRNotes)
            InitElement()
            mvareNotes = Value
        End Set
    End Property


    Private mvareInstance As xEMRInstance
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


    Private mvareCreatedDate As xEMRCreatedDate
    ''' <summary>
    ''' Reading this to test for a date still creates an empty object, and with it an empty
    ''' CreatedDate element in the next output.
    ''' </summary>
    Public Property eCreatedDate() As xEMRCreatedDate
        Get
            InitElement()
            If mvareCreatedDate Is Nothing Then
                mvareCreatedDate = New xEMRCreatedDate
            End If
            eCreatedDate = mvareCreatedDate
        End Get
        Set(ByVal Value As xEMRCreatedDate)
            InitElement()
            mvareCreatedDate = Value
        End Set
    End Property


    Private mvareCreatedBy As xEMRCreatedBy
    Public Property eCreatedBy() As xEMRCreatedBy
        Get
            InitElement()
            If mvareCreatedBy Is Nothing Then
                mvareCreatedBy = New xEMRCreatedBy
            End If
            eCreatedBy = mvareCreatedBy
        End Get
        Set(ByVal Value As xEMRCreatedBy)
            InitElement()
            mvareCreatedBy = Value
        End Set
    End Property


    Private mvareUpdatedDate As xEMRUpdatedDate
    Public Property eUpdatedDate() As xEMRUpdatedDate
        Get
            InitElement()
            If mvareUpdatedDate Is Nothing Then
                mvareUpdatedDate = New xEMRUpdatedDate
            End If
            eUpdatedDate = mvareUpdatedDate
        End Get
        Set(ByVal Value As xEMRUpdatedDate)
            InitElement()
            mvareUpdatedDate = Value
        End Set
    End Property


    Private mvareUpdatedBy As xEMRUpdatedBy
    Public Property eUpdatedBy() As xEMRUpdatedBy
        Get
            InitElement()
            If mvareUpdatedBy Is Nothing Then
                mvareUpdatedBy = New xEMRUpdatedBy
            End If
            eUpdatedBy = mvareUpdatedBy
        End Get
        Set(ByVal Value As xEMRUpdatedBy)
            InitElement()
            mvareUpdatedBy = Value
        End Set
    End Property


    Private mvareRunMode As xEMRRunMode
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


    Private mvareErrorStatus As xEMRErrorStatus
    Public Property eErrorStatus() As xEMRErrorStatus
        Get
            InitElement()
            ' Checking eErrorStatus for a loaded error creates an empty object when none was
            ' loaded, so the next xmlNode output gains an ErrorStatus element. The field, not this
            ' getter, tells whether one was present.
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


    Private mvareErrorMessage As xEMRErrorMessage
    ''' <summary>
    ''' Last of the child properties. Assigning Nothing is the only way to keep ErrorMessage out of
    ''' the generated XML once the object exists.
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
