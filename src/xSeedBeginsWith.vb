Option Strict Off
Option Explicit On

Imports System.Xml
Imports System.Windows.Forms
Imports System.Collections.Generic

''' <summary>
''' Left-ending match of a seed-text fragment within an array sub-component.
''' </summary>
''' <remarks>
''' <para><b>Description</b></para>
''' <para>While references queries provide a way to fine tune the objects returned from a reference legalXML instrument, search parameters allow the user to tune back from all instruments of that type to only those wishes where some condition exists.  A search parent <b><i>Seed.xSeed</i></b> acts as a logical operator and contains any number of specific search criteria; either at one level only or nested several levels down.  This allows a rich combination of logical constraints.</para>
''' <para>The <b><i>Seed.BeginsWith</i></b> statement acts as a condition if any seed-text starting at the left of an array sub-component matches the value of the BeginsWith, then the condition is satisfied.</para>
''' <para><b>Example</b></para>
''' <para>Consider the problem of seeing if any value of America-By-Products[] contains the phrase ““Beans” before looking further into the use of beans generally.  One can imagine the XML statement required to find this condition would look somewhat like the following:</para>
''' <code>&lt;Seed:xSeed&gt;
'''	&lt;Seed:BeginsWith&gt;
'''		&lt;Seed:Name Key="America-By-Products[]"&gt;By-Products&lt;/Seed:Name&gt;
'''		&lt;Seed:Value&gt;Beans&lt;/Seed:Value&gt;
'''	&lt;/Seed:BeginsWith&gt;
'''	&lt;Seed:And&gt;
'''		&lt;Seed:BeginsWith&gt;
'''			&lt;Seed:Name Key="Agriculture-Uses[]"&gt;Uses&lt;/Seed:Name&gt;
'''			&lt;Seed:Value&gt;Animal-Feed&lt;/Seed:Value&gt;
'''			&lt;!-- Additional values would be implied by use of an array of more values --&gt;
'''		&lt;/Seed:BeginsWith&gt;
'''	&lt;/Seed:And&gt;
'''&lt;/Seed:xSeed&gt;</code>
''' <para><b>Attributes</b></para>
''' <para>In general, attribute entries are not case sensitive. However, attribute values themselves may be, depending on the value range and particular element. When inputting values, enclosing quotation marks do not need to be provided, though some values may be enclosed in single quotes (‘...’) if required for a text string.</para>
''' <para>The resulting XML syntax is:</para>
''' <code>&lt;Seed:BeginsWith Conjunction="<i>Conjunction</i>" Negated = "<i>Negated</i>"&gt; ...&lt;/Seed:BeginsWith&gt;</code>
''' <para><b>Required Attributes</b></para>
''' <para>The <b><i>Seed.BeginsWith</i></b> search contains the following required attributes.</para>
''' <list type="bullet">
''' <item><b><i>Conjunction</i></b>
''' <para>Conjunctions are applied between <b>Seed.xSeed</b> search queries to create a tree of conditions.</para>
''' <para>Unless the application is adapted specifically to support these structures, a conjunction is required on all <b><i>xSeed</i></b> and <b><i>xSeed</i></b>nested elements.</para>
''' <para>When a conjunction value of <i><b><CODE>And</CODE></b></i> is used in the statement, the query is passed only if the absolute condition of the conjunction filter is met. For example, if a first search criteria resulted in ( <i><b><CODE>Patient-Use-of-Alcohol = "Yes"</CODE></b></i> ) as valid, then the conjunction <i><b><CODE>And</CODE></b></i> combined with a second search criteria resulting in ( <i><b><CODE>Patient-Health = "Good"</CODE></b></i> ) as valid would result in looking for both good patient health and patient alcohol use.</para>
''' <para>When a conjunction value of <i><b><CODE>Or</CODE></b></i> is used in the statement, the query is passed if either (or both) sides of the conjunction are true. This is particularly useful on searches for multiple values of the similar type. For example, if <i><b><CODE>Patient-Health = "Good"</CODE></b></i> were encountered first, then <i><b><CODE>Patient-Health = "Fair"</CODE></b></i> could be combined with the conjunction <i><b><CODE>Or</CODE></b></i> to specify finding both choices of health.</para>
''' <para>When a conjunction value of <i><b><CODE>And Not</CODE></b></i> is used in the statement, the query is passed only if the Not condition of the conjunction filter is met.</para>
''' <para>When a conjunction value of <i><b><CODE>Or Not</CODE></b></i> is used in the statement, the query is passed if either the Not condition of the conjunction filter is met, either with or without the left Or condition query.</para>
''' <para>When a conjunction value of <i><b><CODE>Stop</CODE></b></i> is used in the statement, evaluation is stopped and no further conditions are checked. A conjunction <i><b><CODE>Stop</CODE></b></i> means “end evaluation, nothing further is true from this <b>Seed.xSeed</b> query (at this array level).”</para></item>
''' </list>
''' <para><b>Recommended Attributes</b></para>
''' <para>The <b><i>Alias</i></b> attributes are standard.</para>
''' <para><b>Elements</b></para>
''' <para>When referenced from or built from an XML document, the names of the keys are constructed of various text values in the XML. They should be the same as the attribute value of <i><b><CODE>Key</CODE></b></i> if applied to the <i><b><CODE>Name</CODE></b></i> element of an exact matching condition.</para>
''' <para>The element tree has two branches—the left hand branch starting with <b><i>Seed.Name</i></b> in the normal case and the right hand branch starting with one of the value elements <b><i>Seed.Value</i></b> or <b><i>Seed.Values</i></b> in the normal case.</para>
''' <para>The <b><i>Seed.Name</i></b> element is a search for a complete match of the specified containing string. For a “<i><b><CODE>Type = Dog</CODE></b></i>”, this would find:</para>
''' <code>&lt;&gt;&lt;Seed:Name Key="Type"&gt; ... &lt;/Seed:Name&gt;</code>
''' <para>but not <code>&lt;KindOf&gt;&lt;Seed:Name Key="KindOf"&gt; ... &lt;/Seed:Name&gt;</code></para>
''' <para>The <b><i>Seed.Value</i></b> elements are also conducted as search for complete matches the specified containing value. For a “<i><b><CODE>Type = Dog</CODE></b></i>”, this would find:</para>
''' <code>&lt;&gt;&lt;Seed:Value Key="Dog"&gt; ... &lt;/Seed:Value&gt;</code>
''' <para>but not <code>&lt;Seed:Value Key="Workingdog"&gt; ... &lt;/Seed:Value&gt;</code></para>
''' <para><b>Arrays</b></para>
''' <para>This query supports arrays of Extensible Characters, Picture Menus and Seed Logicals as selected values in order to support searches of data collected by such arrays, such as birds, gems, numbers, pets, etc.</para>
''' </remarks>
Public Class xSeedBeginsWith
	' This class is a component of the parent class
	' <b>xResponse.Seed.Seed.Seed.xSeed</b>.
	
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	
	' Declare this parent container class object
	Private mvarXMLElement As XmlElement
	''' <summary>
	''' The private document owns the element; parts are copied in on each xmlNode read, so no node
	''' is shared with them.
	''' </summary>
	Private mvarXMLDOM As XmlDocument
	Private mvarIsEmpty As Boolean
	
	' Declare a status value for any error conditions
	Private iStatus As Integer
	
	' The class repositories
	Private mvareName As xSeedName
	''' <summary>
	''' Nothing in either field leaves the corresponding Seed:Name or Seed:Value element out. Output
	''' order is always Name, then Value.
	''' </summary>
	Private mvareValue As xSeedValue
	
	''' <summary>
	''' Returns the ClsNamespace value.
	''' </summary>
	''' <value>A string.</value>
	''' <remarks>
	''' <para><b>Usage</b></para>
	''' <code>sClsNamespace = <i>object</i>.ClsNamespace</code>
	''' </remarks>
	Public ReadOnly Property ClsNamespace() As String
		Get
			ClsNamespace = mvarClsNamespace
		End Get
	End Property
	
	''' <summary>
	''' Returns the NamespacePrefix value.
	''' </summary>
	''' <value>A string.</value>
	''' <remarks>
	''' <para><b>Usage</b></para>
	''' <code>sNamespacePrefix = <i>object</i>.NamespacePrefix</code>
	''' </remarks>
	Public ReadOnly Property NamespacePrefix() As String
		Get
			NamespacePrefix = mvarNamespacePrefix
		End Get
	End Property
	
	' Initialize the DOMElement
	Private Sub InitElement()
		
		' The element is created only once and becomes the document's single root; appending a
		' second element would throw, and after a load the imported root already fills
		' mvarXMLElement.
		If mvarXMLElement Is Nothing Then
			
			' Get a new DOMNode Element
			If mvarNamespacePrefix = "" Then
				' Since the constructor sets the prefix to Seed and nothing else in this class
				' assigns it, this unprefixed branch is only taken if that assignment changes.
				mvarXMLElement = mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
			Else
				' Example: prefix Seed and schema name BeginsWith give the qualified name
				' Seed:BeginsWith in the class namespace.
				mvarXMLElement = mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
			End If
			
			' Update the Document's DOMElement object
			mvarXMLDOM.AppendChild(mvarXMLElement)
			
		End If
		
	End Sub
	
	''' <summary>
	''' Returns the top-level XmlElement for this object.
	''' </summary>
	''' <returns>An XmlElement representing this object.</returns>
	''' <remarks>
	''' <para><b>Usage</b></para>
	''' <code>objXmlElement = <i>object</i>.xmlNode</code>
	''' <para>This function represents all instances of the corresponding <b><i>solraTra element</i></b> (in this case <b><i>xResponse.Seed.Seed.Seed.xSeed</i></b>) and is utilized for duplicating this element or making a temporary copy of it.</para>
	''' </remarks>
	Public ReadOnly Property xmlNode() As XmlElement
		Get
			
			' Update the nodes
			GenerateXML()
			
			' Return the object node
			xmlNode = mvarXMLElement
			
		End Get
	End Property
	
	''' <summary>
	''' Adds <b><i>xResponse.Seed.Seed.Seed.xSeed</i></b> data from the provided XmlNode object.
	''' </summary>
	''' <param name="objXMLNode">The XmlNode containing <b><i>xResponse.Seed.Seed.Seed.xSeed</i></b> data.</param>
	''' <returns>Boolean: True if successful, False if not.</returns>
	''' <remarks>
	''' <para><b>Usage</b></para>
	''' <code>bAdd = <i>object</i>.LoadXMLNode(ByRef objXMLNode As XmlNode)</code>
	''' <para>Valid input is an XmlElement object as follows.</para>
	''' <code>&lt;Seed:xSeed&gt; ... &lt/Seed:xSeed&gt;</code>
	''' <para>The corresponding <b>LoadXMLNode</b> is called by this function to complete the operation.</para>
	''' <para>This Element should normally not be loaded by the main instrument object but by its component object within the nested tree of objects.</para>
	''' </remarks>
	Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
		
		' LoadXMLNode - Add xResponse.Seed.Seed.Seed.xSeed data from the provided XMLNode object
		' Valid input is an XmlElement object <Seed:${cls_SchemaName)> </Seed:${cls_SchemaName)>
		
		Try
			
			' Very clean load code - just a call to the node load
			' functions on each child element!  Why not just flatten
			' this entire tree and add the schema elements to this
			' level?  Uh...actually that would make some sense...but we
			' will maintain parallel structure with object model to aid
			' those taking the object model and converting it to
			' native platform libraries...also, this keeps programmers
			' from trying to write mega-methods with one entry point
			' for xml processing.
			
			' To paraphrase a friend:
			' A flattened schema could be likened to a sea voyage where
			' the navigator was responsible for receiving and transcribing
			' all methods of communication...which, if you lost the
			' previous method and received the new, hopefully the new
			' was comprehensive...or if you embraced the changes as you
			' received them and updated the current course accordingly
			' even if the methods were incomplete,
			
			With mvarXMLDOM
				' Only one root element is allowed, so the old root and everything under it is
				' removed before the new node is appended; otherwise AppendChild would throw.
				If .DocumentElement IsNot Nothing Then
					' Remove the root node
					.RemoveChild(.DocumentElement)
				End If
				
				If Not (objXMLNode Is Nothing) Then
					' A deep import is needed because the node may belong to another XmlDocument;
					' the caller's node itself is not modified.
					.AppendChild(.ImportNode(objXMLNode, True))
				End If
				
				' After this, the attribute getters read the imported element; attributes it lacks
				' come back as empty strings.
				LoadNodes()
			End With
			
			' Failures anywhere in the import or in the parts' loads return False without the
			' exception, and changes made before the failure stay in place.
			LoadXMLNode = True
			
		Catch e As Exception
			
			' Trap error
			LoadXMLNode = False
			
		End Try
		
	End Function
	
	Public Sub New()
		' The document must exist before any member runs, because InitElement and LoadXMLNode both
		' work through it. The element is created lazily on first use.
		MyBase.New()
		
		' ensure that the DOM is initialized prior to processing
		Call InitDOM()
		
		' Set the NamespacePrefix
		mvarNamespacePrefix = "Seed"
		
		' Set the class namespace
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/Seed/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Query/01/Seed/01/"
		' The root is Seed:BeginsWith. The child names Seed:Name and Seed:Value are written and
		' queried with the literal Seed prefix, so they do not follow mvarNamespacePrefix.
		mvarClsSchemaName = "BeginsWith"
		
	End Sub
	
	' Initialize the DOMDocument
	Private Sub InitDOM()
		' One document per instance, so elements never move between instances without an import.
		mvarXMLDOM = New System.Xml.XmlDocument
	End Sub
	
	''' <summary>
	''' Runs on every xmlNode read, which returns the live element rather than a copy. Child
	''' elements are dropped and rebuilt from the parts, so anything added to them by hand is lost;
	''' the element's own attributes, including Conjunction, and any non-element children are kept.
	''' </summary>
	Private Sub GenerateXML()
		
		' Declare local variables
		Dim objNodes As XmlNodeList
		Dim objNode As XmlNode
		Dim objAttr As XmlAttribute
		Dim objNewNode As XmlNode
		Dim objChildNode As XmlNode
		
		' First, make sure we have an element assigned to our class
		InitElement()
		
		' The purpose of this function is to create an updated set of
		' xml nodes for this object and all its properties.  In order
		' to do this we will simply rebuild this entire object's node
		' set.  This prevents the need to test, set or capture values
		' during object usage - instead we simply call xmlNode to
		' update the nodes before outputting.
		
		' This procedure only fires when we want to access the xml, so
		' we will use brute force:  remove all nodes anytime
		' xmlNode is called and rebuild from scratch each time.
		
		' Remove all nodes from the parent node
		objNodes = mvarXMLElement.SelectNodes("./*")
		' Materialized into a list first so that removals do not disturb enumerating the
		' selection.
		For	Each objNode In objNodes.Cast(Of XmlNode)().ToList()
			mvarXMLElement.RemoveChild(objNode)
		Next 
		objNodes = Nothing
		
		' Rebuild this node's objects' xml
		
		' This object's child objects are represented as
		' independent collections, not necessarily properties - so we
		' need to populate such properties.
		
		' Update the node's objects
		
		' Process the namespace-qualified child nodes of this node
		
		' Process eName node
		If Not (mvareName Is Nothing) Then
			
			' Get a new element node and append it to our element
			objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "Seed:Name", mvareName.ClsNamespace))
			
			' Clone of all nodes from current object to this one
			
			' Import each object's attributes prior to
			' adding the child nodes
			For Each objAttr In mvareName.xmlNode.Attributes
				' SetNamedItem replaces any attribute of the same name, so each attribute name
				' appears once on the new Seed:Name element.
				objNewNode.Attributes.SetNamedItem(objAttr.Clone)
			Next 
			
			' Now import/add each child node from the current object
			' into our preferred node
			For Each objChildNode In mvareName.xmlNode.ChildNodes
				' Imported copies are detached from the part: an edit made through eName reaches
				' the output on the next xmlNode read, not before.
				objNewNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode.CloneNode(True), True))
			Next 
			
			' Delete the temporary new node
			objNewNode = Nothing
			
		End If
		
		' Process eValue node
		If Not (mvareValue Is Nothing) Then
			
			' Get a new element node and append it to our element
			objNewNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(xml.XmlNodeType.Element, "Seed:Value", mvareValue.ClsNamespace))
			
			' Clone of all nodes from current object to this one
			
			' Import each object's attributes prior to
			' adding the child nodes
			For Each objAttr In mvareValue.xmlNode.Attributes
				objNewNode.Attributes.SetNamedItem(objAttr.Clone)
			Next 
			
			' Now import/add each child node from the current object
			' into our preferred node
			For Each objChildNode In mvareValue.xmlNode.ChildNodes
				' Same for the Value part: its children are copied, and later edits through eValue
				' show only after the next rebuild.
				objNewNode.AppendChild(mvarXMLDOM.ImportNode(objChildNode.CloneNode(True), True))
			Next 
			
			' Delete the temporary new node
			objNewNode = Nothing
			
		End If
		
		' Clean up the object's node
		objChildNode = Nothing
		objAttr = Nothing
		
	End Sub
	
	''' <summary>
	''' Adopts the loaded root as this object's element, then fills the parts from its first
	''' Seed:Name and first Seed:Value children; later duplicates are ignored. NSManager has to map
	''' the Seed prefix to the namespace those children use.
	''' </summary>
	Private Sub LoadNodes()
		
		' Declare local variables
		Dim objNodes As XmlNodeList
		Dim objNewNode As XmlNode
		
		' Set Root (temporarily)
		mvarXMLElement = mvarXMLDOM.DocumentElement
		
		' The root's name is not checked; the imported element is kept with its own name and
		' attributes until the next load.
		With mvarXMLElement
			
			' Process namespace-qualified child nodes for this object
			
			' Process eName
			objNewNode = .SelectSingleNode("Seed:Name", NSManager)
			If Not (objNewNode Is Nothing) Then
				
				' A part that exists is loaded in place. If the input has no Seed:Name child, the
				' earlier part is dropped and not written out again by GenerateXML.
				If mvareName Is Nothing Then
					mvareName = New xSeedName
				End If
				
				' objNewNode is not nothing
				' Add the xml for this node
				mvareName.loadxmlnode(objNewNode)
				
				' Delete the node
				objNewNode = Nothing
				
			End If
			
			' Process eValue
			objNewNode = .SelectSingleNode("Seed:Value", NSManager)
			If Not (objNewNode Is Nothing) Then
				
				' Likewise for Value: reused when present, dropped when the input lacks
				' Seed:Value.
				If mvareValue Is Nothing Then
					mvareValue = New xSeedValue
				End If
				
				' objNewNode is not nothing
				' Add the xml for this node
				mvareValue.loadxmlnode(objNewNode)
				
				' Delete the node
				objNewNode = Nothing
				
			End If
			
		End With
		
		' Clear Node
		objNodes = Nothing
		objNewNode = Nothing
		
	End Sub
	
	''' <summary>
	''' Returns or sets the value of the Conjunction attribute.
	''' </summary>
	''' <value>A member of the <b>xCondition</b> enumeration identifying the conjunction for the <b>BeginsWith</b> criteria.</value>
	''' <remarks>
	''' <para><b>Usage</b></para>
	''' <code>sConjunction = <i>object</i>.aConjunction
	''' <i>object</i>.aConjunction = sConjunction</code>
	''' </remarks>
	Public Property aConjunction() As Object
		Get
			
			' Make sure we have an element
			InitElement()
			
			' Return the attribute
			aConjunction = mvarXMLElement.GetAttribute("Conjunction")
			
		End Get
		Set
			
			' Make sure we have an element
			InitElement()
			
			' Set the attribute
			Select Case value
				' The five legal conjunctions. And Not and Or Not contain a single space, so a
				' value such as AndNot does not match and falls to the branch below.
				Case "And", "Or", "And Not", "Or Not", "Stop"
					' legal values
				Case Else
					' Handle error
					If mvarSTValidations Then
						' Raises only when mvarSTValidations is set, leaving the attribute
						' unchanged because the setter exits here. Example message for AndNot:
						' Invalid enumeration value 'AndNot' for element BeginsWith. With
						' validations off, the value is stored unchecked.
						Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xSeedBeginsWith.aConjunction", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
					End If
			End Select
			
			' Set the attribute
			mvarXMLElement.SetAttribute("Conjunction", value)
			
		End Set
	End Property
	
	''' <summary>
	''' Returns or sets the value of the ID attribute.
	''' </summary>
	''' <value>A string containing a logical search element ID.</value>
	''' <remarks>
	''' <para><b>Usage</b></para>
	''' <code>sID = <i>object</i>.aID
	''' <i>object</i>.aID = sID</code>
	''' </remarks>
	Public Property aID() As Object
		Get
			
			' Make sure we have an element
			InitElement()
			
			' Return the attribute
			aID = mvarXMLElement.GetAttribute("ID")
			
		End Get
		Set
			
			' Make sure we have an element
			InitElement()
			
			' Set the attribute
			mvarXMLElement.SetAttribute("ID", value)
			
		End Set
	End Property
	
	''' <summary>
	''' Returns or sets a string containing classification data for this <b>Seed</b> object.
	''' </summary>
	''' <value>A string containing classification data.</value>
	''' <remarks>
	''' <para><b>Description</b></para>
	''' <code>sClass = <i>object</i>.aClass
	''' <i>object</i>.aClass = sClass</code>
	''' </remarks>
	Public Property aClass() As Object
		Get
			
			' Make sure we have an element
			InitElement()
			
			' Return the attribute
			aClass = mvarXMLElement.GetAttribute("Class")
			
		End Get
		Set
			
			' Make sure we have an element
			InitElement()
			
			' Set the attribute
			mvarXMLElement.SetAttribute("Class", value)
			
		End Set
	End Property
	
	''' <summary>
	''' Returns or sets an alias for this <b>Seed</b> object.
	''' </summary>
	''' <value>A string containing the local alias.</value>
	''' <remarks>
	''' <para><b>Usage</b></para>
	''' <code>sAlias = <i>object</i>.aAlias
	''' <i>object</i>.aAlias = sAlias</code>
	''' </remarks>
	Public Property aAlias() As Object
		Get
			
			' Make sure we have an element
			InitElement()
			
			' Return the attribute
			aAlias = mvarXMLElement.GetAttribute("Alias")
			
		End Get
		Set
			
			' Make sure we have an element
			InitElement()
			
			' Set the attribute
			mvarXMLElement.SetAttribute("Alias", value)
			
		End Set
	End Property
	
	''' <summary>
	''' Returns or sets a key for this object.
	''' </summary>
	''' <value>A string containing a key for this <b>Seed</b> object to use in other Seed references.</value>
	''' <remarks>
	''' <para><b>Usage</b></para>
	''' <code>sKey = <i>object</i>.aKey
	''' <i>object</i>.aKey = sKey</code>
	''' <para>The <b><i>Key</i></b> attribute stores a temporary value referencing this response for use in a current session.  Key values are generally not stored in a persistent structure, though documents containing only temporary and reference data can be used to store a dataset dynamically.  They are used between two instruments of an object-collection, between two instances of the same object, or between two elements within the same instrument.</para>
	''' <para>The Key attribute is an internally assigned value which points to a target data set using a text string.  The target for the key must be unambiguous and remain constant within the whole session [e.g. referencing a particular birth-date of John Doe by Key would point to a single date].</para>
	''' <para>Key attributes must start with an alpha or underscore <i><b><CODE>(_)</CODE></b></i> character, and be followed by a group of zero or more alphanumeric characters and/or underscores.  There is no limit to the length, but the XML parsing software might have some limitations.</para>
	''' </remarks>
	Public Property aKey() As Object
		Get
			
			' Make sure we have an element
			InitElement()
			
			' Return the attribute
			aKey = mvarXMLElement.GetAttribute("Key")
			
		End Get
		Set
			
			' Make sure we have an element
			InitElement()
			
			' Set the attribute
			mvarXMLElement.SetAttribute("Key", value)
			
		End Set
	End Property
	
	''' <summary>
	''' Returns or sets the capitalization structure of the eKey.
	''' </summary>
	''' <value>A member of the <b>xCase</b> enumeration identifying how the Key will be capitalized.</value>
	''' <remarks>
	''' <para><b>Usage</b></para>
	''' 
	''' <code>sKeyCase = <i>object</i>.aKeyCase
	''' <i>object</i>.aKeyCase = sKeyCase</code>
	''' <para>Key attributes are not case sensitive and will be displayed by the Key Case values <i><b><CODE>Title</CODE></b></i>, <i><b><CODE>Lower</CODE></b></i>, and so on.  When <i><b><CODE>Mixed</CODE></b></i> is the value of the <i><b><CODE>Key Case</CODE></b></i>, a second attribute <i><b><CODE>Mixed Case</CODE></b></i> is added to hold the value of the text.  When <i><b><CODE>Mixed</CODE></b></i> is used as a <i><b><CODE>Key Case</CODE></b></i>, the Search objects will not function properly.</para>
	''' <para>When values are referenced by <i><b><CODE>As</CODE></b></i> statements to create keys, the optional attribute <i><b><CODE>Key Case</CODE></b></i> will have a value of Lower, Upper, Title, or Mixed to identify the definitive case usage<b><i>Pronoun Person Case</i></b> attribute may be added indicating the manner of addressing the subject of the Key.</para>
	''' </remarks>
	Public Property aKeyCase() As Object
		Get
			
			' Make sure we have an element
			InitElement()
			
			' Return the attribute
			aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
			
		End Get
		Set
			
			' Make sure we have an element
			InitElement()
			
			' Set the attribute
			Select Case value
				Case "Title", "Lower", "Upper", "Mixed"
					' legal values
				Case Else
					' Handle error
					If mvarSTValidations Then
						' Raises only when mvarSTValidations is set; otherwise an invalid case
						' value is written as given. Example: Invalid enumeration value 'Camel'
						' for element BeginsWith.
						Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xSeedBeginsWith.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
					End If
			End Select
			
			' Set the attribute
			mvarXMLElement.SetAttribute("KeyCase", value)
			
		End Set
	End Property
	
	''' <summary>
	''' Returns or sets the type attribute.
	''' </summary>
	''' <value>a string containing the data type.</value>
	''' <remarks>
	''' <para><b>Usage</b></para>
	''' <code>sType = <i>object</i>.aType
	''' <i>object</i>.aType = sType</code>
	''' <para>The value applies to the <b><i>Seed.xSeed</i></b> and all of its child elements.</para>
	''' </remarks>
	Public Property aType() As Object
		Get
			
			' Make sure we have an element
			InitElement()
			
			' Return the attribute
			aType = mvarXMLElement.GetAttribute("Type")
			
		End Get
		Set
			
			' Make sure we have an element
			InitElement()
			
			' Set the attribute
			mvarXMLElement.SetAttribute("Type", value)
			
		End Set
	End Property
	
	''' <summary>
	''' Returns or sets the <b>xResponse.Seed.Seed.Seed.xSeed</b> subtype.
	''' </summary>
	''' <value>A string containing the subtype.</value>
	''' <remarks>
	''' <para><b>Usage</b></para>
	''' <code>sSubtype = <i>object</i>.aSubtype
	''' <i>object</i>.aSubtype = sSubtype</code>
	''' <para>The value applies to the <b><i>Seed.xSeed</i></b> and all of its child elements.</para>
	''' </remarks>
	Public Property aSubtype() As Object
		Get
			
			' Make sure we have an element
			InitElement()
			
			' Return the attribute
			aSubtype = mvarXMLElement.GetAttribute("Subtype")
			
		End Get
		Set
			
			' Make sure we have an element
			InitElement()
			
			' Set the attribute
			mvarXMLElement.SetAttribute("Subtype", value)
			
		End Set
	End Property
	
	''' <summary>
	''' Returns or sets the href attribute of the root node of this object.
	''' </summary>
	''' <value>Any string value.</value>
	''' <remarks>
	''' <para><b>Usage</b></para>
	''' <code>sHref = <i>object</i>.aHref
	''' <i>object</i>.aHref = sHref</code>
	''' <para>The attribute applies to the <b>xResponse.Seed.Seed.Seed.xSeed</b> element and is used to add a link URL to the element that is separate from or not included in the element data.  The urlreceived as input must be pre-processed and fully-qualified from the server perspective.</para>
	''' </remarks>
	Public Property ahref() As Object
		Get
			
			' Make sure we have an element
			InitElement()
			
			' Return the attribute
			ahref = mvarXMLElement.GetAttribute("href")
			
		End Get
		Set
			
			' Make sure we have an element
			InitElement()
			
			' Set the attribute
			mvarXMLElement.SetAttribute("href", value)
			
		End Set
	End Property
	
	''' <summary>
	''' Returns or sets an xSeedName object.
	''' </summary>
	''' <value>An <b>xResponse.Seed.Seed.Seed.xSeed.xSeedName</b> object.</value>
	''' <remarks>
	''' <para><b>Usage</b></para>
	''' <code>objxSeedName = <i>object</i>.eName
	''' <i>object</i>.eName = objxSeedName</code>
	''' <para>This method applies to both variable and constant names thereby providing a supplement to the regular text for adding special attributes to the text.</para>
	''' </remarks>
	Public Property eName() As xSeedName
		Get
			
			' Make sure we have an element
			InitElement()
			
			' Return the element
			If mvareName Is Nothing Then
				' Reading eName creates an empty part on first access, which then produces a
				' Seed:Name element on every later xmlNode read, even if nothing is set on it.
				mvareName = New xSeedName
			End If
			' The held object is returned, not a copy; setting eName to Nothing drops Seed:Name
			' from the next output.
			eName = mvareName
			
		End Get
		Set
			
			' Make sure we have an element
			InitElement()
			
			' Set the element
			mvareName = value
			
		End Set
	End Property
	
	''' <summary>
	''' Returns or sets an xSeedValue object.
	''' </summary>
	''' <value>An <b>xResponse.Seed.Seed.Seed.xSeed.xSeedValue</b> object.</value>
	''' <remarks>
	''' <para><b>Usage</b></para>
	''' <code>objxSeedValue = <i>object</i>.eValue
	''' <i>object</i>.eValue = objxSeedValue</code>
	''' </remarks>
	Public Property eValue() As xSeedValue
		Get
			
			' Make sure we have an element
			InitElement()
			
			' Return the element
			If mvareValue Is Nothing Then
				' Reading eValue likewise creates an empty part, and Seed:Value is written from
				' then on.
				mvareValue = New xSeedValue
			End If
			' Returns the held object itself; assigning Nothing drops Seed:Value from the next
			' output.
			eValue = mvareValue
			
		End Get
		Set
			
			' Make sure we have an element
			InitElement()
			
			' Set the element
			mvareValue = value
			
		End Set
	End Property
	
End Class
