Option Strict Off
Option Explicit On

Imports System.Xml

''' <summary>
''' Wraps one AddTemplate element in its own XmlDocument. Attributes are read and written on the
''' element directly. Nested parts are held as objects and written out only when xmlNode is read.
''' </summary>
Public Class xEMRAddTemplate
	'local variable to hold the xml namespace prefix and namespace
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	'local variable to hold the class namespace
	Private mvarClsNamespace As String
	'local variable to determine the CLASS's schema name
	Private mvarClsSchemaName As String
	Private mvarXMLElement As System.Xml.XmlElement
	Private mvarXMLDOM As System.Xml.XmlDocument
	'base variables
	Private mvarIsEmpty As Boolean 'for base element
	
	Private iStatus As Integer
	
	'local variable(s) to hold the references to the nested class objects
	Private mvareInstance As xEMRInstance 'local copy
	Private mvareRunMode As xEMRRunMode 'local copy
	Private mvareErrorStatus As xEMRErrorStatus 'local copy
	Private mvareErrorMessage As xEMRErrorMessage 'local copy
	Private mvareQuery As xEMRQuery 'local copy
	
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
	''' Creates the root on first use and makes it the document element. The Nothing check keeps it
	''' from being added twice, since a document takes only one root.
	''' </summary>
	Private Sub InitElement()
		If mvarXMLElement Is Nothing Then
			' The constructor sets the prefix to "EMR", so the qualified branch is the one
			' normally taken, giving "EMR:AddTemplate".
			If mvarNamespacePrefix = "" Then
				' unqualified element
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub
    ''' <summary>
    ''' Each read regenerates the children from the nested objects. Edits made directly to the
    ''' returned element's children are lost on the next read.
    ''' </summary>
    Public ReadOnly Property xmlNode() As XmlElement
        Get
            GenerateXML()
            xmlNode=mvarXMLElement
        End Get
    End Property
    'xml helper procedures
    Public Function LoadXMLNode(Byref objXMLNode As System.Xml.XmlNode) As Boolean
        ' Any exception is swallowed and reported as False. Nested objects may already be partly
        ' loaded when that happens.
        Try
            With mvarXMLDOM
                If Not (.DocumentElement Is Nothing) Then
                    ' An XmlDocument holds only one document element, so the old root must go
                    ' before the new one is added.
                    .RemoveChild(.DocumentElement)
                End If
                If Not objXMLNode Is Nothing Then
                    ' A deep import copies the node, so the caller's node and its document are not
                    ' changed.
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If
                ' When objXMLNode is Nothing the document has no root, LoadNodes fails, and the
                ' result is False.
                LoadNodes()
            End With
            LoadXMLNode = True
        Catch ex As Exception
            LoadXMLNode = False
        End Try
    End Function
    Sub New ()
        'Class Constructor
        InitDOM()
        'Name Space Prefix variables
        mvarNamespacePrefix = "EMR"
        ' Both namespaces hold the same value. The root element is created with mvarClsNamespace.
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "AddTemplate"
    End Sub
    
    Private Sub InitDOM()
		mvarXMLDOM = New System.Xml.XmlDocument
	End Sub
    
	''' <summary>
	''' Rebuilds the element's children from the nested objects. The root's own attributes (ID,
	''' Class, Key and the rest) are left as they are. Children are always written in the order
	''' Instance, RunMode, ErrorStatus, ErrorMessage, Query, and a child is written only when its
	''' nested object is set.
	''' </summary>
	Private Sub GenerateXML()
		Dim objXMLNodes As System.Xml.XmlNodeList
		Dim xmlNextNode As System.Xml.XmlNode
		Dim objNextAttr As System.Xml.XmlAttribute
		Dim objXMLNode As System.Xml.XmlNode
		Dim objXMLNewElement As System.Xml.XmlNode
		InitElement()
		'
		' Remove all of the 'children'
		'
		objXMLNodes = mvarXMLElement.SelectNodes("./*") 'Only Select Nodes and Elements.
		For	Each xmlNextNode In objXMLNodes
			mvarXMLElement.RemoveChild(xmlNextNode)
		Next
		objXMLNodes = Nothing
		'generate <EMR:Instance> node
		If Not (mvareInstance Is Nothing) Then
			'append node to the dom with the specified namespace
			objXMLNewElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
			For	Each objNextAttr In mvareInstance.xmlNode.Attributes
				objXMLNewElement.Attributes.SetNamedItem(objNextAttr.Clone())
			Next objNextAttr
			For	Each objXMLNode In mvareInstance.xmlNode.ChildNodes
				' The nested object's nodes belong to its own XmlDocument, so they must be
				' imported before they can be appended here.
				objXMLNewElement.AppendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
			Next
			objXMLNewElement = Nothing
		End If
		'generate <EMR:RunMode> node
		If Not (mvareRunMode Is Nothing) Then
			'append node to the dom with the specified namespace
			objXMLNewElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
			For	Each objNextAttr In mvareRunMode.xmlNode.Attributes
				objXMLNewElement.Attributes.SetNamedItem(objNextAttr.Clone())
			Next objNextAttr
			For	Each objXMLNode In mvareRunMode.xmlNode.ChildNodes
				objXMLNewElement.AppendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
			Next
			objXMLNewElement = Nothing
		End If
		'generate <EMR:ErrorStatus> node
		If Not (mvareErrorStatus Is Nothing) Then
			'append node to the dom with the specified namespace
			objXMLNewElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
			For	Each objNextAttr In mvareErrorStatus.xmlNode.Attributes
				objXMLNewElement.Attributes.SetNamedItem(objNextAttr.Clone())
			Next objNextAttr
			For	Each objXMLNode In mvareErrorStatus.xmlNode.ChildNodes
				objXMLNewElement.AppendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
			Next
			objXMLNewElement = Nothing
		End If
		'generate <EMR:ErrorMessage> node
		If Not (mvareErrorMessage Is Nothing) Then
			'append node to the dom with the specified namespace
			objXMLNewElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
			For	Each objNextAttr In mvareErrorMessage.xmlNode.Attributes
				objXMLNewElement.Attributes.SetNamedItem(objNextAttr.Clone())
			Next objNextAttr
			For	Each objXMLNode In mvareErrorMessage.xmlNode.ChildNodes
				objXMLNewElement.AppendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
			Next
			objXMLNewElement = Nothing
		End If
		'generate <EMR:Query> node
		If Not (mvareQuery Is Nothing) Then
			'append node to the dom with the specified namespace
			objXMLNewElement = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Query", mvareQuery.ClsNamespace))
			For	Each objNextAttr In mvareQuery.xmlNode.Attributes
				objXMLNewElement.Attributes.SetNamedItem(objNextAttr.Clone())
			Next objNextAttr
			For	Each objXMLNode In mvareQuery.xmlNode.ChildNodes
				objXMLNewElement.AppendChild(mvarXMLDOM.ImportNode(objXMLNode.CloneNode(True), True))
			Next
			objXMLNewElement = Nothing
		End If
		objXMLNode = Nothing
		objNextAttr = Nothing
	End Sub
	
	Private Sub LoadNodes()
		Dim objXMLNode As System.Xml.XmlNode
		Dim objXMLNodes As System.Xml.XmlNodeList
		' Points the class at the imported root so the attribute properties read the loaded
		' values.
		mvarXMLElement = mvarXMLDOM.DocumentElement
		With mvarXMLElement
			'get the values for non-collection object nodes
			'instantiate local objects if required
			'load nested object nodes
			'load <EMR:Instance> node
			objXMLNode = .SelectSingleNode("EMR:Instance", NSManager)
			If (Not objXMLNode Is Nothing) Then
				'create the local object variable if necessary
				If (mvareInstance Is Nothing) Then
					mvareInstance = New xEMRInstance
				End If
				'load the node with the new xml data
				mvareInstance.LoadXMLNode(objXMLNode)
				objXMLNode = Nothing
			Else
				mvareInstance = Nothing
			End If
			'load <EMR:RunMode> node
			objXMLNode = .SelectSingleNode("EMR:RunMode", NSManager)
			If (Not objXMLNode Is Nothing) Then
				'create the local object variable if necessary
				If (mvareRunMode Is Nothing) Then
					mvareRunMode = New xEMRRunMode
				End If
				'load the node with the new xml data
				mvareRunMode.LoadXMLNode(objXMLNode)
				objXMLNode = Nothing
			Else
				mvareRunMode = Nothing
			End If
			'load <EMR:ErrorStatus> node
			objXMLNode = .SelectSingleNode("EMR:ErrorStatus", NSManager)
			If (Not objXMLNode Is Nothing) Then
				'create the local object variable if necessary
				If (mvareErrorStatus Is Nothing) Then
					mvareErrorStatus = New xEMRErrorStatus
				End If
				'load the node with the new xml data
				mvareErrorStatus.LoadXMLNode(objXMLNode)
				objXMLNode = Nothing
			Else
				mvareErrorStatus = Nothing
			End If
			'load <EMR:ErrorMessage> node
			objXMLNode = .SelectSingleNode("EMR:ErrorMessage", NSManager)
			If (Not objXMLNode Is Nothing) Then
				'create the local object variable if necessary
				If (mvareErrorMessage Is Nothing) Then
					mvareErrorMessage = New xEMRErrorMessage
				End If
				'load the node with the new xml data
				mvareErrorMessage.LoadXMLNode(objXMLNode)
				objXMLNode = Nothing
			Else
				mvareErrorMessage = Nothing
			End If
			'load <EMR:Query> node
			objXMLNode = .SelectSingleNode("EMR:Query", NSManager)
			If (Not objXMLNode Is Nothing) Then
				'create the local object variable if necessary
				If (mvareQuery Is Nothing) Then
					mvareQuery = New xEMRQuery
				End If
				'load the node with the new xml data
				mvareQuery.LoadXMLNode(objXMLNode)
				objXMLNode = Nothing
			Else
				mvareQuery = Nothing
			End If
		End With
		objXMLNodes = Nothing
		objXMLNode = Nothing
	End Sub
	
	
	'*****************
	'Generated Object MetoClass ID Property Set/Get
	'*****************
    Public Property aID() 
        Get
            'used when getting a value from the property
            InitElement()
            ' GetAttribute returns an empty string when the attribute is missing, so unset and
            ' empty look the same.
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set
            'used when assigning a value to the property
            InitElement()

            ' The property is untyped, so value is stored as its string form. Setting it also
            ' creates the root if it is missing.
            mvarXMLElement.SetAttribute("ID", value)
        End Set
    End Property
	
	
	
	
	'For Each object optional enumerations Property Set/Get
	'*****************
	'Generated Object MetoClass Class Property Set/Get
	'*****************
    Public Property aClass() 
        Get
            'used when getting a value from the property
            InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set
            'used when assigning a value to the property
            InitElement()
            mvarXMLElement.SetAttribute("Class", value)
        End Set
    End Property
	
	
	
	
	'For Each object optional enumerations Property Set/Get
	'*****************
	'Generated Object MetoClass Alias Property Set/Get
	'*****************
    Public Property aAlias() 
        Get
            'used when getting a value from the property
            InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set
            'used when assigning a value to the property
            InitElement()
            mvarXMLElement.SetAttribute("Alias", value)
        End Set
    End Property
	
	
	
	
	'For Each object optional enumerations Property Set/Get
	'*****************
	'Generated Object MetoClass Key Property Set/Get
	'******************
    Public Property aKey() 
        Get
            'used when getting a value from the property
            InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set
            'used when assigning a value to the property
            InitElement()
            mvarXMLElement.SetAttribute("Key", value)
        End Set
    End Property
	
	
	
	
	'For Each object optional enumerations Property Set/Get
	'*****************
	'Generated Object MetoClass KeyCase Property Set/Get
	'*****************
	Public Property aKeyCase() 
		Get
			'used when getting a value from the property
			InitElement()
			aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
		End Get
		Set 
			'used when assigning a value to the property
			InitElement()
			' The match is exact, so only the four listed spellings pass.
			Select Case value
				Case "Title", "Lower", "Upper", "Mixed"
				' Any other value is still stored below when no error is raised.
				Case Else 
					'check that validations are active and need to be thrown
                    If mvarSTValidations Then
                        ' LocalName is "AddTemplate" here, so the message names that element.
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRAddTemplate.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select
            ' Runs only when the value is valid or when no error was raised above.
            mvarXMLElement.SetAttribute("KeyCase", value)
		End Set
	End Property
	
	
	
	
	'For Each object optional enumerations Property Set/Get
	'*****************
	'Generated Object MetoClass Type Property Set/Get
	'*****************
    Public Property aType() 
        Get
            'used when getting a value from the property
            InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set
            'used when assigning a value to the property
            InitElement()
            mvarXMLElement.SetAttribute("Type", value)
        End Set
    End Property
	
	
	
	
	'For Each object optional enumerations Property Set/Get
	'*****************
	'Generated Object MetoClass Subtype Property Set/Get
	'*****************
    Public Property aSubtype() 
        Get
            'used when getting a value from the property
            InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set
            'used when assigning a value to the property
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", value)
        End Set
    End Property
	
	
	
	
	'For Each object optional enumerations Property Set/Get
	'*****************
	'Generated Object MetoClass href Property Set/Get
	'*****************
	Public Property ahref() 
		Get
			'used when getting a value from the property
			InitElement()
			ahref = mvarXMLElement.GetAttribute("href")
		End Get
		Set 
			'used when assigning a value to the property
			InitElement()
			mvarXMLElement.SetAttribute("href", value)
		End Set
	End Property
	
	
	
	
	'For Each object optional enumerations Property Set/Get
	'*****************
	'Generated Object MetoClass EMR:Instance Property Set/Get
	'*****************
	Public Property eInstance() As xEMRInstance
		Get
			' Reading creates an empty nested object on first use, so merely reading this makes an
			' empty Instance element appear in the next generated XML.
			InitElement()
			If mvareInstance Is Nothing Then
				mvareInstance = New xEMRInstance
			End If
			eInstance = mvareInstance
		End Get
		Set (ByVal value As xEMRInstance)
			InitElement()
			' Setting Nothing drops the Instance element from the next generated XML.
			mvareInstance = value
		End Set
	End Property
	
	
	'*****************
	'Generated Object MetoClass EMR:RunMode Property Set/Get
	'*****************
	Public Property eRunMode() As xEMRRunMode
		Get
			InitElement()
			If mvareRunMode Is Nothing Then
				' As with eInstance, a first read adds an empty RunMode element to later output.
				mvareRunMode = New xEMRRunMode
			End If
			eRunMode = mvareRunMode
		End Get
		Set (ByVal value As xEMRRunMode)
			InitElement()
			mvareRunMode = value
		End Set
	End Property
	
	
	'*****************
	'Generated Object MetoClass EMR:ErrorStatus Property Set/Get
	'*****************
	Public Property eErrorStatus() As xEMRErrorStatus
		Get
			InitElement()
			If mvareErrorStatus Is Nothing Then
				' As with eInstance, a first read adds an empty ErrorStatus element to later
				' output.
				mvareErrorStatus = New xEMRErrorStatus
			End If
			eErrorStatus = mvareErrorStatus
		End Get
		Set (ByVal value As xEMRErrorStatus)
			InitElement()
			mvareErrorStatus = value
		End Set
	End Property
	
	
	'*****************
	'Generated Object MetoClass EMR:ErrorMessage Property Set/Get
	'*****************
	Public Property eErrorMessage() As xEMRErrorMessage
		Get
			InitElement()
			If mvareErrorMessage Is Nothing Then
				' As with eInstance, a first read adds an empty ErrorMessage element to later
				' output.
				mvareErrorMessage = New xEMRErrorMessage
			End If
			eErrorMessage = mvareErrorMessage
		End Get
		Set (ByVal value As xEMRErrorMessage)
			InitElement()
			mvareErrorMessage = value
		End Set
	End Property
	
	
	'*****************
	'Generated Object MetoClass EMR:Query Property Set/Get
	'*****************
	Public Property eQuery() As xEMRQuery
		Get
			InitElement()
			If mvareQuery Is Nothing Then
				' As with eInstance, a first read adds an empty Query element to later output.
				mvareQuery = New xEMRQuery
			End If
			eQuery = mvareQuery
		End Get
		Set (ByVal value As xEMRQuery)
			InitElement()
			mvareQuery = value
		End Set
	End Property
	
	
End Class
