' Four classes, one each for the Query elements ResultRecords, Start, Page and BeginDate, each
' keeping one element in a private XmlDocument of its own. All four are built the same way. A
' constructor sets the prefix "Query", the class namespace and the element name. Every accessor
' calls InitElement first, which creates the element on first use, and then reads or writes
' attributes or text on it. A caller either fills a fresh element through the setters or calls
' LoadXMLNode to adopt a copy of an existing node, then takes the result from xmlNode. Loading
' replaces the element, so values set before a load are lost.
Imports System.Xml

''' <summary>
''' Wraps a Query:ResultRecords element whose text content is read and written as an optional 64-bit
''' integer through vInteger.
''' </summary>
Public Class xQueryResultRecords
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	''' <summary>
	''' The element every property reads and writes; it stays Nothing until InitElement or
	''' LoadXMLNode assigns it.
	''' </summary>
	Private mvarXMLElement As XmlElement
	''' <summary>
	''' Private document that owns mvarXMLElement, so nodes made here must be imported before they
	''' can join another document.
	''' </summary>
	Private mvarXMLDOM As XmlDocument
	''' <summary>
	''' Chooses between InnerXml and InnerText when text is written; the text setters in this
	''' document set it True only for a zero-length string.
	''' </summary>
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer 'For internal class use ONLY!!!
	
	Public ReadOnly Property ClsNamespace As String
		Get
			Return mvarClsNamespace
		End Get
	End Property
	
	Public ReadOnly Property NamespacePrefix As String
		Get
			Return mvarNamespacePrefix
		End Get
	End Property
	
	''' <summary>
	''' Lazy creation shared by every accessor: on the first call it builds the element as
	''' "Query:ResultRecords" in the class namespace, or unprefixed if the prefix is empty. It then
	''' appends the element as the document element. Later calls do nothing, so the document never
	''' gets a second root.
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
	''' Returns the live element after GenerateXML has stripped its child elements, so the caller
	''' sees only attributes and text content; changes made by the caller go straight into this
	''' object's element.
	''' </summary>
	Public ReadOnly Property xmlNode As XmlElement
		Get
			GenerateXML()
			Return mvarXMLElement
		End Get
	End Property
	
	''' <summary>
	''' Replaces the current element with a deep copy of objXMLNode imported into this object's
	''' document, and returns False instead of raising if any step throws. ByRef has no effect here
	''' because the argument is never reassigned.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
		Try
			With mvarXMLDOM
				' The old root must go first: XmlDocument accepts only one document element, so
				' appending the import beside it would throw.
				If Not .DocumentElement Is Nothing Then
					.RemoveChild(.DocumentElement)
				End If
				' Passing Nothing leaves the document empty, so LoadNodes sets mvarXMLElement to
				' Nothing and the next accessor creates a new blank element.
				If Not objXMLNode Is Nothing Then
					.AppendChild(.ImportNode(objXMLNode, True))
				End If
				' Repoints mvarXMLElement at the new root. Without this step the properties would
				' keep writing to the detached old element.
				LoadNodes()
			End With
			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function
	
	''' <summary>
	''' InitDOM must come first because InitElement and LoadXMLNode both use mvarXMLDOM. No element
	''' is created here; that waits for the first accessor.
	''' </summary>
	Public Sub New()
		InitDOM()
		'Set Private Namespace constants
		mvarNamespacePrefix = "Query"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/"
		mvarClsSchemaName = "ResultRecords"
	End Sub
	
	Private Sub InitDOM()
		mvarXMLDOM = New XmlDocument
	End Sub
	
	Private Sub GenerateXML()
		Dim objXMLNodeList As XmlNodeList
		Dim objXMLNode As XmlNode
		Dim objXMLAttribute As XmlAttribute
		InitElement()
		objXMLNodeList = mvarXMLElement.SelectNodes("./*")
		For Each objXMLNode In objXMLNodeList
			mvarXMLElement.RemoveChild(objXMLNode)
		Next
		objXMLNodeList = Nothing
		objXMLNode = Nothing
		objXMLAttribute = Nothing
	End Sub
	
	''' <summary>
	''' After a load the document element is the imported copy; if nothing was imported this yields
	''' Nothing.
	''' </summary>
	Private Sub LoadNodes()
		mvarXMLElement = mvarXMLDOM.DocumentElement
	End Sub
	
	''' <summary>
	''' Each attribute property reads with GetAttribute, which gives an empty string when the
	''' attribute is missing, and writes the value converted with CStr. Setting the same attribute
	''' again overwrites it.
	''' </summary>
	Public Property aID As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("ID")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("ID", CStr(Value))
		End Set
	End Property
	
	Public Property aClass As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Class")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Class", CStr(Value))
		End Set
	End Property
	
	Public Property aAlias As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Alias")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Alias", CStr(Value))
		End Set
	End Property
	
	Public Property aKey As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Key")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Key", CStr(Value))
		End Set
	End Property
	
	Public Property aKeyCase As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("KeyCase")
		End Get
		Set(Value As Object)
			InitElement()
			' Accepts the four listed words only with exact case. Anything else, for example
			' "lower", raises an error through Err.Raise when mvarSTValidations is True. Otherwise
			' the value is written anyway by the next statement.
			Select Case Value
				Case "Title", "Lower", "Upper", "Mixed"
				Case Else
					If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xQueryResultRecords.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
			End Select
			mvarXMLElement.SetAttribute("KeyCase", CStr(Value))
		End Set
	End Property
	
	Public Property aType As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Type")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Type", CStr(Value))
		End Set
	End Property
	
	Public Property aSubtype As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Subtype")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Subtype", CStr(Value))
		End Set
	End Property
	
	Public Property ahref As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("href")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("href", CStr(Value))
		End Set
	End Property
	
	''' <summary>
	''' Text content as a nullable Long: empty text reads as Nothing, and a value is written as its
	''' decimal string.
	''' </summary>
	Public Property vInteger As Long?
		Get
			InitElement()
			' Text such as "42" converts to 42. Text that is not a whole number, such as "4.5" or
			' "12a", makes Convert.ToInt64 throw, and the getter does not catch it.
			If Not mvarXMLElement.InnerText = "" Then
				Return Convert.ToInt64(mvarXMLElement.InnerText)
			Else
				Return Nothing
			End If
		End Get
		Set(Value As Long?)
			InitElement()
			' Nothing clears the element's content by assigning empty InnerXml, so a later read
			' returns Nothing.
			If Not Value.HasValue Then
				mvarXMLElement.InnerXml = ""
			ElseIf mvarIsEmpty Then
				mvarXMLElement.InnerXml = CStr(Value.Value)
			Else 
				' Nothing in this class sets mvarIsEmpty, so a value always arrives here. For
				' example, -7 is stored as the text "-7".
				mvarXMLElement.InnerText = CStr(Value.Value)
			End If
		End Set
	End Property
End Class

''' <summary>
''' Same design as xQueryResultRecords, for a Query:Start element whose text is exposed as
''' vPositiveInteger.
''' </summary>
Public Class xQueryStart
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	Private mvarXMLElement As XmlElement
	Private mvarXMLDOM As XmlDocument
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer 'For internal class use ONLY!!!
	
	Public ReadOnly Property ClsNamespace As String
		Get
			Return mvarClsNamespace
		End Get
	End Property
	
	Public ReadOnly Property NamespacePrefix As String
		Get
			Return mvarNamespacePrefix
		End Get
	End Property
	
	''' <summary>
	''' Builds "Query:Start" on first use and makes it the document element; every accessor relies
	''' on this before touching mvarXMLElement.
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
	
	Public ReadOnly Property xmlNode As XmlElement
		Get
			GenerateXML()
			Return mvarXMLElement
		End Get
	End Property
	
	''' <summary>
	''' Same load contract as in xQueryResultRecords: old root removed, deep copy imported, element
	''' pointer refreshed, and any exception reported as False.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
		Try
			With mvarXMLDOM
				If Not .DocumentElement Is Nothing Then
					.RemoveChild(.DocumentElement)
				End If
				If Not objXMLNode Is Nothing Then
					.AppendChild(.ImportNode(objXMLNode, True))
				End If
				LoadNodes()
			End With
			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function
	
	Public Sub New()
		InitDOM()
		'Set Private Namespace constants
		mvarNamespacePrefix = "Query"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/"
		mvarClsSchemaName = "Start"
	End Sub
	
	Private Sub InitDOM()
		mvarXMLDOM = New XmlDocument
	End Sub
	
	''' <summary>
	''' Strips child elements from the Start element before xmlNode returns it, leaving attributes
	''' and the numeric text.
	''' </summary>
	Private Sub GenerateXML()
		Dim objXMLNodeList As XmlNodeList
		Dim objXMLNode As XmlNode
		Dim objXMLAttribute As XmlAttribute
		InitElement()
		objXMLNodeList = mvarXMLElement.SelectNodes("./*")
		For Each objXMLNode In objXMLNodeList
			mvarXMLElement.RemoveChild(objXMLNode)
		Next
		objXMLNodeList = Nothing
		objXMLNode = Nothing
		objXMLAttribute = Nothing
	End Sub
	
	Private Sub LoadNodes()
		mvarXMLElement = mvarXMLDOM.DocumentElement
	End Sub
	
	Public Property aID As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("ID")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("ID", CStr(Value))
		End Set
	End Property
	
	Public Property aClass As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Class")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Class", CStr(Value))
		End Set
	End Property
	
	Public Property aAlias As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Alias")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Alias", CStr(Value))
		End Set
	End Property
	
	Public Property aKey As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Key")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Key", CStr(Value))
		End Set
	End Property
	
	Public Property aKeyCase As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("KeyCase")
		End Get
		Set(Value As Object)
			InitElement()
			Select Case Value
				Case "Title", "Lower", "Upper", "Mixed"
				Case Else
					' The error source names this class, so a raised KeyCase error can be traced
					' to a Start element.
					If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xQueryStart.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
			End Select
			mvarXMLElement.SetAttribute("KeyCase", CStr(Value))
		End Set
	End Property
	
	Public Property aType As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Type")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Type", CStr(Value))
		End Set
	End Property
	
	Public Property aSubtype As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Subtype")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Subtype", CStr(Value))
		End Set
	End Property
	
	Public Property ahref As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("href")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("href", CStr(Value))
		End Set
	End Property
	
	''' <summary>
	''' Read and written exactly like vInteger. The accessors make no sign or range check, so 0 is
	''' stored as "0" and reads back as 0.
	''' </summary>
	Public Property vPositiveInteger As Long?
		Get
			InitElement()
			' Empty text returns Nothing; other text must parse as an Int64 or Convert throws.
			If Not mvarXMLElement.InnerText = "" Then
				Return Convert.ToInt64(mvarXMLElement.InnerText)
			Else
				Return Nothing
			End If
		End Get
		Set(Value As Long?)
			InitElement()
			If Not Value.HasValue Then
				mvarXMLElement.InnerXml = ""
			ElseIf mvarIsEmpty Then
				mvarXMLElement.InnerXml = CStr(Value.Value)
			Else 
				mvarXMLElement.InnerText = CStr(Value.Value)
			End If
		End Set
	End Property
End Class

''' <summary>
''' Same design as the classes above, for a Query:Page element whose text is a string checked
''' against the words Forward and Backward.
''' </summary>
Public Class xQueryPage
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	Private mvarXMLElement As XmlElement
	Private mvarXMLDOM As XmlDocument
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer 'For internal class use ONLY!!!
	
	Public ReadOnly Property ClsNamespace As String
		Get
			Return mvarClsNamespace
		End Get
	End Property
	
	Public ReadOnly Property NamespacePrefix As String
		Get
			Return mvarNamespacePrefix
		End Get
	End Property
	
	''' <summary>
	''' Creates "Query:Page" lazily, like the other classes, so reading vEnumeration on a fresh
	''' object returns an empty string rather than failing.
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
	
	Public ReadOnly Property xmlNode As XmlElement
		Get
			GenerateXML()
			Return mvarXMLElement
		End Get
	End Property
	
	''' <summary>
	''' Loading replaces whatever the setters wrote before, including the enumeration text.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
		Try
			With mvarXMLDOM
				If Not .DocumentElement Is Nothing Then
					.RemoveChild(.DocumentElement)
				End If
				If Not objXMLNode Is Nothing Then
					.AppendChild(.ImportNode(objXMLNode, True))
				End If
				LoadNodes()
			End With
			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function
	
	Public Sub New()
		InitDOM()
		'Set Private Namespace constants
		mvarNamespacePrefix = "Query"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/"
		mvarClsSchemaName = "Page"
	End Sub
	
	Private Sub InitDOM()
		mvarXMLDOM = New XmlDocument
	End Sub
	
	Private Sub GenerateXML()
		Dim objXMLNodeList As XmlNodeList
		Dim objXMLNode As XmlNode
		Dim objXMLAttribute As XmlAttribute
		InitElement()
		objXMLNodeList = mvarXMLElement.SelectNodes("./*")
		For Each objXMLNode In objXMLNodeList
			mvarXMLElement.RemoveChild(objXMLNode)
		Next
		objXMLNodeList = Nothing
		objXMLNode = Nothing
		objXMLAttribute = Nothing
	End Sub
	
	Private Sub LoadNodes()
		mvarXMLElement = mvarXMLDOM.DocumentElement
	End Sub
	
	Public Property aID As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("ID")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("ID", CStr(Value))
		End Set
	End Property
	
	Public Property aClass As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Class")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Class", CStr(Value))
		End Set
	End Property
	
	Public Property aAlias As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Alias")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Alias", CStr(Value))
		End Set
	End Property
	
	Public Property aKey As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Key")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Key", CStr(Value))
		End Set
	End Property
	
	Public Property aKeyCase As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("KeyCase")
		End Get
		Set(Value As Object)
			InitElement()
			Select Case Value
				Case "Title", "Lower", "Upper", "Mixed"
				Case Else
					If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xQueryPage.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
			End Select
			mvarXMLElement.SetAttribute("KeyCase", CStr(Value))
		End Set
	End Property
	
	Public Property aType As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Type")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Type", CStr(Value))
		End Set
	End Property
	
	Public Property aSubtype As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Subtype")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Subtype", CStr(Value))
		End Set
	End Property
	
	Public Property ahref As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("href")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("href", CStr(Value))
		End Set
	End Property
	
	''' <summary>
	''' Getter returns InnerText directly, which is an empty string when the element has no text.
	''' </summary>
	Public Property vEnumeration As String
		Get
			InitElement()
			Return mvarXMLElement.InnerText
		End Get
		Set(Value As String)
			InitElement()
			' Only a zero-length string marks the value empty; Nothing leaves mvarIsEmpty False
			' and takes the InnerText path.
			If Not Value Is Nothing Then
				If Value.Length = 0 Or Value = "" Then
					mvarIsEmpty = True
				Else 
					mvarIsEmpty = False
				End If
			Else 
				mvarIsEmpty = False
			End If
			' Matching is exact and case-sensitive. An empty string also falls to Case Else, so
			' with mvarSTValidations True, clearing the value with "" raises before anything is
			' written. The error source text given is ".xQueryPage.eText".
			Select Case Value
				Case "Forward", "Backward"
				Case Else
					If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xQueryPage.eText", "Invalid enumeration value '" & Value & "' for element " & mvarXMLElement.LocalName)
			End Select
			' An empty string goes through InnerXml, which clears every child node; any other text
			' goes through InnerText and is escaped on output, so "a<b" is written as "a&lt;b".
			If mvarIsEmpty Then
				mvarXMLElement.InnerXml = Value
			Else 
				mvarXMLElement.InnerText = Value
			End If
		End Set
	End Property
End Class

''' <summary>
''' Same design as the other classes, for a Query:BeginDate element whose text is handled as an
''' unchecked string.
''' </summary>
Public Class xQueryBeginDate
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	Private mvarXMLElement As XmlElement
	Private mvarXMLDOM As XmlDocument
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer 'For internal class use ONLY!!!
	
	Public ReadOnly Property ClsNamespace As String
		Get
			Return mvarClsNamespace
		End Get
	End Property
	
	Public ReadOnly Property NamespacePrefix As String
		Get
			Return mvarNamespacePrefix
		End Get
	End Property
	
	''' <summary>
	''' Lazily creates "Query:BeginDate" and appends it to the private document; every property
	''' below calls this first.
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
	
	Public ReadOnly Property xmlNode As XmlElement
		Get
			GenerateXML()
			Return mvarXMLElement
		End Get
	End Property
	
	''' <summary>
	''' On success the properties operate on the imported copy, so changes do not reach objXMLNode's
	''' own document.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
		Try
			With mvarXMLDOM
				If Not .DocumentElement Is Nothing Then
					.RemoveChild(.DocumentElement)
				End If
				If Not objXMLNode Is Nothing Then
					.AppendChild(.ImportNode(objXMLNode, True))
				End If
				LoadNodes()
			End With
			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function
	
	Public Sub New()
		InitDOM()
		'Set Private Namespace constants
		mvarNamespacePrefix = "Query"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/"
		mvarClsSchemaName = "BeginDate"
	End Sub
	
	Private Sub InitDOM()
		mvarXMLDOM = New XmlDocument
	End Sub
	
	''' <summary>
	''' Removes child elements but not text, so the date string written through vDate is still
	''' present in what xmlNode returns.
	''' </summary>
	Private Sub GenerateXML()
		Dim objXMLNodeList As XmlNodeList
		Dim objXMLNode As XmlNode
		Dim objXMLAttribute As XmlAttribute
		InitElement()
		objXMLNodeList = mvarXMLElement.SelectNodes("./*")
		For Each objXMLNode In objXMLNodeList
			mvarXMLElement.RemoveChild(objXMLNode)
		Next
		objXMLNodeList = Nothing
		objXMLNode = Nothing
		objXMLAttribute = Nothing
	End Sub
	
	Private Sub LoadNodes()
		mvarXMLElement = mvarXMLDOM.DocumentElement
	End Sub
	
	Public Property aID As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("ID")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("ID", CStr(Value))
		End Set
	End Property
	
	Public Property aClass As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Class")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Class", CStr(Value))
		End Set
	End Property
	
	Public Property aAlias As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Alias")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Alias", CStr(Value))
		End Set
	End Property
	
	Public Property aKey As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Key")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Key", CStr(Value))
		End Set
	End Property
	
	Public Property aKeyCase As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("KeyCase")
		End Get
		Set(Value As Object)
			InitElement()
			Select Case Value
				Case "Title", "Lower", "Upper", "Mixed"
				Case Else
					If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xQueryBeginDate.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
			End Select
			mvarXMLElement.SetAttribute("KeyCase", CStr(Value))
		End Set
	End Property
	
	Public Property aType As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Type")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Type", CStr(Value))
		End Set
	End Property
	
	Public Property aSubtype As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("Subtype")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Subtype", CStr(Value))
		End Set
	End Property
	
	Public Property ahref As Object
		Get
			InitElement()
			Return mvarXMLElement.GetAttribute("href")
		End Get
		Set(Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("href", CStr(Value))
		End Set
	End Property
	
	''' <summary>
	''' The date is kept as plain text without parsing or format checks, so a string such as
	''' "2001-13-45" is stored unchanged.
	''' </summary>
	Public Property vDate As String
		Get
			InitElement()
			Return mvarXMLElement.InnerText
		End Get
		Set(Value As String)
			InitElement()
			' A zero-length string marks the value empty; any other text, and Nothing, leaves the
			' flag False.
			If Not Value Is Nothing Then
				If Value.Length = 0 Or Value = "" Then
					mvarIsEmpty = True
				Else 
					mvarIsEmpty = False
				End If
			Else 
				mvarIsEmpty = False
			End If
			' Empty text clears all content through InnerXml. Other text goes through InnerText
			' and is escaped when the element is written out, so markup characters never become
			' child nodes.
			If mvarIsEmpty Then
				mvarXMLElement.InnerXml = Value
			Else 
				mvarXMLElement.InnerText = Value
			End If
		End Set
	End Property
End Class
