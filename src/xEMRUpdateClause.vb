' Models one UpdateClause XML element held in a private XmlDocument, with its attributes read and
' written directly on that element and up to seven optional child objects kept as fields. Reading
' xmlNode calls GenerateXML, which rebuilds the element's child elements from whichever child
' fields are set, in a fixed order. LoadXMLNode goes the other way: it copies an incoming node
' into the document, and LoadNodes hands each matching child element to a child object.
' InitElement creates the root lazily, and every attribute and child accessor calls it first, so
' the element exists before it is touched. Option Strict Off lets the Object-typed attribute
' values convert to strings at run time.
Option Strict Off
Option Explicit On

Public Class xEMRUpdateClause
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	''' <summary>
	''' Root element of mvarXMLDOM; it stays Nothing until InitElement creates it or LoadNodes takes
	''' the loaded document element, and every attribute property reads and writes it.
	''' </summary>
	Private mvarXMLElement As System.Xml.XmlElement
	Private mvarXMLDOM As System.Xml.XmlDocument
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer
	''' <summary>
	''' One field per optional child element: GenerateXML skips a field left Nothing, and LoadNodes
	''' sets a field to Nothing when its element is missing from loaded XML.
	''' </summary>
	Private mvareNameNew As xEMRNameNew
	Private mvareProcedureNew As xEMRProcedureNew
	Private mvareInstance As xEMRInstance
	Private mvareRunMode As xEMRRunMode
	Private mvareErrorStatus As xEMRErrorStatus
	Private mvareErrorMessage As xEMRErrorMessage
	Private mvareQuery As xEMRQuery
	'**************************************************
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
	''' With prefix "EMR" and schema name "UpdateClause", the qualified name is "EMR:UpdateClause"
	''' in mvarClsNamespace, and an empty prefix gives an unprefixed name in the same namespace. A
	''' document may hold only one element, so this relies on mvarXMLElement being Nothing exactly
	''' when the document has none; LoadNodes keeps the two in step by reading DocumentElement.
	''' </summary>
	Private Sub InitElement()
		'**************************************************
		If (mvarXMLElement Is Nothing) Then
			If mvarNamespacePrefix = "" Then
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
			Else
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
			End If
			mvarXMLDOM.AppendChild(mvarXMLElement)
		End If
	End Sub
	
	''' <summary>
	''' Each read discards and recreates the child elements before returning the live root, so child
	''' elements obtained from an earlier read are detached from it afterward.
	''' </summary>
	Public ReadOnly Property xmlNode() As System.Xml.XmlElement
		Get
			'**************************************************
			GenerateXML()
			xmlNode = mvarXMLElement
		End Get
	End Property
	
	''' <summary>
	''' The old root is removed before the import because a document holds only one element.
	''' ImportNode with deep True copies the node and its subtree into this document, leaving the
	''' caller's node unchanged. Passing Nothing leaves the document empty, so LoadNodes sets
	''' mvarXMLElement to Nothing and its first lookup raises, giving False; the next accessor then
	''' builds a fresh root. Any other exception, including one from a child's loading, also yields
	''' False, possibly after the old root is already gone.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
		'**************************************************
		Try
			With mvarXMLDOM
				If Not (.DocumentElement Is Nothing) Then
					.RemoveChild(.DocumentElement)
				End If
				If Not (objXMLNode Is Nothing) Then
					.AppendChild(.ImportNode(objXMLNode, True))
				End If
				LoadNodes()
			End With
			LoadXMLNode = True
		Catch ex As Exception
			LoadXMLNode = False
		End Try
	End Function
	
	''' <summary>
	''' InitDOM must run before anything touches mvarXMLDOM; the root element itself is built later,
	''' on first use, by InitElement.
	''' </summary>
	Public Sub New()
		'************************************************
		Call InitDOM()
		' The prefix only shapes the root's name; GenerateXML and LoadNodes spell the "EMR:"
		' prefix of child elements themselves.
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "UpdateClause"
		
	End Sub
	
	Private Sub InitDOM()
		'**************************************************
		mvarXMLDOM = New System.Xml.XmlDocument
	End Sub
	
	Private Sub GenerateXML()
		'**************************************************
		Dim objNode As System.Xml.XmlNode
		Dim objCloneNode As System.Xml.XmlNode
		Dim objAttribute As System.Xml.XmlAttribute
		Dim objNL As System.Xml.XmlNodeList

		Call InitElement()
		objNL = mvarXMLElement.SelectNodes("./*")

		For	Each objNode In objNL
			mvarXMLElement.RemoveChild(objNode)
		Next 
		objNL = Nothing

		' Blocks run in the order NameNew, ProcedureNew, Instance, RunMode, ErrorStatus,
		' ErrorMessage, Query, which fixes the order of child elements in the output. Each block
		' creates a fresh element in this document, named with "EMR:" and the child's
		' ClsNamespace. It then copies the child root's attributes and contents onto that element
		' rather than importing the child's root, so the element name comes from here, not from
		' the child.
		If Not (mvareNameNew Is Nothing) Then
			With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:NameNew", mvareNameNew.ClsNamespace))
				For	Each objAttribute In mvareNameNew.xmlNode.Attributes
					.Attributes.SetNamedItem(objAttribute.Clone)
				Next 
				For Each objCloneNode In mvareNameNew.xmlNode.ChildNodes
					' Cloning first in the child's own document, then importing the clone, leaves
					' the child's XML untouched.
					.AppendChild(mvarXMLDOM.ImportNode(objCloneNode.CloneNode(True), True))
				Next 
			End With
		End If

		If Not (mvareProcedureNew Is Nothing) Then
			With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ProcedureNew", mvareProcedureNew.ClsNamespace))
				For	Each objAttribute In mvareProcedureNew.xmlNode.Attributes
					.Attributes.SetNamedItem(objAttribute.Clone)
				Next 
				For Each objCloneNode In mvareProcedureNew.xmlNode.ChildNodes
					.AppendChild(mvarXMLDOM.ImportNode(objCloneNode.CloneNode(True), True))
				Next 
			End With
		End If

		If Not (mvareInstance Is Nothing) Then
			With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
				For	Each objAttribute In mvareInstance.xmlNode.Attributes
					.Attributes.SetNamedItem(objAttribute.Clone)
				Next 
				For Each objCloneNode In mvareInstance.xmlNode.ChildNodes
					.AppendChild(mvarXMLDOM.ImportNode(objCloneNode.CloneNode(True), True))
				Next 
			End With
		End If

		If Not (mvareRunMode Is Nothing) Then
			With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
				For	Each objAttribute In mvareRunMode.xmlNode.Attributes
					.Attributes.SetNamedItem(objAttribute.Clone)
				Next 
				For Each objCloneNode In mvareRunMode.xmlNode.ChildNodes
					.AppendChild(mvarXMLDOM.ImportNode(objCloneNode.CloneNode(True), True))
				Next 
			End With
		End If

		If Not (mvareErrorStatus Is Nothing) Then
			With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
				For	Each objAttribute In mvareErrorStatus.xmlNode.Attributes
					.Attributes.SetNamedItem(objAttribute.Clone)
				Next 
				For Each objCloneNode In mvareErrorStatus.xmlNode.ChildNodes
					.AppendChild(mvarXMLDOM.ImportNode(objCloneNode.CloneNode(True), True))
				Next 
			End With
		End If

		If Not (mvareErrorMessage Is Nothing) Then
			With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
				For	Each objAttribute In mvareErrorMessage.xmlNode.Attributes
					.Attributes.SetNamedItem(objAttribute.Clone)
				Next 
				For Each objCloneNode In mvareErrorMessage.xmlNode.ChildNodes
					.AppendChild(mvarXMLDOM.ImportNode(objCloneNode.CloneNode(True), True))
				Next 
			End With
		End If

		If Not (mvareQuery Is Nothing) Then
			With mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "EMR:Query", mvareQuery.ClsNamespace))
				For	Each objAttribute In mvareQuery.xmlNode.Attributes
					.Attributes.SetNamedItem(objAttribute.Clone)
				Next 
				For Each objCloneNode In mvareQuery.xmlNode.ChildNodes
					.AppendChild(mvarXMLDOM.ImportNode(objCloneNode.CloneNode(True), True))
				Next 
			End With
		End If
		objCloneNode = Nothing
		objAttribute = Nothing
	End Sub
	
	''' <summary>
	''' Reuses child objects that already exist instead of replacing them. A child absent from the
	''' loaded XML drops its earlier object and is not written by GenerateXML. Only the first
	''' match of each child name is read.
	''' </summary>
	Private Sub LoadNodes()
		'*******************************************************
		Dim objElement As System.Xml.XmlElement
		Dim objNode As System.Xml.XmlNode
		Dim objNL As System.Xml.XmlNodeList

		' The loaded document element becomes the root whatever its name, so later attribute reads
		' and GenerateXML act on it directly.
		mvarXMLElement = mvarXMLDOM.DocumentElement
		With mvarXMLElement
			' The "EMR" prefix here is resolved through NSManager, not mvarNamespacePrefix, and
			' the path only matches direct children. Because an existing child is reloaded in
			' place, a caller holding the object from eNameNew sees the new content.
			objNode = .SelectSingleNode("EMR:NameNew", NSManager)
			If Not (objNode Is Nothing) Then
				If mvareNameNew Is Nothing Then
					mvareNameNew = New xEMRNameNew
				End If
				Call mvareNameNew.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareNameNew = Nothing
			End If
			objNode = .SelectSingleNode("EMR:ProcedureNew", NSManager)
			If Not (objNode Is Nothing) Then
				If mvareProcedureNew Is Nothing Then
					mvareProcedureNew = New xEMRProcedureNew
				End If
				Call mvareProcedureNew.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareProcedureNew = Nothing
			End If
			objNode = .SelectSingleNode("EMR:Instance", NSManager)
			If Not (objNode Is Nothing) Then
				If mvareInstance Is Nothing Then
					mvareInstance = New xEMRInstance
				End If
				Call mvareInstance.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareInstance = Nothing
			End If
			objNode = .SelectSingleNode("EMR:RunMode", NSManager)
			If Not (objNode Is Nothing) Then
				If mvareRunMode Is Nothing Then
					mvareRunMode = New xEMRRunMode
				End If
				Call mvareRunMode.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareRunMode = Nothing
			End If
			objNode = .SelectSingleNode("EMR:ErrorStatus", NSManager)
			If Not (objNode Is Nothing) Then
				If mvareErrorStatus Is Nothing Then
					mvareErrorStatus = New xEMRErrorStatus
				End If
				Call mvareErrorStatus.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareErrorStatus = Nothing
			End If
			objNode = .SelectSingleNode("EMR:ErrorMessage", NSManager)
			If Not (objNode Is Nothing) Then
				If mvareErrorMessage Is Nothing Then
					mvareErrorMessage = New xEMRErrorMessage
				End If
				Call mvareErrorMessage.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareErrorMessage = Nothing
			End If
			objNode = .SelectSingleNode("EMR:Query", NSManager)
			If Not (objNode Is Nothing) Then
				If mvareQuery Is Nothing Then
					mvareQuery = New xEMRQuery
				End If
				Call mvareQuery.LoadXMLNode(objNode)
				objNode = Nothing
			Else
				mvareQuery = Nothing
			End If

		End With
		objElement = Nothing
		objNL = Nothing
		objNode = Nothing
	End Sub
	
	''' <summary>
	''' GetAttribute returns an empty string when the attribute is absent, so a never-set ID reads
	''' as "". The setter passes the Object value to SetAttribute through late-bound conversion to
	''' String.
	''' </summary>
	Public Property aID() As Object
		Get
			'**************************************************
			InitElement() 
			aID = mvarXMLElement.GetAttribute("ID")
		End Get
		Set(ByVal Value As Object)
			'**************************************************
			InitElement() 
			mvarXMLElement.SetAttribute("ID", Value)
		End Set
	End Property
	Public Property aClass() As Object
		Get
			'**************************************************
			InitElement() 
			aClass = mvarXMLElement.GetAttribute("Class")
		End Get
		Set(ByVal Value As Object)
			'**************************************************
			InitElement() 
			mvarXMLElement.SetAttribute("Class", Value)
		End Set
	End Property
	Public Property aAlias() As Object
		Get
			'**************************************************
			InitElement() 
			aAlias = mvarXMLElement.GetAttribute("Alias")
		End Get
		Set(ByVal Value As Object)
			'**************************************************
			InitElement() 
			mvarXMLElement.SetAttribute("Alias", Value)
		End Set
	End Property
	Public Property aKey() As Object
		Get
			'**************************************************
			InitElement() 
			aKey = mvarXMLElement.GetAttribute("Key")
		End Get
		Set(ByVal Value As Object)
			'**************************************************
			InitElement() 
			mvarXMLElement.SetAttribute("Key", Value)
		End Set
	End Property
	Public Property aKeyCase() As Object
		Get
			'**************************************************
			InitElement() 
			aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
		End Get
		Set(ByVal Value As Object)
			'**************************************************
			InitElement() 
			' The four cases listed are the accepted values. Any other value raises only when
			' mvarSTValidations is true; otherwise it is written anyway, so "Sideways" is stored
			' as is when validation is off.
			Select Case Value 
				'Title
				Case "Title"
				'Lower
				Case "Lower"
				'Upper
				Case "Upper"
				'Mixed
				Case "Mixed"
				Case Else
					If mvarSTValidations Then
						' Raising here skips the SetAttribute below, so the previous KeyCase value
						' stays on the element.
						Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRUpdateClause.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName, Nothing, Nothing)
					End If
			End Select
			mvarXMLElement.SetAttribute("KeyCase", Value)
		End Set
	End Property
	Public Property aType() As Object
		Get
			'**************************************************
			InitElement() 
			aType = mvarXMLElement.GetAttribute("Type")
		End Get
		Set(ByVal Value As Object)
			'**************************************************
			InitElement() 
			mvarXMLElement.SetAttribute("Type", Value)
		End Set
	End Property
	Public Property aSubtype() As Object
		Get
			'**************************************************
			InitElement() 
			aSubtype = mvarXMLElement.GetAttribute("Subtype")
		End Get
		Set(ByVal Value As Object)
			'**************************************************
			InitElement() 
			mvarXMLElement.SetAttribute("Subtype", Value)
		End Set
	End Property
	''' <summary>
	''' Like the other attributes here, href is written under its plain name with no namespace, via
	''' SetAttribute's name-only form.
	''' </summary>
	Public Property ahref() As Object
		Get
			'**************************************************
			InitElement() 
			ahref = mvarXMLElement.GetAttribute("href")
		End Get
		Set(ByVal Value As Object)
			'**************************************************
			InitElement() 
			mvarXMLElement.SetAttribute("href", Value)
		End Set
	End Property
	''' <summary>
	''' Reading creates and keeps an empty child when none is set, so merely reading this property
	''' makes the next GenerateXML emit an EMR:NameNew element. The setter stores the given
	''' reference itself, and setting Nothing drops the element from the next generated XML.
	''' </summary>
	Public Property eNameNew() As xEMRNameNew
		Get
			'**************************************************
			InitElement()
			If mvareNameNew Is Nothing Then
				mvareNameNew = New xEMRNameNew
			End If
			eNameNew = mvareNameNew
		End Get
		Set(ByVal Value As xEMRNameNew)
			'**************************************************
			InitElement()
			mvareNameNew = Value
		End Set
	End Property
	''' <summary>
	''' As with eNameNew, reading alone is enough to put an empty EMR:ProcedureNew into the
	''' generated XML.
	''' </summary>
	Public Property eProcedureNew() As xEMRProcedureNew
		Get
			'**************************************************
			InitElement()
			If mvareProcedureNew Is Nothing Then
				mvareProcedureNew = New xEMRProcedureNew
			End If
			eProcedureNew = mvareProcedureNew
		End Get
		Set(ByVal Value As xEMRProcedureNew)
			'**************************************************
			InitElement()
			mvareProcedureNew = Value
		End Set
	End Property
	Public Property eInstance() As xEMRInstance
		Get
			'**************************************************
			InitElement()
			If mvareInstance Is Nothing Then
				mvareInstance = New xEMRInstance
			End If
			eInstance = mvareInstance
		End Get
		Set(ByVal Value As xEMRInstance)
			'**************************************************
			InitElement()
			mvareInstance = Value
		End Set
	End Property
	''' <summary>
	''' Getting eRunMode to inspect it also commits an EMR:RunMode element to the output, since the
	''' created object is kept.
	''' </summary>
	Public Property eRunMode() As xEMRRunMode
		Get
			'**************************************************
			InitElement()
			If mvareRunMode Is Nothing Then
				mvareRunMode = New xEMRRunMode
			End If
			eRunMode = mvareRunMode
		End Get
		Set(ByVal Value As xEMRRunMode)
			'**************************************************
			InitElement()
			mvareRunMode = Value
		End Set
	End Property
	Public Property eErrorStatus() As xEMRErrorStatus
		Get
			'**************************************************
			InitElement()
			If mvareErrorStatus Is Nothing Then
				mvareErrorStatus = New xEMRErrorStatus
			End If
			eErrorStatus = mvareErrorStatus
		End Get
		Set(ByVal Value As xEMRErrorStatus)
			'**************************************************
			InitElement()
			mvareErrorStatus = Value
		End Set
	End Property
	''' <summary>
	''' Assigning Nothing here is the way to remove EMR:ErrorMessage from the output after it was
	''' loaded or created.
	''' </summary>
	Public Property eErrorMessage() As xEMRErrorMessage
		Get
			'**************************************************
			InitElement()
			If mvareErrorMessage Is Nothing Then
				mvareErrorMessage = New xEMRErrorMessage
			End If
			eErrorMessage = mvareErrorMessage
		End Get
		Set(ByVal Value As xEMRErrorMessage)
			'**************************************************
			InitElement()
			mvareErrorMessage = Value
		End Set
	End Property
	''' <summary>
	''' The Query child follows the same lazy creation, and GenerateXML writes it last among the
	''' children.
	''' </summary>
	Public Property eQuery() As xEMRQuery
		Get
			'**************************************************
			InitElement()
			If mvareQuery Is Nothing Then
				mvareQuery = New xEMRQuery
			End If
			eQuery = mvareQuery
		End Get
		Set(ByVal Value As xEMRQuery)
			'**************************************************
			InitElement()
			mvareQuery = Value
		End Set
	End Property
End Class
