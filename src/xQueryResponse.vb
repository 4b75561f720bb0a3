Option Strict Off
Option Explicit On

Imports System.Xml
''' <summary>
''' Wraps one Response element in the Query namespace inside a private XmlDocument, holding each
''' child element as its own object and serializing them on demand.
''' </summary>
Public Class xQueryResponse

	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	Private mvarXMLElement As XmlElement
	Private mvarXMLDOM As XmlDocument

	Private mvarIsEmpty As Boolean
	Private iStatus As Integer

	'class level member variables for child classes

	'child class for Element objects in the Query namespace
	Private mvareType As xQueryType
	Private mvareGetRecords As xQueryGetRecords
	Private mvareTotalRecords As xQueryTotalRecords
	Private mvareResultRecords As xQueryResultRecords
	Private mvareStart As xQueryStart
	Private mvarePage As xQueryPage
	Private mvareBeginDate As xQueryBeginDate
	Private mvareEndDate As xQueryEndDate
	Private mvareSeeds As xQuerySeeds


	Public ReadOnly Property ClsNamespace As String
		Get
			ClsNamespace = mvarClsNamespace
		End Get
	End Property

	Public ReadOnly Property NamespacePrefix As String
		Get
			NamespacePrefix = mvarNamespacePrefix
		End Get
	End Property

	''' <summary>
	''' Creates the root element once and makes it the document element. The Nothing check
	''' matters because a second root cannot be appended to the same document. With an empty
	''' prefix, the element is created unqualified in the class namespace.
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
	''' Each read rebuilds the children from the child objects, so edits made directly to child
	''' elements of the returned element are lost on the next read.
	''' </summary>
	Public ReadOnly Property xmlNode As XmlElement
		Get
			GenerateXML()
			xmlNode = mvarXMLElement

		End Get

	End Property

	''' <summary>
	''' Works on a copy, so the caller's node is never attached to this document. Any exception
	''' yields False rather than being thrown, and by then the previous root may already be
	''' gone.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
		'load this object with the data contained in objXMLNode
		Dim e As Exception
		Dim objTempDOM As XmlDocument
		Try
			' This is the same document as mvarXMLDOM, not a scratch copy; clearing the
			' variable later does not discard it.
			objTempDOM = mvarXMLDOM
			If objTempDOM.DocumentElement IsNot Nothing Then
				' A document holds only one root element, so the old one must go before the
				' imported copy is appended.
				objTempDOM.RemoveChild(objTempDOM.DocumentElement)
			End If
			' With Nothing, the document is left without a root and LoadNodes then throws, so
			' the function returns False.
			If Not objXMLNode Is Nothing Then
				objTempDOM.AppendChild(objTempDOM.ImportNode(objXMLNode, True))
			End If
			LoadNodes()
			objTempDOM = Nothing
			LoadXMLNode = True
		Catch e
			LoadXMLNode = False
		End Try
	End Function

	'methods
	Public Sub New()
		Call InitDOM()

		mvarNamespacePrefix = "Query"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/"
		mvarClsSchemaName = "Response"
	End Sub

	Private Sub InitDOM()
		mvarXMLDOM = New XmlDocument()
	End Sub

	''' <summary>
	''' Rebuilds every child element from the held child objects, in this fixed order from Type
	''' to Seeds, whatever order they were loaded in. Only element children are removed, so
	''' attributes set through the a-properties survive each rebuild.
	''' </summary>
	Private Sub GenerateXML()
		Dim objNodeList As XmlNodeList
		Dim objNode As XmlNode
		Dim objAttribute As XmlAttribute
		Dim objSubNode As XmlNode
		Dim objImportedNode As XmlNode

		InitElement()

		'remove all current child nodes
		objNodeList = mvarXMLElement.SelectNodes("./*")
		' Removes only element children of the root; text and attribute nodes are not selected
		' by this path.
		For Each objNode In objNodeList
			mvarXMLElement.RemoveChild(objNode)
		Next
		objNodeList = Nothing

		'append child elements of Element type
		If Not mvareType Is Nothing Then
			' The child name always uses the Query prefix, even if NamespacePrefix differs,
			' but the namespace comes from the child object.
			objSubNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "Query:Type", mvareType.ClsNamespace))

			' NOTE: a bug in the XMLDOM requires us to copy-clone
			' the attribute prior to assigning it a parent of
			' a different owner document (the bug generates a new
			' namespace definition with a dummy prefix)
			For Each objAttribute In mvareType.xmlNode.Attributes
				objSubNode.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareType.xmlNode.ChildNodes
				' The child nodes belong to the child object's own document, so they must be
				' imported before they can be appended here.
				objImportedNode = mvarXMLDOM.ImportNode(objNode.CloneNode(True), True)
				objSubNode.AppendChild(objImportedNode)
			Next
			objSubNode = Nothing
		End If
		If Not mvareGetRecords Is Nothing Then
			objSubNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "Query:GetRecords", mvareGetRecords.ClsNamespace))

			' NOTE: a bug in the XMLDOM requires us to copy-clone
			' the attribute prior to assigning it a parent of
			' a different owner document (the bug generates a new
			' namespace definition with a dummy prefix)
			For Each objAttribute In mvareGetRecords.xmlNode.Attributes
				objSubNode.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareGetRecords.xmlNode.ChildNodes
				objImportedNode = mvarXMLDOM.ImportNode(objNode.CloneNode(True), True)
				objSubNode.AppendChild(objImportedNode)
			Next
			objSubNode = Nothing
		End If
		If Not mvareTotalRecords Is Nothing Then
			objSubNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "Query:TotalRecords", mvareTotalRecords.ClsNamespace))

			' NOTE: a bug in the XMLDOM requires us to copy-clone
			' the attribute prior to assigning it a parent of
			' a different owner document (the bug generates a new
			' namespace definition with a dummy prefix)
			For Each objAttribute In mvareTotalRecords.xmlNode.Attributes
				objSubNode.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareTotalRecords.xmlNode.ChildNodes
				objImportedNode = mvarXMLDOM.ImportNode(objNode.CloneNode(True), True)
				objSubNode.AppendChild(objImportedNode)
			Next
			objSubNode = Nothing
		End If
		If Not mvareResultRecords Is Nothing Then
			objSubNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "Query:ResultRecords", mvareResultRecords.ClsNamespace))

			' NOTE: a bug in the XMLDOM requires us to copy-clone
			' the attribute prior to assigning it a parent of
			' a different owner document (the bug generates a new
			' namespace definition with a dummy prefix)
			For Each objAttribute In mvareResultRecords.xmlNode.Attributes
				objSubNode.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareResultRecords.xmlNode.ChildNodes
				objImportedNode = mvarXMLDOM.ImportNode(objNode.CloneNode(True), True)
				objSubNode.AppendChild(objImportedNode)
			Next
			objSubNode = Nothing
		End If
		If Not mvareStart Is Nothing Then
			objSubNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "Query:Start", mvareStart.ClsNamespace))

			' NOTE: a bug in the XMLDOM requires us to copy-clone
			' the attribute prior to assigning it a parent of
			' a different owner document (the bug generates a new
			' namespace definition with a dummy prefix)
			For Each objAttribute In mvareStart.xmlNode.Attributes
				objSubNode.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareStart.xmlNode.ChildNodes
				objImportedNode = mvarXMLDOM.ImportNode(objNode.CloneNode(True), True)
				objSubNode.AppendChild(objImportedNode)
			Next
			objSubNode = Nothing
		End If
		If Not mvarePage Is Nothing Then
			objSubNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "Query:Page", mvarePage.ClsNamespace))

			' NOTE: a bug in the XMLDOM requires us to copy-clone
			' the attribute prior to assigning it a parent of
			' a different owner document (the bug generates a new
			' namespace definition with a dummy prefix)
			For Each objAttribute In mvarePage.xmlNode.Attributes
				objSubNode.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvarePage.xmlNode.ChildNodes
				objImportedNode = mvarXMLDOM.ImportNode(objNode.CloneNode(True), True)
				objSubNode.AppendChild(objImportedNode)
			Next
			objSubNode = Nothing
		End If
		If Not mvareBeginDate Is Nothing Then
			objSubNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "Query:BeginDate", mvareBeginDate.ClsNamespace))

			' NOTE: a bug in the XMLDOM requires us to copy-clone
			' the attribute prior to assigning it a parent of
			' a different owner document (the bug generates a new
			' namespace definition with a dummy prefix)
			For Each objAttribute In mvareBeginDate.xmlNode.Attributes
				objSubNode.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareBeginDate.xmlNode.ChildNodes
				objImportedNode = mvarXMLDOM.ImportNode(objNode.CloneNode(True), True)
				objSubNode.AppendChild(objImportedNode)
			Next
			objSubNode = Nothing
		End If
		If Not mvareEndDate Is Nothing Then
			objSubNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "Query:EndDate", mvareEndDate.ClsNamespace))

			' NOTE: a bug in the XMLDOM requires us to copy-clone
			' the attribute prior to assigning it a parent of
			' a different owner document (the bug generates a new
			' namespace definition with a dummy prefix)
			For Each objAttribute In mvareEndDate.xmlNode.Attributes
				objSubNode.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareEndDate.xmlNode.ChildNodes
				objImportedNode = mvarXMLDOM.ImportNode(objNode.CloneNode(True), True)
				objSubNode.AppendChild(objImportedNode)
			Next
			objSubNode = Nothing
		End If
		If Not mvareSeeds Is Nothing Then
			objSubNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "Query:Seeds", mvareSeeds.ClsNamespace))

			' NOTE: a bug in the XMLDOM requires us to copy-clone
			' the attribute prior to assigning it a parent of
			' a different owner document (the bug generates a new
			' namespace definition with a dummy prefix)
			For Each objAttribute In mvareSeeds.xmlNode.Attributes
				objSubNode.Attributes.SetNamedItem(objAttribute.Clone)
			Next
			For Each objNode In mvareSeeds.xmlNode.ChildNodes
				objImportedNode = mvarXMLDOM.ImportNode(objNode.CloneNode(True), True)
				objSubNode.AppendChild(objImportedNode)
			Next
			objSubNode = Nothing
		End If
		objImportedNode = Nothing
		objSubNode = Nothing
		objAttribute = Nothing
	End Sub

	''' <summary>
	''' Rebinds mvarXMLElement to the imported root and fills the child objects from it. A child
	''' element missing from the loaded node drops any object already held for it, so that object
	''' is not written out on the next rebuild.
	''' </summary>
	Private Sub LoadNodes()

		Dim objNodeList As XmlNodeList
		Dim objChildNode As XmlNode
		Dim objXMLElement As XmlElement

		mvarXMLElement = mvarXMLDOM.DocumentElement

		objXMLElement = mvarXMLElement

		'look for Element type Elements
		objChildNode = objXMLElement.SelectSingleNode("Query:Type", NSManager)
		If Not objChildNode Is Nothing Then
			If mvareType Is Nothing Then
				mvareType = New xQueryType
			End If
			Call mvareType.LoadXMLNode(objChildNode)
			objChildNode = Nothing
		Else
			mvareType = Nothing
		End If

		objChildNode = objXMLElement.SelectSingleNode("Query:GetRecords", NSManager)
		If Not objChildNode Is Nothing Then
			If mvareGetRecords Is Nothing Then
				mvareGetRecords = New xQueryGetRecords
			End If
			Call mvareGetRecords.LoadXMLNode(objChildNode)
			objChildNode = Nothing
		Else
			mvareGetRecords = Nothing
		End If

		objChildNode = objXMLElement.SelectSingleNode("Query:TotalRecords", NSManager)
		If Not objChildNode Is Nothing Then
			If mvareTotalRecords Is Nothing Then
				mvareTotalRecords = New xQueryTotalRecords
			End If
			Call mvareTotalRecords.LoadXMLNode(objChildNode)
			objChildNode = Nothing
		Else
			mvareTotalRecords = Nothing
		End If

		objChildNode = objXMLElement.SelectSingleNode("Query:ResultRecords", NSManager)
		If Not objChildNode Is Nothing Then
			If mvareResultRecords Is Nothing Then
				mvareResultRecords = New xQueryResultRecords
			End If
			Call mvareResultRecords.LoadXMLNode(objChildNode)
			objChildNode = Nothing
		Else
			mvareResultRecords = Nothing
		End If

		objChildNode = objXMLElement.SelectSingleNode("Query:Start", NSManager)
		If Not objChildNode Is Nothing Then
			If mvareStart Is Nothing Then
				mvareStart = New xQueryStart
			End If
			Call mvareStart.LoadXMLNode(objChildNode)
			objChildNode = Nothing
		Else
			mvareStart = Nothing
		End If

		objChildNode = objXMLElement.SelectSingleNode("Query:Page", NSManager)
		If Not objChildNode Is Nothing Then
			If mvarePage Is Nothing Then
				mvarePage = New xQueryPage
			End If
			Call mvarePage.LoadXMLNode(objChildNode)
			objChildNode = Nothing
		Else
			mvarePage = Nothing
		End If

		objChildNode = objXMLElement.SelectSingleNode("Query:BeginDate", NSManager)
		If Not objChildNode Is Nothing Then
			If mvareBeginDate Is Nothing Then
				mvareBeginDate = New xQueryBeginDate
			End If
			Call mvareBeginDate.LoadXMLNode(objChildNode)
			objChildNode = Nothing
		Else
			mvareBeginDate = Nothing
		End If

		objChildNode = objXMLElement.SelectSingleNode("Query:EndDate", NSManager)
		If Not objChildNode Is Nothing Then
			If mvareEndDate Is Nothing Then
				mvareEndDate = New xQueryEndDate
			End If
			Call mvareEndDate.LoadXMLNode(objChildNode)
			objChildNode = Nothing
		Else
			mvareEndDate = Nothing
		End If

		objChildNode = objXMLElement.SelectSingleNode("Query:Seeds", NSManager)
		If Not objChildNode Is Nothing Then
			If mvareSeeds Is Nothing Then
				mvareSeeds = New xQuerySeeds
			End If
			Call mvareSeeds.LoadXMLNode(objChildNode)
			objChildNode = Nothing
		Else
			mvareSeeds = Nothing
		End If

		objXMLElement = Nothing
		objNodeList = Nothing
		objChildNode = Nothing
	End Sub

	Public Property aID() As Object
		Get
			Call InitElement()
			aID = mvarXMLElement.GetAttribute("ID")
		End Get
		Set(value As Object)
			'be sure to init the XML
			InitElement()
			' With Option Strict Off, value is converted to a string at run time, so a value
			' that cannot convert fails here.
			mvarXMLElement.SetAttribute("ID", value)
		End Set
	End Property

	Public Property aClass() As Object
		Get
			Call InitElement()
			aClass = mvarXMLElement.GetAttribute("Class")
		End Get
		Set(value As Object)
			'be sure to init the XML
			InitElement()
			mvarXMLElement.SetAttribute("Class", value)
		End Set
	End Property

	Public Property aAlias() As Object
		Get
			Call InitElement()
			aAlias = mvarXMLElement.GetAttribute("Alias")
		End Get
		Set(value As Object)
			'be sure to init the XML
			InitElement()
			mvarXMLElement.SetAttribute("Alias", value)
		End Set
	End Property

	Public Property aKey() As Object
		Get
			Call InitElement()
			aKey = mvarXMLElement.GetAttribute("Key")
		End Get
		Set(value As Object)
			'be sure to init the XML
			InitElement()
			mvarXMLElement.SetAttribute("Key", value)
		End Set
	End Property

	Public Property aKeyCase() As Object
		Get
			Call InitElement()
			aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
		End Get
		Set(value As Object)
			' Must run before the check because the error message reads the element's
			' LocalName.
			Call InitElement()
			' Accepted values are Title, Lower, Upper and Mixed. Any other value raises only
			' when mvarSTValidations is set; otherwise it is stored unchanged.
			Select Case value
				Case "Title"
				Case "Lower"
				Case "Upper"
				Case "Mixed"
				Case Else
					If modxResponseEMR0011VBn40.mvarSTValidations Then
						' The error text concatenates value, so value has to be convertible to
						' a string.
						Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xQueryResponse.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
					End If
			End Select

			'be sure to init the XML
			mvarXMLElement.SetAttribute("KeyCase", value)
		End Set
	End Property

	Public Property aType() As Object
		Get
			Call InitElement()
			aType = mvarXMLElement.GetAttribute("Type")
		End Get
		Set(value As Object)
			'be sure to init the XML
			InitElement()
			mvarXMLElement.SetAttribute("Type", value)
		End Set
	End Property

	Public Property aSubtype() As Object
		Get
			Call InitElement()
			aSubtype = mvarXMLElement.GetAttribute("Subtype")
		End Get
		Set(value As Object)
			'be sure to init the XML
			InitElement()
			mvarXMLElement.SetAttribute("Subtype", value)
		End Set
	End Property

	Public Property ahref() As Object
		Get
			Call InitElement()
			ahref = mvarXMLElement.GetAttribute("href")
		End Get
		Set(value As Object)
			'be sure to init the XML
			InitElement()
			mvarXMLElement.SetAttribute("href", value)
		End Set
	End Property

	Public Property eType() As xQueryType
		Get
			Call InitElement()
			' Reading this property creates an empty child object on first use, and that
			' object is then written into the output on every rebuild; assigning Nothing drops
			' the element from the output.
			If mvareType Is Nothing Then
				mvareType = New xQueryType
			End If
			eType = mvareType
		End Get
		Set(value As xQueryType)
			'be sure to init the XML
			Call InitElement()
			mvareType = value
		End Set
	End Property

	Public Property eGetRecords() As xQueryGetRecords
		Get
			Call InitElement()
			If mvareGetRecords Is Nothing Then
				mvareGetRecords = New xQueryGetRecords
			End If
			eGetRecords = mvareGetRecords
		End Get
		Set(value As xQueryGetRecords)
			'be sure to init the XML
			Call InitElement()
			mvareGetRecords = value
		End Set
	End Property

	Public Property eTotalRecords() As xQueryTotalRecords
		Get
			Call InitElement()
			If mvareTotalRecords Is Nothing Then
				mvareTotalRecords = New xQueryTotalRecords
			End If
			eTotalRecords = mvareTotalRecords
		End Get
		Set(value As xQueryTotalRecords)
			'be sure to init the XML
			Call InitElement()
			mvareTotalRecords = value
		End Set
	End Property

	Public Property eResultRecords() As xQueryResultRecords
		Get
			Call InitElement()
			If mvareResultRecords Is Nothing Then
				mvareResultRecords = New xQueryResultRecords
			End If
			eResultRecords = mvareResultRecords
		End Get
		Set(value As xQueryResultRecords)
			'be sure to init the XML
			Call InitElement()
			mvareResultRecords = value
		End Set
	End Property

	Public Property eStart() As xQueryStart
		Get
			Call InitElement()
			If mvareStart Is Nothing Then
				mvareStart = New xQueryStart
			End If
			eStart = mvareStart
		End Get
		Set(value As xQueryStart)
			'be sure to init the XML
			Call InitElement()
			mvareStart = value
		End Set
	End Property

	Public Property ePage() As xQueryPage
		Get
			Call InitElement()
			If mvarePage Is Nothing Then
				mvarePage = New xQueryPage
			End If
			ePage = mvarePage
		End Get
		Set(value As xQueryPage)
			'be sure to init the XML
			Call InitElement()
			mvarePage = value
		End Set
	End Property

	Public Property eBeginDate() As xQueryBeginDate
		Get
			Call InitElement()
			If mvareBeginDate Is Nothing Then
				mvareBeginDate = New xQueryBeginDate
			End If
			eBeginDate = mvareBeginDate
		End Get
		Set(value As xQueryBeginDate)
			'be sure to init the XML
			Call InitElement()
			mvareBeginDate = value
		End Set
	End Property

	Public Property eEndDate() As xQueryEndDate
		Get
			Call InitElement()
			If mvareEndDate Is Nothing Then
				mvareEndDate = New xQueryEndDate
			End If
			eEndDate = mvareEndDate
		End Get
		Set(value As xQueryEndDate)
			'be sure to init the XML
			Call InitElement()
			mvareEndDate = value
		End Set
	End Property

	Public Property eSeeds() As xQuerySeeds
		Get
			Call InitElement()
			If mvareSeeds Is Nothing Then
				mvareSeeds = New xQuerySeeds
			End If
			eSeeds = mvareSeeds
		End Get
		Set(value As xQuerySeeds)
			'be sure to init the XML
			Call InitElement()
			mvareSeeds = value
		End Set
	End Property

End Class
