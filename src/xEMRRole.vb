' Wraps a single Role element in its own private XmlDocument and exposes its attributes and text
' as properties. LoadXMLNode deep-imports a given node and makes it the element the properties
' work on, while xmlNode hands back that element after GenerateXML strips its child elements.
' InitElement creates the element lazily, so properties can be set on a new instance before any
' load. Role has no child collection, so its content is the attribute set and the text held by
' vString.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports System.Windows.Forms
Public Class xEMRRole
	'local variable(s) to hold property value(s)
	Private mvarNamespacePrefix As String 'local copy
    Private mvarNamespace As String 'local copy
    Private mvarClsNamespace As String 'local copy
    Private mvarClsSchemaName As String 'local copy

	Private mvarXMLElement As System.Xml.XmlElement 'Variable to hold the root node
	Private mvarXMLDOM As System.Xml.XmlDocument 'Variable to hold the XMLDOM object used by
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer 'status of the initialize

	'Return the namespace for this collection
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
	''' Builds EMR:Role in the class namespace on first use and makes it the document element; later
	''' calls find the field set, whether by this method or by LoadNodes, and do nothing.
	''' </summary>
	Private Sub InitElement()
		'check to see if the XML Element has been established yet
		If mvarXMLElement Is Nothing Then
			'instantiate the XML object
			If mvarNamespacePrefix = "" Then
				mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
			Else
				mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
			End If
			mvarXMLDOM.AppendChild(mvarXMLElement)
		End If
	End Sub

	'return the XMLDOM document node created
	Public ReadOnly Property xmlNode() As System.Xml.XmlElement
		Get
			' Every read strips child elements first, so nested markup loaded from a source node
			' does not come back out; attributes and text nodes stay.
			GenerateXML()
			xmlNode = mvarXMLElement
		End Get
	End Property

	'load the XMLDOM object with an XML node
	Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
		Try
			With mvarXMLDOM
				' The old document element must go first because the document accepts only one;
				' the import copies the whole subtree, so the caller's node stays in its own
				' document.
				If Not .DocumentElement Is Nothing Then
					.RemoveChild(.DocumentElement)
				End If
				' A null node leaves the document empty and LoadNodes sets the element to Nothing,
				' yet the function still returns True; the next property access then builds a
				' fresh empty Role.
				If Not objXMLNode Is Nothing Then
					.AppendChild(.ImportNode(objXMLNode, True))
				End If
				LoadNodes()
			End With
			LoadXMLNode = True
		Catch objException As Exception
			LoadXMLNode = False
		End Try
	End Function

	Public Sub New()
		InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "Role"
    End Sub

	Private Sub InitDOM()
		mvarXMLDOM = New System.Xml.XmlDocument
	End Sub

    'create the XMLDOM document node using the properties
    Private Sub GenerateXML()
        InitElement()
        Dim mvarNodeList As XmlNodeList = mvarXMLElement.SelectNodes("./*")

        Dim objChild As System.Xml.XmlNode
        Dim objNewChild As System.Xml.XmlNode
        Dim objAttribute As System.Xml.XmlAttribute
        For Each objChild In mvarNodeList
            mvarXMLElement.RemoveChild(objChild)
        Next

        mvarNodeList = Nothing
        objNewChild = Nothing
        objAttribute = Nothing
    End Sub


    Private Sub LoadNodes()
        ' Points the properties at the imported node; nothing else is read here, since every value
        ' is fetched from the element on demand.
        mvarXMLElement = mvarXMLDOM.DocumentElement
    End Sub
    Public Property aID() As Object
        Get
            InitElement()
            ' GetAttribute returns an empty string for a missing attribute; all these attributes
            ' are written without a namespace.
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("ID", CStr(value))
        End Set
    End Property

    Public Property aClass() As Object
        Get
            InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Class", CStr(value))
        End Set
    End Property

    Public Property aAlias() As Object
        Get
            InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Alias", CStr(value))
        End Set
    End Property

    Public Property aKey() As Object
        Get
            InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Key", CStr(value))
        End Set
    End Property

    Public Property aKeyCase() As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            InitElement()

            ' Only Title, Lower, Upper and Mixed pass silently; other values raise only while the
            ' shared validation flag is on, before the write, and otherwise are stored as given.
            Select Case Value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If modxResponseEMR0011VBn40.mvarSTValidations Then
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRRole.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select

            mvarXMLElement.SetAttribute("KeyCase", CStr(Value))
        End Set
    End Property

    Public Property aType() As Object
        Get
            InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Type", CStr(value))
        End Set
    End Property

    Public Property aSubtype() As Object
        Get
            InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", CStr(value))
        End Set
    End Property

    Public Property ahref() As Object
        Get
            InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("href", CStr(value))
        End Set
    End Property

	Public Property vString() As String
		Get
			InitElement()
			' InnerText joins the text of every descendant, so after loading a Role with nested
			' elements this returns all their text together until a read of xmlNode strips them.
			vString = mvarXMLElement.InnerText
		End Get
		Set(ByVal Value As String)
			InitElement()
			' Only a zero-length string counts as empty; Nothing counts as not empty and takes the
			' InnerText branch.
			If Not Value Is Nothing Then If Value.Length = 0 Or Value = "" Then mvarIsEmpty = True Else mvarIsEmpty = False Else mvarIsEmpty = False
			' An empty string goes through InnerXml, which clears every child node. Other values
			' go through InnerText, which escapes markup, so "a<b" is stored as text and written
			' as "a&lt;b".
			If mvarIsEmpty Then
				mvarXMLElement.InnerXml = Value
			Else
				mvarXMLElement.InnerText = Value
			End If
		End Set
	End Property
End Class
