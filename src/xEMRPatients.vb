' Wraps single XML elements for a patient and group record schema, one class per element name,
' each with its own XmlDocument that holds that element as root. Each class builds its root lazily
' in InitElement, so every property first makes sure the element exists and then reads or writes
' attributes through GetAttribute and SetAttribute. LoadXMLNode replaces the root with an imported
' copy of a caller's node and rebinds the cached element. The xmlNode getter returns the live root
' after stripping its child elements. xEMRPatients keeps arbitrary XML as base64 text in the
' element body; the other three classes keep a plain string body through vString.
Option Explicit On

Imports System.Text
Imports System.Xml

#Region "xEMRPatients"
''' <summary>
''' Element named Patients under the EMR prefix, whose body carries embedded XML as base64 text
''' shared by AnyXMLNode and AnyXMLString, with the common set of string attributes beside it.
''' </summary>
Public Class xEMRPatients
' Declarations
	Private mvarNamespacePrefix As String
	''' <summary>
	''' The constructor sets this to the same URI as mvarClsNamespace, but InitElement reads only
	''' mvarClsNamespace when it builds the element.
	''' </summary>
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	''' <summary>
	''' Local element name that InitElement joins to the prefix; with the constructor values the
	''' qualified name is "EMR:Patients".
	''' </summary>
	Private mvarClsSchemaName As String
	''' <summary>
	''' Cached root of mvarXMLDOM. It is Nothing until InitElement runs, or after LoadXMLNode is
	''' given Nothing, so every accessor calls InitElement before touching it.
	''' </summary>
	Private mvarXMLElement As XmlElement
	''' <summary>
	''' Private document that owns the element. Nodes passed in are imported into it, and the node
	''' returned by xmlNode still belongs to it, so a caller must import that node before appending
	''' it to another document.
	''' </summary>
	Private mvarXMLDOM As XmlDocument
	
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer
' Properties
#Region "Properties"
		#Region "ClsNamespace"
			ReadOnly Property ClsNamespace() As String
				Get
						ClsNamespace = mvarClsNamespace
				End Get
			End Property
		#End Region
		#Region "NamespacePrefix"
			ReadOnly Property NamespacePrefix() As String
				Get
						NamespacePrefix = mvarNamespacePrefix
				End Get
			End Property
		#End Region
		#Region "InitElement"
			''' <summary>
			''' Later calls return at once while a cached element exists, so the root is created at
			''' most once per load. In the paths shown, the document has no root whenever
			''' mvarXMLElement is Nothing, so AppendChild never meets an existing document element.
			''' </summary>
			Private Sub InitElement()
				' Only initialize if empty
				If mvarXMLElement Is Nothing Then
					' With an empty prefix, CreateNode gets the bare name and the element uses
					' mvarClsNamespace as its default namespace. Otherwise the name is prefixed,
					' for example "EMR:" plus "Patients".
					If mvarNamespacePrefix = "" Then
							mvarXMLElement = DirectCast(mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace), XmlElement)
					Else
							mvarXMLElement = DirectCast(mvarXMLDOM.CreateNode(XmlNodeType.Element, (mvarNamespacePrefix & ":") + mvarClsSchemaName, mvarClsNamespace), XmlElement)
					End If
					mvarXMLDOM.AppendChild(mvarXMLElement)
				End If
			End Sub
		#End Region
	' Attributes
		#Region "xmlNode"
		''' <summary>
		''' Each read runs GenerateXML first, so every child element of the root is removed before
		''' the live element is returned. Attributes and text, including the base64 body, are kept.
		''' </summary>
		Public ReadOnly Property xmlNode() As XmlElement
			Get
				GenerateXML()
				xmlNode = mvarXMLElement
			End Get
		End Property
		''' <summary>
		''' Returns True once the node is loaded and False if any step throws, and the exception is
		''' dropped. Passing Nothing empties the document, and the next property access creates a
		''' fresh empty root through InitElement. The ByRef argument is never assigned, so the
		''' caller's node is left as it was.
		''' </summary>
		Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
				Try
					With mvarXMLDOM
						' The old root has to go first, because an XmlDocument accepts only one
						' document element and appending a second one would throw.
						If .DocumentElement IsNot Nothing Then
							.RemoveChild(.DocumentElement)
						End If
						If objXMLNode IsNot Nothing Then
								' ImportNode makes a deep copy owned by mvarXMLDOM, so later edits
								' through this object never reach the caller's original node.
								.AppendChild(.ImportNode(objXMLNode , True)) ' all child nodes imported as well
						End If
						' Rebinds mvarXMLElement to the new root. Without this step, the accessors
						' would keep editing the removed element and the loaded content would be
						' ignored.
						LoadNodes()
					End With
					LoadXMLNode = True
				Catch e As System.Exception
					LoadXMLNode = False
				End Try
				
			End Function
		#End Region
#End Region
' Methods
#Region "Sub New"
''' <summary>
''' Only the empty document is created here. The root element is built later by InitElement, after
''' the prefix, namespace and schema name below have been set.
''' </summary>
Public Sub New ()
	MyBase.New
	InitDOM()
	mvarNamespacePrefix = "EMR"
	mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
	mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
	mvarClsSchemaName = "Patients"
End Sub
#End Region
		#Region "InitDOM"
		Private Sub InitDOM()
			mvarXMLDOM = New Xml.XmlDocument
		End Sub
		#End Region
		#Region "GenerateXML"
		Private Sub GenerateXML()
				Dim OldNodes As Xml.XmlNodeList
				Dim OldNode As Xml.XmlNode
				Dim xnDoc As Xml.XmlNode
				Dim xad As Xml.XmlAttribute
				
				InitElement()
				
				' Remove Old Object Nodes
				OldNodes = mvarXMLElement.SelectNodes("./*")
				For Each OldNode In OldNodes
					mvarXMLElement.RemoveChild(OldNode)
				Next OldNode
				OldNodes = Nothing
				xnDoc = Nothing
				xad = Nothing
		End Sub
		#End Region
		#Region "LoadNodes"
			''' <summary>
			''' Called only from LoadXMLNode after the document root has been replaced. The cached
			''' element then follows the new root, or becomes Nothing when no node was loaded.
			''' </summary>
			Private Sub LoadNodes()
				Dim xnChild As XmlNode
				
				Dim xaA As XmlAttribute
				mvarXMLElement =  mvarXMLDOM.DocumentElement
				
			End Sub
		#End Region
	' Attributes

#Region "Attributes"
	#Region "aID"
		''' <summary>
		''' Like every attribute property here, the getter returns the attribute text, or an empty
		''' string when the attribute is absent. The setter converts the value with CStr and
		''' overwrites any earlier value.
		''' </summary>
		Property aID() As Object
			Get
 				InitElement()
						aID = mvarXMLElement.GetAttribute("ID")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("ID", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "aClass"
		Property aClass() As Object
			Get
 				InitElement()
						aClass = mvarXMLElement.GetAttribute("Class")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("Class", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "aAlias"
		Property aAlias() As Object
			Get
 				InitElement()
						aAlias = mvarXMLElement.GetAttribute("Alias")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("Alias", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "aKey"
		Property aKey() As Object
			Get
 				InitElement()
						aKey = mvarXMLElement.GetAttribute("Key")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("Key", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "aKeyCase"
		''' <summary>
		''' The getter does no checking, so a value that arrived through LoadXMLNode comes back as
		''' stored, whether or not it is one of the four accepted spellings.
		''' </summary>
		Property aKeyCase() As Object
			Get
 				InitElement()
						aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						' Only the four listed spellings pass. Any other value raises an error
						' numbered from vbObjectError, and the write is skipped, but only when
						' mvarSTValidations is set. Otherwise the value is written unchanged on
						' the next step, so "Sentence" would be stored as given.
						Select Case Value
							Case "Title", "Lower", "Upper", "Mixed"
								' Value OK
							Case Else
								If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRPatients.aKeyCase", _
									"Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
						End Select
						mvarXMLElement.SetAttribute("KeyCase", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "aType"
		Property aType() As Object
			Get
 				InitElement()
						aType = mvarXMLElement.GetAttribute("Type")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("Type", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "aSubtype"
		Property aSubtype() As Object
			Get
 				InitElement()
						aSubtype = mvarXMLElement.GetAttribute("Subtype")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("Subtype", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "ahref"
		Property ahref() As Object
			Get
 				InitElement()
						ahref = mvarXMLElement.GetAttribute("href")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("href", CStr(Value))
			End Set
		End Property
	#End Region
#End Region
	#Region "AnyXMLNode"
		''' <summary>
		''' Decodes the base64 body back into XML and returns a deep clone of its root, owned by a
		''' throwaway document. Changing the returned node leaves this element's stored text
		''' untouched. Unlike AnyXMLString, there is no "Mixed:" check here; ':' is not a base64
		''' character, so such text makes FromBase64String throw.
		''' </summary>
		Property AnyXMLNode As XmlNode
			Get
 				InitElement()
				Dim xdoc As XmlDocument
				Dim AnyNode As XmlNode
				xdoc = New XmlDocument
				' Decodes with UTF-8, as the setter does. Empty InnerText
				' makes LoadXml throw XmlException, and text that is not base64 throws
				' FormatException. Example: "<a/>" is stored as "PGEvPg==".
				xdoc.LoadXml(System.Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(mvarXMLElement.InnerText)))
				AnyNode = xdoc.DocumentElement.CloneNode(True)
				AnyXMLNode = AnyNode
			End Get
			Set(ByVal Value As XmlNode)
 				InitElement()
                ' Nothing is rejected with an exception rather than clearing the stored body.
                If Value IsNot Nothing Then
                  If TypeOf (Value) Is XmlNode  OR  TypeOf (Value) Is XmlElement Then
					
					' The node's full markup, including its own tag and any namespace declarations
					' in OuterXml, is encoded as UTF-8 and then base64. It is written as the
					' element's only text, replacing any earlier children. The same encoding is
					' used by the AnyXMLString setter, so either property can read what the other
					' wrote.
					mvarXMLElement.InnerText = System.Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Value.OuterXml))
				  Else
					Throw (New Exception("Object value is not type of either XmlNode or XmlElement"))
				  End If
                Else
				Throw (New Exception("Object value is Nothing"))
                End If
			End Set
		End Property
	#End Region
	#Region "AnyXMLString"
		Property AnyXMLString As String
			Get
 				InitElement()
				' Text that begins with "Mixed:" is treated as something other than base64 and
				' yields Nothing instead of a decode error. Any other text is decoded, and empty
				' text decodes to an empty string, so an element that was never set returns "".
				If (mvarXMLElement.InnerText.StartsWith("Mixed:") = False) Then
					AnyXMLString = System.Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(mvarXMLElement.InnerText))
				Else
					Return nothing
				End If
			End Get
			Set(ByVal Value As String)
				InitElement()
				Dim xmlDoc As System.Xml.XmlDocument
				xmlDoc = New System.Xml.XmlDocument()
				Try
					' Nothing, or an empty or whitespace-only string, leaves the stored content unchanged.
					If Value IsNot Nothing AndAlso Value.Trim().Length > 0 Then
						' LoadXml serves only as a well-formedness test and the parsed document is
						' discarded. The caller's original string, not a reserialised form, is
						' what gets encoded, so its whitespace and formatting are kept exactly.
						xmlDoc.LoadXml(Value)
                        If xmlDoc.InnerXml <> "" Then
                            mvarXMLElement.InnerText = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Value))
                        Else
                            Throw (New Exception("XmlString is not WelFormed"))
                        End If
					End if
				Catch ex As System.Xml.XmlException
					' A parse failure surfaces as a plain Exception carrying only this message;
					' the XmlException and its line and position details are not attached.
					Throw (New Exception("XmlString is not WelFormed"))
				End Try
			End Set
		End Property
	#End Region
End Class
#End Region
#Region "xEMRPatientsNamespace"
''' <summary>
''' Element named PatientsNamespace, with the same lazy root, loading and attribute handling as
''' xEMRPatients, but its body is a plain string through vString instead of embedded XML.
''' </summary>
Public Class xEMRPatientsNamespace
' Declarations
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	Private mvarXMLElement As XmlElement
	Private mvarXMLDOM As XmlDocument
	
	''' <summary>
	''' Written only by the vString setter to record whether the last value was an empty string;
	''' that flag chooses InnerXml over InnerText.
	''' </summary>
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer
' Properties
#Region "Properties"
		#Region "ClsNamespace"
			ReadOnly Property ClsNamespace() As String
				Get
						ClsNamespace = mvarClsNamespace
				End Get
			End Property
		#End Region
		#Region "NamespacePrefix"
			ReadOnly Property NamespacePrefix() As String
				Get
						NamespacePrefix = mvarNamespacePrefix
				End Get
			End Property
		#End Region
		#Region "InitElement"
			''' <summary>
			''' Builds "EMR:PatientsNamespace" under mvarClsNamespace on first use and makes it the
			''' document root. Later calls keep the cached element.
			''' </summary>
			Private Sub InitElement()
				' Only initialize if empty
				If mvarXMLElement Is Nothing Then
					If mvarNamespacePrefix = "" Then
							mvarXMLElement = DirectCast(mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace), XmlElement)
					Else
							mvarXMLElement = DirectCast(mvarXMLDOM.CreateNode(XmlNodeType.Element, (mvarNamespacePrefix & ":") + mvarClsSchemaName, mvarClsNamespace), XmlElement)
					End If
					mvarXMLDOM.AppendChild(mvarXMLElement)
				End If
			End Sub
		#End Region
	' Attributes
		#Region "xmlNode"
		''' <summary>
		''' GenerateXML removes any child elements before the live root is returned. A body written
		''' by vString is a text node, so it stays.
		''' </summary>
		Public ReadOnly Property xmlNode() As XmlElement
			Get
				GenerateXML()
				xmlNode = mvarXMLElement
			End Get
		End Property
		''' <summary>
		''' Same contract as in xEMRPatients: the old root is removed before the deep import,
		''' LoadNodes rebinds the cached element, and the result is True on success and False on any
		''' exception.
		''' </summary>
		Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
				Try
					With mvarXMLDOM
						If .DocumentElement IsNot Nothing Then
							.RemoveChild(.DocumentElement)
						End If
						If objXMLNode IsNot Nothing Then
								.AppendChild(.ImportNode(objXMLNode , True)) ' all child nodes imported as well
						End If
						LoadNodes()
					End With
					LoadXMLNode = True
				Catch e As System.Exception
					LoadXMLNode = False
				End Try
				
			End Function
		#End Region
#End Region
' Methods
#Region "Sub New"
''' <summary>
''' The root element is deferred to InitElement, which reads the name and namespace fields set
''' below.
''' </summary>
Public Sub New ()
	MyBase.New
	InitDOM()
	mvarNamespacePrefix = "EMR"
	mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
	mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
	mvarClsSchemaName = "PatientsNamespace"
End Sub
#End Region
		#Region "InitDOM"
		Private Sub InitDOM()
			mvarXMLDOM = New Xml.XmlDocument
		End Sub
		#End Region
		#Region "GenerateXML"
		''' <summary>
		''' Removes element children only. A root built by this class keeps its vString text, while
		''' nested elements that came in through LoadXMLNode are dropped on the first xmlNode read.
		''' </summary>
		Private Sub GenerateXML()
				Dim OldNodes As Xml.XmlNodeList
				Dim OldNode As Xml.XmlNode
				Dim xnDoc As Xml.XmlNode
				Dim xad As Xml.XmlAttribute
				
				InitElement()
				
				' Remove Old Object Nodes
				OldNodes = mvarXMLElement.SelectNodes("./*")
				For Each OldNode In OldNodes
					mvarXMLElement.RemoveChild(OldNode)
				Next OldNode
				OldNodes = Nothing
				xnDoc = Nothing
				xad = Nothing
		End Sub
		#End Region
		#Region "LoadNodes"
			''' <summary>
			''' Points the cached element at whatever root LoadXMLNode left, or at Nothing.
			''' </summary>
			Private Sub LoadNodes()
				Dim xnChild As XmlNode
				
				Dim xaA As XmlAttribute
				mvarXMLElement =  mvarXMLDOM.DocumentElement
				
			End Sub
		#End Region
	' Attributes

#Region "Attributes"
	#Region "aID"
		''' <summary>
		''' The getter returns "" when the attribute is absent, and the setter writes CStr of the
		''' value. The other attribute properties below follow the same pattern.
		''' </summary>
		Property aID() As Object
			Get
 				InitElement()
						aID = mvarXMLElement.GetAttribute("ID")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("ID", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "aClass"
		Property aClass() As Object
			Get
 				InitElement()
						aClass = mvarXMLElement.GetAttribute("Class")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("Class", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "aAlias"
		Property aAlias() As Object
			Get
 				InitElement()
						aAlias = mvarXMLElement.GetAttribute("Alias")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("Alias", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "aKey"
		Property aKey() As Object
			Get
 				InitElement()
						aKey = mvarXMLElement.GetAttribute("Key")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("Key", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "aKeyCase"
		Property aKeyCase() As Object
			Get
 				InitElement()
						aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						' Invalid spellings raise only when mvarSTValidations is set; otherwise
						' they are stored like valid ones.
						Select Case Value
							Case "Title", "Lower", "Upper", "Mixed"
								' Value OK
							Case Else
								If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRPatientsNamespace.aKeyCase", _
									"Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
						End Select
						mvarXMLElement.SetAttribute("KeyCase", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "aType"
		Property aType() As Object
			Get
 				InitElement()
						aType = mvarXMLElement.GetAttribute("Type")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("Type", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "aSubtype"
		Property aSubtype() As Object
			Get
 				InitElement()
						aSubtype = mvarXMLElement.GetAttribute("Subtype")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("Subtype", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "ahref"
		Property ahref() As Object
			Get
 				InitElement()
						ahref = mvarXMLElement.GetAttribute("href")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("href", CStr(Value))
			End Set
		End Property
	#End Region
#End Region
	#Region "String Value"
	''' <summary>
	''' InnerText joins all descendant text. After LoadXMLNode of
	''' &lt;EMR:PatientsNamespace&gt;&lt;x&gt;a&lt;/x&gt;b&lt;/EMR:PatientsNamespace&gt;, this
	''' returns "ab", and a later xmlNode read drops the &lt;x&gt; element along with its "a".
	''' </summary>
	Property vString() As String
	        Get
		        InitElement()
                vString = (mvarXMLElement.InnerText)
	        End Get
	        Set(ByVal Value As String)
		        InitElement()
		        If Value IsNot Nothing Then
                  ' An empty string goes through InnerXml, which clears all children. Any other
                  ' value goes through InnerText, which also replaces all children and escapes
                  ' markup, so "a<b" is serialised as "a&lt;b".
                  If (((Value.Length = 0) Or (Value = ""))) Then
			        mvarIsEmpty = True
                  Else
			        mvarIsEmpty = False
                  End If
                Else
		        mvarIsEmpty = False
                End If
		        If mvarIsEmpty Then
			        mvarXMLElement.InnerXml = Value
		        Else
                    mvarXMLElement.InnerText = (Value)
		        End If
                    
	        End Set
	    End Property
#End Region
End Class
#End Region
#Region "xEMRGroupNew"
''' <summary>
''' Element named GroupNew, built the same way as xEMRPatientsNamespace: lazy root, imported loads,
''' attribute properties and a string body.
''' </summary>
Public Class xEMRGroupNew
' Declarations
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	Private mvarXMLElement As XmlElement
	Private mvarXMLDOM As XmlDocument
	
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer
' Properties
#Region "Properties"
		#Region "ClsNamespace"
			ReadOnly Property ClsNamespace() As String
				Get
						ClsNamespace = mvarClsNamespace
				End Get
			End Property
		#End Region
		#Region "NamespacePrefix"
			ReadOnly Property NamespacePrefix() As String
				Get
						NamespacePrefix = mvarNamespacePrefix
				End Get
			End Property
		#End Region
		#Region "InitElement"
			''' <summary>
			''' Creates "EMR:GroupNew" as the document root on first use. Every accessor below
			''' depends on this running before it touches mvarXMLElement.
			''' </summary>
			Private Sub InitElement()
				' Only initialize if empty
				If mvarXMLElement Is Nothing Then
					If mvarNamespacePrefix = "" Then
							mvarXMLElement = DirectCast(mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace), XmlElement)
					Else
							mvarXMLElement = DirectCast(mvarXMLDOM.CreateNode(XmlNodeType.Element, (mvarNamespacePrefix & ":") + mvarClsSchemaName, mvarClsNamespace), XmlElement)
					End If
					mvarXMLDOM.AppendChild(mvarXMLElement)
				End If
			End Sub
		#End Region
	' Attributes
		#Region "xmlNode"
		''' <summary>
		''' Returns the live root rather than a copy, after GenerateXML has removed its child
		''' elements. Changes the caller makes to it change this object.
		''' </summary>
		Public ReadOnly Property xmlNode() As XmlElement
			Get
				GenerateXML()
				xmlNode = mvarXMLElement
			End Get
		End Property
		''' <summary>
		''' Removing the old root before importing keeps the document at one element. Any exception,
		''' including one from ImportNode, becomes a False result.
		''' </summary>
		Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
				Try
					With mvarXMLDOM
						If .DocumentElement IsNot Nothing Then
							.RemoveChild(.DocumentElement)
						End If
						If objXMLNode IsNot Nothing Then
								.AppendChild(.ImportNode(objXMLNode , True)) ' all child nodes imported as well
						End If
						LoadNodes()
					End With
					LoadXMLNode = True
				Catch e As System.Exception
					LoadXMLNode = False
				End Try
				
			End Function
		#End Region
#End Region
' Methods
#Region "Sub New"
Public Sub New ()
	MyBase.New
	InitDOM()
	mvarNamespacePrefix = "EMR"
	mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
	mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
	mvarClsSchemaName = "GroupNew"
End Sub
#End Region
		#Region "InitDOM"
		Private Sub InitDOM()
			mvarXMLDOM = New Xml.XmlDocument
		End Sub
		#End Region
		#Region "GenerateXML"
		Private Sub GenerateXML()
				Dim OldNodes As Xml.XmlNodeList
				Dim OldNode As Xml.XmlNode
				Dim xnDoc As Xml.XmlNode
				Dim xad As Xml.XmlAttribute
				
				InitElement()
				
				' Remove Old Object Nodes
				OldNodes = mvarXMLElement.SelectNodes("./*")
				For Each OldNode In OldNodes
					mvarXMLElement.RemoveChild(OldNode)
				Next OldNode
				OldNodes = Nothing
				xnDoc = Nothing
				xad = Nothing
		End Sub
		#End Region
		#Region "LoadNodes"
			''' <summary>
			''' The rebinding here is what makes the attribute accessors see the loaded node instead
			''' of the root that was removed.
			''' </summary>
			Private Sub LoadNodes()
				Dim xnChild As XmlNode
				
				Dim xaA As XmlAttribute
				mvarXMLElement =  mvarXMLDOM.DocumentElement
				
			End Sub
		#End Region
	' Attributes

#Region "Attributes"
	#Region "aID"
		''' <summary>
		''' The getter returns "" for a missing attribute, and the setter overwrites with CStr of
		''' the value.
		''' </summary>
		Property aID() As Object
			Get
 				InitElement()
						aID = mvarXMLElement.GetAttribute("ID")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("ID", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "aClass"
		Property aClass() As Object
			Get
 				InitElement()
						aClass = mvarXMLElement.GetAttribute("Class")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("Class", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "aAlias"
		Property aAlias() As Object
			Get
 				InitElement()
						aAlias = mvarXMLElement.GetAttribute("Alias")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("Alias", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "aKey"
		Property aKey() As Object
			Get
 				InitElement()
						aKey = mvarXMLElement.GetAttribute("Key")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("Key", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "aKeyCase"
		Property aKeyCase() As Object
			Get
 				InitElement()
						aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						' Any value outside the four accepted spellings raises only when
						' mvarSTValidations is set, and is otherwise written as given.
						Select Case Value
							Case "Title", "Lower", "Upper", "Mixed"
								' Value OK
							Case Else
								If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGroupNew.aKeyCase", _
									"Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
						End Select
						mvarXMLElement.SetAttribute("KeyCase", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "aType"
		Property aType() As Object
			Get
 				InitElement()
						aType = mvarXMLElement.GetAttribute("Type")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("Type", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "aSubtype"
		Property aSubtype() As Object
			Get
 				InitElement()
						aSubtype = mvarXMLElement.GetAttribute("Subtype")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("Subtype", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "ahref"
		Property ahref() As Object
			Get
 				InitElement()
						ahref = mvarXMLElement.GetAttribute("href")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("href", CStr(Value))
			End Set
		End Property
	#End Region
#End Region
	#Region "String Value"
	''' <summary>
	''' The getter returns the concatenated text of the element and all its descendants. The setter
	''' replaces every child, so assigning "x" leaves a single text node "x".
	''' </summary>
	Property vString() As String
	        Get
		        InitElement()
                vString = (mvarXMLElement.InnerText)
	        End Get
	        Set(ByVal Value As String)
		        InitElement()
		        If Value IsNot Nothing Then
                  ' Sets the flag for an empty string only. Nothing and non-empty values both
                  ' clear it and take the InnerText path.
                  If (((Value.Length = 0) Or (Value = ""))) Then
			        mvarIsEmpty = True
                  Else
			        mvarIsEmpty = False
                  End If
                Else
		        mvarIsEmpty = False
                End If
		        If mvarIsEmpty Then
			        mvarXMLElement.InnerXml = Value
		        Else
                    mvarXMLElement.InnerText = (Value)
		        End If
                    
	        End Set
	    End Property
#End Region
End Class
#End Region
#Region "xEMRGroup"
''' <summary>
''' Element named Group, with the same lazy root, load and attribute handling as xEMRGroupNew and a
''' plain string body through vString.
''' </summary>
Public Class xEMRGroup
' Declarations
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	Private mvarXMLElement As XmlElement
	Private mvarXMLDOM As XmlDocument
	
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer
' Properties
#Region "Properties"
		#Region "ClsNamespace"
			ReadOnly Property ClsNamespace() As String
				Get
						ClsNamespace = mvarClsNamespace
				End Get
			End Property
		#End Region
		#Region "NamespacePrefix"
			ReadOnly Property NamespacePrefix() As String
				Get
						NamespacePrefix = mvarNamespacePrefix
				End Get
			End Property
		#End Region
		#Region "InitElement"
			''' <summary>
			''' Creates "EMR:Group" under mvarClsNamespace as the document root the first time any
			''' accessor needs it.
			''' </summary>
			Private Sub InitElement()
				' Only initialize if empty
				If mvarXMLElement Is Nothing Then
					If mvarNamespacePrefix = "" Then
							mvarXMLElement = DirectCast(mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace), XmlElement)
					Else
							mvarXMLElement = DirectCast(mvarXMLDOM.CreateNode(XmlNodeType.Element, (mvarNamespacePrefix & ":") + mvarClsSchemaName, mvarClsNamespace), XmlElement)
					End If
					mvarXMLDOM.AppendChild(mvarXMLElement)
				End If
			End Sub
		#End Region
	' Attributes
		#Region "xmlNode"
		''' <summary>
		''' Returns the live root owned by this object's document, after GenerateXML has stripped
		''' its child elements.
		''' </summary>
		Public ReadOnly Property xmlNode() As XmlElement
			Get
				GenerateXML()
				xmlNode = mvarXMLElement
			End Get
		End Property
		''' <summary>
		''' True after the imported copy becomes the root and the cached element is rebound; False
		''' if any step throws. Passing Nothing leaves an empty document until InitElement runs
		''' again.
		''' </summary>
		Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
				Try
					With mvarXMLDOM
						If .DocumentElement IsNot Nothing Then
							.RemoveChild(.DocumentElement)
						End If
						If objXMLNode IsNot Nothing Then
								.AppendChild(.ImportNode(objXMLNode , True)) ' all child nodes imported as well
						End If
						LoadNodes()
					End With
					LoadXMLNode = True
				Catch e As System.Exception
					LoadXMLNode = False
				End Try
				
			End Function
		#End Region
#End Region
' Methods
#Region "Sub New"
Public Sub New ()
	MyBase.New
	InitDOM()
	mvarNamespacePrefix = "EMR"
	mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
	mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
	mvarClsSchemaName = "Group"
End Sub
#End Region
		#Region "InitDOM"
		Private Sub InitDOM()
			mvarXMLDOM = New Xml.XmlDocument
		End Sub
		#End Region
		#Region "GenerateXML"
		''' <summary>
		''' Drops nested elements but keeps text nodes, so a string body set through vString
		''' survives repeated xmlNode reads.
		''' </summary>
		Private Sub GenerateXML()
				Dim OldNodes As Xml.XmlNodeList
				Dim OldNode As Xml.XmlNode
				Dim xnDoc As Xml.XmlNode
				Dim xad As Xml.XmlAttribute
				
				InitElement()
				
				' Remove Old Object Nodes
				OldNodes = mvarXMLElement.SelectNodes("./*")
				For Each OldNode In OldNodes
					mvarXMLElement.RemoveChild(OldNode)
				Next OldNode
				OldNodes = Nothing
				xnDoc = Nothing
				xad = Nothing
		End Sub
		#End Region
		#Region "LoadNodes"
			''' <summary>
			''' Runs after LoadXMLNode swaps the root; it is the only place, besides InitElement,
			''' that assigns the cached element.
			''' </summary>
			Private Sub LoadNodes()
				Dim xnChild As XmlNode
				
				Dim xaA As XmlAttribute
				mvarXMLElement =  mvarXMLDOM.DocumentElement
				
			End Sub
		#End Region
	' Attributes

#Region "Attributes"
	#Region "aID"
		''' <summary>
		''' An absent attribute reads as "". Setting converts with CStr and replaces the earlier
		''' value.
		''' </summary>
		Property aID() As Object
			Get
 				InitElement()
						aID = mvarXMLElement.GetAttribute("ID")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("ID", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "aClass"
		Property aClass() As Object
			Get
 				InitElement()
						aClass = mvarXMLElement.GetAttribute("Class")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("Class", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "aAlias"
		Property aAlias() As Object
			Get
 				InitElement()
						aAlias = mvarXMLElement.GetAttribute("Alias")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("Alias", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "aKey"
		Property aKey() As Object
			Get
 				InitElement()
						aKey = mvarXMLElement.GetAttribute("Key")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("Key", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "aKeyCase"
		Property aKeyCase() As Object
			Get
 				InitElement()
						aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						' "Title", "Lower", "Upper" and "Mixed" pass silently. Other values raise
						' only when mvarSTValidations is set, and otherwise fall through to the
						' write below.
						Select Case Value
							Case "Title", "Lower", "Upper", "Mixed"
								' Value OK
							Case Else
								If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGroup.aKeyCase", _
									"Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
						End Select
						mvarXMLElement.SetAttribute("KeyCase", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "aType"
		Property aType() As Object
			Get
 				InitElement()
						aType = mvarXMLElement.GetAttribute("Type")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("Type", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "aSubtype"
		Property aSubtype() As Object
			Get
 				InitElement()
						aSubtype = mvarXMLElement.GetAttribute("Subtype")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("Subtype", CStr(Value))
			End Set
		End Property
	#End Region
	#Region "ahref"
		Property ahref() As Object
			Get
 				InitElement()
						ahref = mvarXMLElement.GetAttribute("href")
			End Get
			Set(ByVal Value As Object)
 				InitElement()
						mvarXMLElement.SetAttribute("href", CStr(Value))
			End Set
		End Property
	#End Region
#End Region
	#Region "String Value"
	''' <summary>
	''' After a load, the getter returns the combined text of all descendants, not only the direct
	''' text of the element.
	''' </summary>
	Property vString() As String
	        Get
		        InitElement()
                vString = (mvarXMLElement.InnerText)
	        End Get
	        Set(ByVal Value As String)
		        InitElement()
		        If Value IsNot Nothing Then
                  ' An empty string sets the flag, so the branch below clears the children through
                  ' InnerXml.
                  If (((Value.Length = 0) Or (Value = ""))) Then
			        mvarIsEmpty = True
                  Else
			        mvarIsEmpty = False
                  End If
                Else
		        mvarIsEmpty = False
                End If
		        If mvarIsEmpty Then
			        mvarXMLElement.InnerXml = Value
		        Else
                    ' InnerText escapes markup characters, so the value is stored as text and
                    ' never parsed as child elements.
                    mvarXMLElement.InnerText = (Value)
		        End If
                    
	        End Set
	    End Property
#End Region
End Class
#End Region
