' Wraps one AddPatient XML element in its own in-memory XmlDocument. Its attributes are read and
' written straight on that element, while its six child elements are held as separate child
' objects. Those child objects reach the XML only when xmlNode is read, which calls GenerateXML to
' discard and rebuild the element's children in a fixed order. LoadXMLNode works the other way: it
' imports a copy of a given node as the document root, and LoadNodes then rebuilds the child
' objects from it. The root element is created on first need by InitElement, which is why every
' accessor calls it first.
Imports System
Imports System.Xml


' Begin object xEMRAddPatient
Public Class xEMRAddPatient 
	' Private member variables for attributes
	
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	''' <summary>
	''' Namespace URI for the root element; InitElement pairs it with the schema name below and,
	''' when the prefix is not empty, with that prefix.
	''' </summary>
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	
	' The element corresponding to the root of this Object
	Private mvarXMLElement As XmlElement
	
	' The Document representing this Object
	Private mvarXMLDOM As XmlDocument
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
	''' Creates the root element lazily and only once, because it does nothing while mvarXMLElement
	''' is set. With the constructor's values the qualified name is "EMR:AddPatient"; an empty
	''' prefix would give the bare name "AddPatient".
	''' </summary>
	Private Sub InitElement()
		If mvarXMLElement Is Nothing Then
			If mvarNamespacePrefix = "" Then
				mvarXMLElement = CType(mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace), XmlElement)
			Else
				mvarXMLElement = CType(mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace), XmlElement)
			End If 
			' The new element becomes the document root. This cannot clash with a loaded root,
			' because LoadNodes sets mvarXMLElement to that root, so this branch is skipped.
			mvarXMLDOM.AppendChild(mvarXMLElement)
		End If 
	End Sub
	
	Public ReadOnly Property xmlNode() As XmlElement
		Get
			' Every read rebuilds the child elements from the current child objects, so changes
			' made through ePatientNamespace and the other element properties show up here. Any
			' element children edited directly on the returned node are lost on the next read.
			Call GenerateXML
			xmlNode = mvarXMLElement
		End Get
	End Property
	
	''' <summary>
	''' Replaces the whole document with a deep copy of objXMLNode and rebuilds the child objects
	''' from it. Any exception is swallowed and reported only as False.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
		Try
			With mvarXMLDOM
				If Not .DocumentElement Is Nothing Then
					' A document holds a single root, so the old root must go before the import
					' below.
					.RemoveChild(.DocumentElement)
				End If 
				' Passing Nothing leaves the document with no root; LoadNodes then has no element
				' to query, so the call ends in the Catch and returns False.
				If Not objXMLNode is Nothing Then
					.appendChild(.importNode(objXMLNode, True))
				End If 
				LoadNodes
			End With 
			LoadXMLNode = True
		Catch e as Exception 
			LoadXMLNode = False
		End Try 
	End Function
	
	''' <summary>
	''' The root element is not built here; the first accessor call or xmlNode read creates it
	''' through InitElement.
	''' </summary>
	Public Sub New()
		MyBase.New
		' The document must exist before any accessor runs, because InitElement creates nodes in
		' it.
		InitDOM
		mvarNamespacePrefix = "EMR"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
		mvarClsSchemaName = "AddPatient"
	End Sub
	
	' Init the Document that represents this Object
	Private Sub InitDOM()
		mvarXMLDOM = New XmlDocument
	End Sub
	
	' Generate the XML that represents this object's child objects
	Private Sub GenerateXML()
		Dim colNodes As XmlNodeList
		Dim objNode As XmlNode
		Dim objXMLAttribute As XmlAttribute
		Dim objXMLNode As XmlNode
		
		InitElement
		
		colNodes = mvarXMLElement.selectNodes("./*")
		For	Each objNode in colNodes
			mvarXMLElement.removeChild(objNode)
		Next 
		colNodes = Nothing
		
		
		' Each child object that is set adds one element, and one that is Nothing adds nothing.
		' The output order is always PatientNamespace, Instance, RunMode, ErrorStatus,
		' ErrorMessage, then Query, whatever order the properties were set in.
		If Not mvarePatientNamespace Is Nothing Then
			' The prefix is fixed as "EMR:" here, and the namespace comes from the child object's
			' ClsNamespace, not from this object's mvarNamespacePrefix.
			With mvarXMLElement.appendChild(mvarXMLDOM.createNode(XmlNodeType.Element, "EMR:PatientNamespace", mvarePatientNamespace.ClsNamespace))
				' The child's attributes and deep-cloned child nodes are copied onto the new
				' wrapper element; the child's own root element is not inserted itself.
				For Each objXMLAttribute In mvarePatientNamespace.xmlNode.Attributes
					.Attributes.SetNamedItem(objXMLAttribute.Clone)
				Next
				For Each objXMLNode In mvarePatientNamespace.xmlNode.ChildNodes
					.AppendChild(mvarXMLDOM.importNode(objXMLNode.cloneNode(True), True))
				Next
			End With
		End If 
		
		If Not mvareInstance Is Nothing Then
			With mvarXMLElement.appendChild(mvarXMLDOM.createNode(XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
				For Each objXMLAttribute In mvareInstance.xmlNode.Attributes
					.Attributes.SetNamedItem(objXMLAttribute.Clone)
				Next
				For Each objXMLNode In mvareInstance.xmlNode.ChildNodes
					.AppendChild(mvarXMLDOM.importNode(objXMLNode.cloneNode(True), True))
				Next
			End With
		End If 
		
		If Not mvareRunMode Is Nothing Then
			With mvarXMLElement.appendChild(mvarXMLDOM.createNode(XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
				For Each objXMLAttribute In mvareRunMode.xmlNode.Attributes
					.Attributes.SetNamedItem(objXMLAttribute.Clone)
				Next
				For Each objXMLNode In mvareRunMode.xmlNode.ChildNodes
					.AppendChild(mvarXMLDOM.importNode(objXMLNode.cloneNode(True), True))
				Next
			End With
		End If 
		
		If Not mvareErrorStatus Is Nothing Then
			With mvarXMLElement.appendChild(mvarXMLDOM.createNode(XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
				For Each objXMLAttribute In mvareErrorStatus.xmlNode.Attributes
					.Attributes.SetNamedItem(objXMLAttribute.Clone)
				Next
				For Each objXMLNode In mvareErrorStatus.xmlNode.ChildNodes
					.AppendChild(mvarXMLDOM.importNode(objXMLNode.cloneNode(True), True))
				Next
			End With
		End If 
		
		If Not mvareErrorMessage Is Nothing Then
			With mvarXMLElement.appendChild(mvarXMLDOM.createNode(XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
				For Each objXMLAttribute In mvareErrorMessage.xmlNode.Attributes
					.Attributes.SetNamedItem(objXMLAttribute.Clone)
				Next
				For Each objXMLNode In mvareErrorMessage.xmlNode.ChildNodes
					.AppendChild(mvarXMLDOM.importNode(objXMLNode.cloneNode(True), True))
				Next
			End With
		End If 
		
		If Not mvareQuery Is Nothing Then
			With mvarXMLElement.appendChild(mvarXMLDOM.createNode(XmlNodeType.Element, "EMR:Query", mvareQuery.ClsNamespace))
				For Each objXMLAttribute In mvareQuery.xmlNode.Attributes
					.Attributes.SetNamedItem(objXMLAttribute.Clone)
				Next
				For Each objXMLNode In mvareQuery.xmlNode.ChildNodes
					.AppendChild(mvarXMLDOM.importNode(objXMLNode.cloneNode(True), True))
				Next
			End With
		End If 
		
		objXMLNode = Nothing
		objXMLAttribute = Nothing
	End Sub
	
	Private Sub LoadNodes()
		Dim colNodes As XmlNodeList
		Dim objNode As XmlNode
		Dim objXMLElement As XmlElement
		
		' After a load the root is the imported node, so later accessors and GenerateXML work on
		' it.
		mvarXMLElement = mvarXMLDOM.DocumentElement
		objXMLElement = mvarXMLElement
		' Only the first matching PatientNamespace child is loaded; any further ones with that
		' name are ignored and are dropped when GenerateXML next runs.
		objNode = objXMLElement.selectSingleNode("EMR:PatientNamespace", NSManager)
		If Not objNode Is Nothing Then
			' An existing child object is reused and reloaded rather than replaced, so references
			' handed out earlier by ePatientNamespace stay live.
			If mvarePatientNamespace Is Nothing Then
				mvarePatientNamespace = New xEMRPatientNamespace 
			End If
			mvarePatientNamespace.LoadXMLNode(objNode)
			objNode = Nothing
		Else
			' Clearing the field when the element is absent keeps the object in step with the
			' loaded XML, so the next GenerateXML emits no PatientNamespace. The five blocks that
			' follow apply the same rule to their own elements.
			mvarePatientNamespace = Nothing
		End If 
		objNode = objXMLElement.selectSingleNode("EMR:Instance", NSManager)
		If Not objNode Is Nothing Then
			If mvareInstance Is Nothing Then
				mvareInstance = New xEMRInstance 
			End If
			mvareInstance.LoadXMLNode(objNode)
			objNode = Nothing
		Else
			mvareInstance = Nothing
		End If 
		objNode = objXMLElement.selectSingleNode("EMR:RunMode", NSManager)
		If Not objNode Is Nothing Then
			If mvareRunMode Is Nothing Then
				mvareRunMode = New xEMRRunMode 
			End If
			mvareRunMode.LoadXMLNode(objNode)
			objNode = Nothing
		Else
			mvareRunMode = Nothing
		End If 
		objNode = objXMLElement.selectSingleNode("EMR:ErrorStatus", NSManager)
		If Not objNode Is Nothing Then
			If mvareErrorStatus Is Nothing Then
				mvareErrorStatus = New xEMRErrorStatus 
			End If
			mvareErrorStatus.LoadXMLNode(objNode)
			objNode = Nothing
		Else
			mvareErrorStatus = Nothing
		End If 
		objNode = objXMLElement.selectSingleNode("EMR:ErrorMessage", NSManager)
		If Not objNode Is Nothing Then
			If mvareErrorMessage Is Nothing Then
				mvareErrorMessage = New xEMRErrorMessage 
			End If
			mvareErrorMessage.LoadXMLNode(objNode)
			objNode = Nothing
		Else
			mvareErrorMessage = Nothing
		End If 
		objNode = objXMLElement.selectSingleNode("EMR:Query", NSManager)
		If Not objNode Is Nothing Then
			If mvareQuery Is Nothing Then
				mvareQuery = New xEMRQuery 
			End If
			mvareQuery.LoadXMLNode(objNode)
			objNode = Nothing
		Else
			mvareQuery = Nothing
		End If 
		objXMLElement = Nothing
		colNodes = Nothing
		objNode = Nothing
	End Sub
	
	' Begin attribute ID of element AddPatient
	Public Property aID() As Object
		Get
			InitElement
			' GetAttribute gives an empty string, not Nothing, when the attribute is missing, so a
			' missing ID and an empty one read the same. The other attribute properties behave
			' alike.
			aID = mvarXMLElement.getAttribute("ID")
		End Get
		
		Set
			InitElement
			' The attribute is created if absent and overwritten if present.
			mvarXMLElement.setAttribute("ID", value)
		End Set
	End Property
	
	' End attribute ID of element AddPatient
	
	' Begin attribute Class of element AddPatient
	Public Property aClass() As Object
		Get
			InitElement
			aClass = mvarXMLElement.getAttribute("Class")
		End Get
		
		Set
			InitElement
			mvarXMLElement.setAttribute("Class", value)
		End Set
	End Property
	
	' End attribute Class of element AddPatient
	
	' Begin attribute Alias of element AddPatient
	Public Property aAlias() As Object
		Get
			InitElement
			aAlias = mvarXMLElement.getAttribute("Alias")
		End Get
		
		Set
			InitElement
			mvarXMLElement.setAttribute("Alias", value)
		End Set
	End Property
	
	' End attribute Alias of element AddPatient
	
	' Begin attribute Key of element AddPatient
	Public Property aKey() As Object
		Get
			InitElement
			aKey = mvarXMLElement.getAttribute("Key")
		End Get
		
		Set
			InitElement
			mvarXMLElement.setAttribute("Key", value)
		End Set
	End Property
	
	' End attribute Key of element AddPatient
	
	' Begin attribute KeyCase of element AddPatient
	Public Property aKeyCase() As Object
		Get
			InitElement
			aKeyCase = mvarXMLElement.getAttribute("KeyCase")
		End Get
		
		Set
			InitElement
			' Only "Title", "Lower", "Upper" and "Mixed" pass without a check; their empty Case
			' branches just skip the Case Else.
			Select Case value
				Case "Title" 
				Case "Lower" 
				Case "Upper" 
				Case "Mixed" 
				Case Else
					' Other values raise an error only when mvarSTValidations is true. Otherwise,
					' for example with "Camel", no error is raised and the value is still written
					' below.
					If mvarSTValidations Then
						Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRAddPatient.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.localName)
					End If
			End Select
			' Reached for every accepted value, and also for rejected ones when no error was
			' raised.
			mvarXMLElement.setAttribute("KeyCase", value)
		End Set
	End Property
	
	' End attribute KeyCase of element AddPatient
	
	' Begin attribute Type of element AddPatient
	Public Property aType() As Object
		Get
			InitElement
			aType = mvarXMLElement.getAttribute("Type")
		End Get
		
		Set
			InitElement
			mvarXMLElement.setAttribute("Type", value)
		End Set
	End Property
	
	' End attribute Type of element AddPatient
	
	' Begin attribute Subtype of element AddPatient
	Public Property aSubtype() As Object
		Get
			InitElement
			aSubtype = mvarXMLElement.getAttribute("Subtype")
		End Get
		
		Set
			InitElement
			mvarXMLElement.setAttribute("Subtype", value)
		End Set
	End Property
	
	' End attribute Subtype of element AddPatient
	
	' Begin attribute href of element AddPatient
	Public Property ahref() As Object
		Get
			InitElement
			ahref = mvarXMLElement.getAttribute("href")
		End Get
		
		Set
			InitElement
			mvarXMLElement.setAttribute("href", value)
		End Set
	End Property
	
	' End attribute href of element AddPatient
	
	
	' Begin member variable for element PatientNamespace
	Private mvarePatientNamespace As xEMRPatientNamespace
	Public Property ePatientNamespace() As xEMRPatientNamespace
		Get
			' The getter never returns Nothing: it creates an empty child object on first read.
			' Merely reading the property therefore makes an empty PatientNamespace element appear
			' at the next GenerateXML. The other element getters below work the same way.
			InitElement
			If mvarePatientNamespace Is Nothing Then
				mvarePatientNamespace = New xEMRPatientNamespace
			End If 
			ePatientNamespace = mvarePatientNamespace
		End Get
		Set
			InitElement
			' The reference is stored as given, with no copy. Assigning Nothing removes the
			' element from the next generated XML, and later changes to the assigned object show
			' up at the next xmlNode read.
			mvarePatientNamespace = value
		End Set
	End Property
	' End member variable for PatientNamespace
	
	' Begin member variable for element Instance
	Private mvareInstance As xEMRInstance
	Public Property eInstance() As xEMRInstance
		Get
			InitElement
			If mvareInstance Is Nothing Then
				mvareInstance = New xEMRInstance
			End If 
			eInstance = mvareInstance
		End Get
		Set
			InitElement
			' Same rule as ePatientNamespace: a stored reference, with Nothing dropping the
			' Instance element at the next rebuild.
			mvareInstance = value
		End Set
	End Property
	' End member variable for Instance
	
	' Begin member variable for element RunMode
	Private mvareRunMode As xEMRRunMode
	Public Property eRunMode() As xEMRRunMode
		Get
			InitElement
			If mvareRunMode Is Nothing Then
				mvareRunMode = New xEMRRunMode
			End If 
			eRunMode = mvareRunMode
		End Get
		Set
			InitElement
			mvareRunMode = value
		End Set
	End Property
	' End member variable for RunMode
	
	' Begin member variable for element ErrorStatus
	Private mvareErrorStatus As xEMRErrorStatus
	Public Property eErrorStatus() As xEMRErrorStatus
		Get
			InitElement
			If mvareErrorStatus Is Nothing Then
				mvareErrorStatus = New xEMRErrorStatus
			End If 
			eErrorStatus = mvareErrorStatus
		End Get
		Set
			InitElement
			' Setting Nothing removes ErrorStatus from the generated XML, but reading eErrorStatus
			' afterwards brings back an empty one.
			mvareErrorStatus = value
		End Set
	End Property
	' End member variable for ErrorStatus
	
	' Begin member variable for element ErrorMessage
	Private mvareErrorMessage As xEMRErrorMessage
	Public Property eErrorMessage() As xEMRErrorMessage
		Get
			InitElement
			If mvareErrorMessage Is Nothing Then
				mvareErrorMessage = New xEMRErrorMessage
			End If 
			eErrorMessage = mvareErrorMessage
		End Get
		Set
			InitElement
			mvareErrorMessage = value
		End Set
	End Property
	' End member variable for ErrorMessage
	
	' Begin member variable for element Query
	Private mvareQuery As xEMRQuery
	Public Property eQuery() As xEMRQuery
		Get
			InitElement
			If mvareQuery Is Nothing Then
				mvareQuery = New xEMRQuery
			End If 
			eQuery = mvareQuery
		End Get
		Set
			InitElement
			' The last element in GenerateXML's output order, so a Query element always comes
			' after any ErrorMessage.
			mvareQuery = value
		End Set
	End Property
	' End member variable for Query
	
End Class
' End object xEMRAddPatient
