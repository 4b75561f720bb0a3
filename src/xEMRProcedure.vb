' Builds and reads four single-element XML wrappers, named Procedure, CPT, Notes and CreatedDate,
' all in one "EMR"-prefixed namespace. Each class keeps its own private XmlDocument and creates
' its element lazily as that document's root the first time any accessor runs. Attribute
' properties read and write plain attributes on that element. vString sets or reads its text.
' LoadXMLNode swaps the root for a deep copy of an external node. The xmlNode getter strips child
' elements and then returns the element itself.
Option Explicit On

Imports System.Xml

''' <summary>
''' Wraps a single Procedure element held as the root of a private XmlDocument; every accessor goes
''' through InitElement, so the object is usable straight after New with no other setup call.
''' </summary>
Public Class xEMRProcedure
'=============================================================
Private mvarNamespacePrefix As String 'Local copy
Private mvarNamespace As String 'Local copy
Private mvarClsNamespace As String 'Local copy
Private mvarClsSchemaName As String 'Local copy
''' <summary>
''' Once set, it is the root of mvarXMLDOM, either created by InitElement or assigned by LoadNodes
''' after a load. It stays Nothing until one of those runs.
''' </summary>
Private mvarXMLElement As XmlElement 'Local copy to hold this element's XML
''' <summary>
''' Owns every node this class edits. A document holds at most one root element, so InitElement
''' appends only when mvarXMLElement is Nothing, and LoadXMLNode removes the old root before
''' appending.
''' </summary>
Private mvarXMLDOM As XmlDocument 'Re: SDD-BizTalk... xmlElement coming in as a Node... impose as a Document
''' <summary>
''' Written and read only inside the vString setter, where it picks between InnerXml and InnerText.
''' </summary>
Private mvarIsEmpty As Boolean 'Used when the xmlElement has no attributes therefore the Node is confirmed not-null
'=============================================================
Private iStatus As Integer  '100=Beta 110=Release Candidate 120=Release
'=============================================================
Public ReadOnly Property ClsNamespace() As String
	Get
		ClsNamespace = mvarClsNamespace
	End Get
End Property
'=============================================================
Public ReadOnly Property NamespacePrefix() As String
	Get
		NamespacePrefix = mvarNamespacePrefix
	End Get
End Property
'=============================================================
Private Sub InitElement()
	' Creation happens once per element, so properties can be read or written in any order. After
	' a load with a Nothing node, the element is built again here on the next access.
	If mvarXMLElement Is Nothing Then
		If mvarNamespacePrefix = "" Then
			mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
		Else
			' Example: prefix "EMR" and schema name "Procedure" give the qualified name
			' "EMR:Procedure". CreateNode splits it into prefix "EMR" and local name "Procedure",
			' bound to mvarClsNamespace. With an empty prefix the element is unprefixed but still
			' in that namespace.
			mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
		End If
		' Appending makes the new element the document root. A second root would throw, which is
		' why this runs only inside the Nothing check.
		mvarXMLDOM.AppendChild(mvarXMLElement)
	End If
End Sub
'=============================================================
Public ReadOnly Property xmlNode() As XmlElement
	Get
		' GenerateXML removes child elements from the held element itself, not from a copy, so
		' later reads no longer see them either. Attributes and text stay.
		Call GenerateXML()
		' The returned element belongs to mvarXMLDOM. A caller putting it into another document
		' must import it there first, because AppendChild rejects a node created by a different
		' document.
		xmlNode = mvarXMLElement
	End Get
End Property
'=============================================================
Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
	' Returns True when every step succeeds and False when any step throws. The exception itself
	' is dropped.
	Try
		With mvarXMLDOM
			If Not .DocumentElement Is Nothing Then
				' Clears the old root first so the imported node can become the single root.
				.RemoveChild(.DocumentElement)
			End If
			' When objXMLNode is Nothing, nothing is appended and LoadNodes sets mvarXMLElement to
			' Nothing. The next accessor then builds a fresh empty element through InitElement.
			If Not objXMLNode Is Nothing Then
				' ImportNode with deep True copies the node and all its descendants into
				' mvarXMLDOM, so later edits here leave the caller's node untouched. The copy's
				' name is not checked against mvarClsSchemaName.
				.AppendChild(.ImportNode(objXMLNode, True))
			End If
			' Reached only if the import and append succeed. If either throws, this is skipped and
			' mvarXMLElement keeps its earlier reference, although the old root may already have
			' been removed.
			LoadNodes()
		End With
		LoadXMLNode = True
	Catch ex As Exception
		LoadXMLNode = False
	End Try
End Function
'=============================================================
Public Sub New()
	MyBase.New()
	' Must run before any accessor, because InitElement and LoadXMLNode both dereference
	' mvarXMLDOM.
	Call InitDOM()
	mvarNamespacePrefix = "EMR"
	mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
	' InitElement uses this value as the element's namespace URI, and ClsNamespace exposes it to
	' callers.
	mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
	' Local name of the element InitElement creates.
	mvarClsSchemaName = "Procedure"
End Sub
'=============================================================
Private Sub InitDOM()
	mvarXMLDOM = New XmlDocument
End Sub
'=============================================================
Private Sub GenerateXML()
	'Attributes could be set without creating the element and it would be generated
	'thought this includes the element all the subsequent XML would be DROPPED
	Call InitElement()
	Dim xmlNodeList As XmlNodeList
	Dim xmlNode As XmlNode
	Dim xmlAttribute As XmlAttribute

	xmlNodeList = mvarXMLElement.SelectNodes("./*")
	For Each xmlNode In xmlNodeList
		' Each child element is detached for good, so nested content brought in by LoadXMLNode is
		' gone after the first xmlNode read.
		mvarXMLElement.RemoveChild(xmlNode)
	Next
	xmlNodeList = Nothing
	xmlNode = Nothing
	xmlAttribute = Nothing
End Sub
'=============================================================
Private Sub LoadNodes()
	mvarXMLElement = mvarXMLDOM.DocumentElement
End Sub
'=============================================================
Public Property aID() As Object
	Get
		' Each getter calls InitElement so it never reads from Nothing. Reading a property can
		' therefore create the empty element as a side effect.
		Call InitElement()
		' GetAttribute returns an empty string, not Nothing, when the attribute is absent. A
		' missing ID and an empty ID read the same.
		aID = mvarXMLElement.GetAttribute("ID")
	End Get
	Set(ByVal Value As Object)
		Call InitElement()
		' SetAttribute adds the attribute with no namespace, or overwrites an existing attribute
		' of the same name.
		mvarXMLElement.SetAttribute("ID", Value)
	End Set
End Property
'=============================================================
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
'=============================================================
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
'=============================================================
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
'=============================================================
Public Property aKeyCase() As Object
	Get
		Call InitElement()
		aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
	End Get
	Set(ByVal Value As Object)
		Call InitElement()
		' Only "Title", "Lower", "Upper" and "Mixed" pass silently. Any other value raises an
		' error when mvarSTValidations is true; otherwise it is stored as given.
		Select Case Value
			Case "Title" 'Ok
			Case "Lower" 'Ok
			Case "Upper" 'Ok
			Case "Mixed" 'Ok
			Case Else
				If mvarSTValidations Then
					' The error number is vbObjectError plus INVALIDENUMVALUE. The message names
					' the rejected value and the element's local name, here "Procedure". The
					' attribute is not written when this raises.
					Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRProcedure.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
				End If
		End Select
		mvarXMLElement.SetAttribute("KeyCase", Value)
	End Set
End Property
'=============================================================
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
'=============================================================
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
'=============================================================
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
'=============================================================
Public Property vString() As String
	Get
		Call InitElement()
		' InnerText concatenates the text of all descendants. After loading a node with nested
		' elements, this returns their text too, until an xmlNode read strips them.
		vString = mvarXMLElement.InnerText
	End Get
	Set(ByVal Value As String)
		Call InitElement()
		' Nothing skips the empty check, leaves mvarIsEmpty False and takes the InnerText branch.
		If Not Value Is Nothing Then
			If Value.Length = 0 Or Value = "" Then
				mvarIsEmpty = True
			Else
				mvarIsEmpty = False
			End If
		Else
			mvarIsEmpty = False
		End If
		' An empty string goes through InnerXml, which removes all child nodes and adds none,
		' leaving an element with attributes only. Any other value goes through InnerText, which
		' replaces the children with one text node and escapes markup, so "a<b" is stored as
		' literal text rather than parsed.
		If mvarIsEmpty Then
			mvarXMLElement.InnerXml = Value
		Else
			mvarXMLElement.InnerText = Value
		End If
	End Set
End Property
'=============================================================
End Class
'=============================================================
Public Class xEMRCPT
'=============================================================
Private mvarNamespacePrefix As String 'Local copy
''' <summary>
''' Same field layout as xEMRProcedure. Each instance keeps its own document, so a CPT element and a
''' Procedure element never share nodes.
''' </summary>
Private mvarNamespace As String 'Local copy
Private mvarClsNamespace As String 'Local copy
Private mvarClsSchemaName As String 'Local copy
Private mvarXMLElement As XmlElement 'Local copy to hold this element's XML
''' <summary>
''' Root holder for the CPT element. Creation and loading both keep it to a single root.
''' </summary>
Private mvarXMLDOM As XmlDocument 'Re: SDD-BizTalk... xmlElement coming in as a Node... impose as a Document
Private mvarIsEmpty As Boolean 'Used when the xmlElement has no attributes therefore the Node is confirmed not-null
'=============================================================
Private iStatus As Integer  '100=Beta 110=Release Candidate 120=Release
'=============================================================
Public ReadOnly Property ClsNamespace() As String
	Get
		ClsNamespace = mvarClsNamespace
	End Get
End Property
'=============================================================
Public ReadOnly Property NamespacePrefix() As String
	Get
		NamespacePrefix = mvarNamespacePrefix
	End Get
End Property
'=============================================================
Private Sub InitElement()
	' Same lazy creation as the Procedure wrapper, here producing "EMR:CPT" the first time any
	' accessor runs.
	If mvarXMLElement Is Nothing Then
		If mvarNamespacePrefix = "" Then
			mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
		Else
			mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
		End If
		mvarXMLDOM.AppendChild(mvarXMLElement)
	End If
End Sub
'=============================================================
Public ReadOnly Property xmlNode() As XmlElement
	Get
		' Reading xmlNode twice returns the same element. The second read finds no child elements
		' left to remove.
		Call GenerateXML()
		xmlNode = mvarXMLElement
	End Get
End Property
'=============================================================
Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
	Try
		With mvarXMLDOM
			If Not .DocumentElement Is Nothing Then
				' Without this removal, appending the import would fail, because the document
				' would then have two roots.
				.RemoveChild(.DocumentElement)
			End If
			If Not objXMLNode Is Nothing Then
				' The imported node can carry any element name, not only "CPT". Every later
				' accessor then acts on that imported element.
				.AppendChild(.ImportNode(objXMLNode, True))
			End If
			LoadNodes()
		End With
		LoadXMLNode = True
	Catch ex As Exception
		' A failed load leaves the document possibly without a root while mvarXMLElement still
		' points at the previous element.
		LoadXMLNode = False
	End Try
End Function
'=============================================================
Public Sub New()
	MyBase.New()
	Call InitDOM()
	mvarNamespacePrefix = "EMR"
	mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
	mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
	' Makes InitElement build "EMR:CPT" in the class namespace.
	mvarClsSchemaName = "CPT"
End Sub
'=============================================================
Private Sub InitDOM()
	mvarXMLDOM = New XmlDocument
End Sub
'=============================================================
Private Sub GenerateXML()
	'Attributes could be set without creating the element and it would be generated
	'thought this includes the element all the subsequent XML would be DROPPED
	Call InitElement()
	Dim xmlNodeList As XmlNodeList
	Dim xmlNode As XmlNode
	Dim xmlAttribute As XmlAttribute

	' Selects element children only. A CPT element filled through vString has just a text node, so
	' it comes through unchanged.
	xmlNodeList = mvarXMLElement.SelectNodes("./*")
	For Each xmlNode In xmlNodeList
		mvarXMLElement.RemoveChild(xmlNode)
	Next
	xmlNodeList = Nothing
	xmlNode = Nothing
	xmlAttribute = Nothing
End Sub
'=============================================================
Private Sub LoadNodes()
	mvarXMLElement = mvarXMLDOM.DocumentElement
End Sub
'=============================================================
Public Property aID() As Object
	Get
		Call InitElement()
		' Returns an empty string when no ID has been set.
		aID = mvarXMLElement.GetAttribute("ID")
	End Get
	Set(ByVal Value As Object)
		Call InitElement()
		mvarXMLElement.SetAttribute("ID", Value)
	End Set
End Property
'=============================================================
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
'=============================================================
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
'=============================================================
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
'=============================================================
Public Property aKeyCase() As Object
	Get
		Call InitElement()
		aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
	End Get
	Set(ByVal Value As Object)
		Call InitElement()
		' The four accepted strings each fall into an empty Case, so they go straight to
		' SetAttribute below.
		Select Case Value
			Case "Title" 'Ok
			Case "Lower" 'Ok
			Case "Upper" 'Ok
			Case "Mixed" 'Ok
			Case Else
				If mvarSTValidations Then
					' The source text ".xEMRCPT.aKeyCase" identifies this class and property in
					' the raised error.
					Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRCPT.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
				End If
		End Select
		mvarXMLElement.SetAttribute("KeyCase", Value)
	End Set
End Property
'=============================================================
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
'=============================================================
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
'=============================================================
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
'=============================================================
Public Property vString() As String
	Get
		Call InitElement()
		' Example: after vString = "12345" this returns "12345". After vString = "" it returns an
		' empty string.
		vString = mvarXMLElement.InnerText
	End Get
	Set(ByVal Value As String)
		Call InitElement()
		If Not Value Is Nothing Then
			If Value.Length = 0 Or Value = "" Then
				mvarIsEmpty = True
			Else
				mvarIsEmpty = False
			End If
		Else
			mvarIsEmpty = False
		End If
		If mvarIsEmpty Then
			' The empty-string path leaves the CPT element with no child nodes instead of one
			' empty text node.
			mvarXMLElement.InnerXml = Value
		Else
			mvarXMLElement.InnerText = Value
		End If
	End Set
End Property
'=============================================================
End Class
'=============================================================
Public Class xEMRNotes
'=============================================================
Private mvarNamespacePrefix As String 'Local copy
''' <summary>
''' Same layout as the other wrappers; InitElement here produces an element named "Notes".
''' </summary>
Private mvarNamespace As String 'Local copy
Private mvarClsNamespace As String 'Local copy
Private mvarClsSchemaName As String 'Local copy
Private mvarXMLElement As XmlElement 'Local copy to hold this element's XML
Private mvarXMLDOM As XmlDocument 'Re: SDD-BizTalk... xmlElement coming in as a Node... impose as a Document
Private mvarIsEmpty As Boolean 'Used when the xmlElement has no attributes therefore the Node is confirmed not-null
'=============================================================
Private iStatus As Integer  '100=Beta 110=Release Candidate 120=Release
'=============================================================
Public ReadOnly Property ClsNamespace() As String
	Get
		ClsNamespace = mvarClsNamespace
	End Get
End Property
'=============================================================
Public ReadOnly Property NamespacePrefix() As String
	Get
		NamespacePrefix = mvarNamespacePrefix
	End Get
End Property
'=============================================================
Private Sub InitElement()
	' Lazy creation again. The prefix check decides between "EMR:Notes" and plain "Notes", and
	' both stay in mvarClsNamespace.
	If mvarXMLElement Is Nothing Then
		If mvarNamespacePrefix = "" Then
			mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
		Else
			mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
		End If
		' The created element becomes the single root of this instance's document.
		mvarXMLDOM.AppendChild(mvarXMLElement)
	End If
End Sub
'=============================================================
Public ReadOnly Property xmlNode() As XmlElement
	Get
		' The strip-then-return order means the returned Notes element has no child elements, only
		' attributes and text.
		Call GenerateXML()
		xmlNode = mvarXMLElement
	End Get
End Property
'=============================================================
Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
	Try
		With mvarXMLDOM
			If Not .DocumentElement Is Nothing Then
				' Without removing the root first, a second load would fail on AppendChild and
				' return False.
				.RemoveChild(.DocumentElement)
			End If
			If Not objXMLNode Is Nothing Then
				.AppendChild(.ImportNode(objXMLNode, True))
			End If
			' Points mvarXMLElement at whatever root is now in the document, or at Nothing if none
			' was imported.
			LoadNodes()
		End With
		LoadXMLNode = True
	Catch ex As Exception
		LoadXMLNode = False
	End Try
End Function
'=============================================================
Public Sub New()
	MyBase.New()
	Call InitDOM()
	mvarNamespacePrefix = "EMR"
	mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
	mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
	' Local name for InitElement, giving "EMR:Notes" with the "EMR" prefix set just above.
	mvarClsSchemaName = "Notes"
End Sub
'=============================================================
Private Sub InitDOM()
	mvarXMLDOM = New XmlDocument
End Sub
'=============================================================
Private Sub GenerateXML()
	'Attributes could be set without creating the element and it would be generated
	'thought this includes the element all the subsequent XML would be DROPPED
	Call InitElement()
	Dim xmlNodeList As XmlNodeList
	Dim xmlNode As XmlNode
	Dim xmlAttribute As XmlAttribute

	xmlNodeList = mvarXMLElement.SelectNodes("./*")
	For Each xmlNode In xmlNodeList
		' Removing by reference from mvarXMLElement works because every selected node is a direct
		' child of it.
		mvarXMLElement.RemoveChild(xmlNode)
	Next
	xmlNodeList = Nothing
	xmlNode = Nothing
	xmlAttribute = Nothing
End Sub
'=============================================================
Private Sub LoadNodes()
	mvarXMLElement = mvarXMLDOM.DocumentElement
End Sub
'=============================================================
Public Property aID() As Object
	Get
		Call InitElement()
		aID = mvarXMLElement.GetAttribute("ID")
	End Get
	Set(ByVal Value As Object)
		Call InitElement()
		mvarXMLElement.SetAttribute("ID", Value)
	End Set
End Property
'=============================================================
Public Property aClass() As Object
	Get
		Call InitElement()
		' Class is read back exactly as stored, as a string, whatever type was assigned.
		aClass = mvarXMLElement.GetAttribute("Class")
	End Get
	Set(ByVal Value As Object)
		Call InitElement()
		mvarXMLElement.SetAttribute("Class", Value)
	End Set
End Property
'=============================================================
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
'=============================================================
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
'=============================================================
Public Property aKeyCase() As Object
	Get
		Call InitElement()
		aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
	End Get
	Set(ByVal Value As Object)
		Call InitElement()
		' Same four accepted values as the other wrappers. Acceptance depends only on these
		' literals and on mvarSTValidations.
		Select Case Value
			Case "Title" 'Ok
			Case "Lower" 'Ok
			Case "Upper" 'Ok
			Case "Mixed" 'Ok
			Case Else
				If mvarSTValidations Then
					' Raised before SetAttribute, so under validations a rejected KeyCase leaves
					' any earlier value in place.
					Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRNotes.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
				End If
		End Select
		mvarXMLElement.SetAttribute("KeyCase", Value)
	End Set
End Property
'=============================================================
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
'=============================================================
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
'=============================================================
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
'=============================================================
Public Property vString() As String
	Get
		Call InitElement()
		' Returns the concatenated text of the Notes element and of any descendants still present.
		vString = mvarXMLElement.InnerText
	End Get
	Set(ByVal Value As String)
		Call InitElement()
		If Not Value Is Nothing Then
			If Value.Length = 0 Or Value = "" Then
				mvarIsEmpty = True
			Else
				mvarIsEmpty = False
			End If
		Else
			mvarIsEmpty = False
		End If
		If mvarIsEmpty Then
			' InnerXml gets an empty string here, so no markup is parsed. Non-empty notes always
			' go through InnerText, which escapes characters such as "<" and "&".
			mvarXMLElement.InnerXml = Value
		Else
			mvarXMLElement.InnerText = Value
		End If
	End Set
End Property
'=============================================================
End Class
'=============================================================
Public Class xEMRCreatedDate
'=============================================================
Private mvarNamespacePrefix As String 'Local copy
''' <summary>
''' Same layout again; InitElement here produces an element named "CreatedDate".
''' </summary>
Private mvarNamespace As String 'Local copy
Private mvarClsNamespace As String 'Local copy
Private mvarClsSchemaName As String 'Local copy
Private mvarXMLElement As XmlElement 'Local copy to hold this element's XML
Private mvarXMLDOM As XmlDocument 'Re: SDD-BizTalk... xmlElement coming in as a Node... impose as a Document
Private mvarIsEmpty As Boolean 'Used when the xmlElement has no attributes therefore the Node is confirmed not-null
'=============================================================
Private iStatus As Integer  '100=Beta 110=Release Candidate 120=Release
'=============================================================
Public ReadOnly Property ClsNamespace() As String
	Get
		ClsNamespace = mvarClsNamespace
	End Get
End Property
'=============================================================
Public ReadOnly Property NamespacePrefix() As String
	Get
		NamespacePrefix = mvarNamespacePrefix
	End Get
End Property
'=============================================================
Private Sub InitElement()
	' Lazy creation gives "EMR:CreatedDate" on first use, so a freshly constructed object can be
	' written through any property.
	If mvarXMLElement Is Nothing Then
		If mvarNamespacePrefix = "" Then
			mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
		Else
			mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
		End If
		mvarXMLDOM.AppendChild(mvarXMLElement)
	End If
End Sub
'=============================================================
Public ReadOnly Property xmlNode() As XmlElement
	Get
		' Any nested elements under CreatedDate are removed before the element is handed out.
		Call GenerateXML()
		xmlNode = mvarXMLElement
	End Get
End Property
'=============================================================
Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
	Try
		With mvarXMLDOM
			If Not .DocumentElement Is Nothing Then
				.RemoveChild(.DocumentElement)
			End If
			If Not objXMLNode Is Nothing Then
				' The deep import copies attributes and text together, so aID, aKeyCase and
				' vString reflect the loaded node right after LoadNodes.
				.AppendChild(.ImportNode(objXMLNode, True))
			End If
			LoadNodes()
		End With
		LoadXMLNode = True
	Catch ex As Exception
		' False covers any exception in removal, import or append. The caller gets no detail.
		LoadXMLNode = False
	End Try
End Function
'=============================================================
Public Sub New()
	MyBase.New()
	Call InitDOM()
	mvarNamespacePrefix = "EMR"
	mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
	mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
	' Local name for InitElement, producing "EMR:CreatedDate".
	mvarClsSchemaName = "CreatedDate"
End Sub
'=============================================================
Private Sub InitDOM()
	mvarXMLDOM = New XmlDocument
End Sub
'=============================================================
Private Sub GenerateXML()
	'Attributes could be set without creating the element and it would be generated
	'thought this includes the element all the subsequent XML would be DROPPED
	Call InitElement()
	Dim xmlNodeList As XmlNodeList
	Dim xmlNode As XmlNode
	Dim xmlAttribute As XmlAttribute

	' Element children only; the date text set through vString is a text node and stays.
	xmlNodeList = mvarXMLElement.SelectNodes("./*")
	For Each xmlNode In xmlNodeList
		mvarXMLElement.RemoveChild(xmlNode)
	Next
	xmlNodeList = Nothing
	xmlNode = Nothing
	xmlAttribute = Nothing
End Sub
'=============================================================
Private Sub LoadNodes()
	mvarXMLElement = mvarXMLDOM.DocumentElement
End Sub
'=============================================================
Public Property aID() As Object
	Get
		Call InitElement()
		aID = mvarXMLElement.GetAttribute("ID")
	End Get
	Set(ByVal Value As Object)
		Call InitElement()
		mvarXMLElement.SetAttribute("ID", Value)
	End Set
End Property
'=============================================================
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
'=============================================================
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
'=============================================================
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
'=============================================================
Public Property aKeyCase() As Object
	Get
		Call InitElement()
		aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
	End Get
	Set(ByVal Value As Object)
		Call InitElement()
		Select Case Value
			Case "Title" 'Ok
			Case "Lower" 'Ok
			Case "Upper" 'Ok
			Case "Mixed" 'Ok
			Case Else
				If mvarSTValidations Then
					' The message includes mvarXMLElement.LocalName, which is "CreatedDate" unless
					' LoadXMLNode imported an element of another name.
					Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRCreatedDate.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
				End If
		End Select
		mvarXMLElement.SetAttribute("KeyCase", Value)
	End Set
End Property
'=============================================================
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
'=============================================================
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
'=============================================================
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
'=============================================================
Public Property vString() As String
	Get
		Call InitElement()
		' Returns the date text exactly as stored; no parsing or formatting is applied.
		vString = mvarXMLElement.InnerText
	End Get
	Set(ByVal Value As String)
		Call InitElement()
		If Not Value Is Nothing Then
			' Both tests are true only for an empty string. Whitespace such as " " counts as
			' non-empty and is stored as text.
			If Value.Length = 0 Or Value = "" Then
				mvarIsEmpty = True
			Else
				mvarIsEmpty = False
			End If
		Else
			mvarIsEmpty = False
		End If
		If mvarIsEmpty Then
			' Clearing through InnerXml keeps the element's attributes and removes only its child
			' nodes.
			mvarXMLElement.InnerXml = Value
		Else
			mvarXMLElement.InnerText = Value
		End If
	End Set
End Property
'=============================================================
End Class
