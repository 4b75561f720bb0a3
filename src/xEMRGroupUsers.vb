' Wraps a GroupUsers element in its own private XmlDocument. Its attributes are exposed as
' properties and its User children as an xEMRUserCol. Reading goes through LoadXMLNode, which
' deep-imports the given node, then LoadNodes, which rebuilds the collection from the direct User
' children. Writing goes the other way: each read of xmlNode calls GenerateXML, which clears the
' element's child elements and appends a fresh copy of every user's own xmlNode. InitElement
' creates the element lazily on first use, so properties work on a new instance without a prior
' load, and attributes survive regeneration because only child elements are rebuilt.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports System.Windows.Forms
Public Class xEMRGroupUsers
	'local variable(s) to hold property value(s)
	Private mvarNamespacePrefix As String 'local copy
	Private mvarNamespace As String 'local copy
    Private mvarClsNamespace As String 'local copy
    Private mvarClsSchemaName As String 'local copy
	Private mvarXMLElement As System.Xml.XmlElement 'Variable to hold the root node
	Private mvarXMLDOM As System.Xml.XmlDocument 'Variable to hold the XMLDOM object used by
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer 'status of the initialize
	''' <summary>
	''' Holds the users read by LoadNodes or set through eUserCol; while it is Nothing, GenerateXML
	''' writes no User children.
	''' </summary>
	Private mvareUserCol As Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRUserCol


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
	''' Creates the root element only once; with the prefix set in the constructor it is named
	''' EMR:GroupUsers in the class namespace and appended as the document element, which
	''' XmlDocument accepts only while the document has none.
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
			' Rebuilds the children from mvareUserCol on every read, so changes made to the
			' collection since the last read are included; the element returned still belongs to
			' this object's document, so a caller placing it elsewhere must import it.
			GenerateXML()
			xmlNode = mvarXMLElement
		End Get
	End Property

	'load the XMLDOM object with an XML node
	Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
		Try
			' The document can hold only one document element, so the old one is removed before
			' the new copy goes in; ImportNode with True copies the whole subtree and leaves the
			' caller's node where it was.
			With mvarXMLDOM
				If Not .DocumentElement Is Nothing Then
					.RemoveChild(.DocumentElement)
				End If
				' With a null node the document stays empty, LoadNodes sets the element to Nothing
				' and then fails calling SelectNodes on the null root, so the function returns
				' False; the next property access creates a fresh empty element.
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

	''' <summary>
	''' Only the DOM is created here; the root element waits for the first InitElement call, which
	''' needs the prefix and names set below.
	''' </summary>
	Public Sub New()
		InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "GroupUsers"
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

        If Not mvareUserCol Is Nothing Then
            Dim objxEMRUser As Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRUser
            For Each objxEMRUser In mvareUserCol
                If Not objxEMRUser.xmlNode Is Nothing Then
                    ' Each user's node lives in that user's own XmlDocument, so it is cloned and
                    ' imported into this document before it can be appended here.
                    mvarXMLElement.AppendChild(mvarXMLDOM.ImportNode(objxEMRUser.xmlNode.CloneNode(True), True))
                End If
            Next
        End If
        objNewChild = Nothing
		objAttribute = Nothing
	End Sub

	Private Sub LoadNodes()
		Dim objRootNode As System.Xml.XmlElement 'parent node to return
		Dim objNode As System.Xml.XmlNode

		' After a load the document element is the imported node, so the attribute properties
		' below read and write that node from here on.
		mvarXMLElement = mvarXMLDOM.DocumentElement

        objRootNode = mvarXMLElement
		Dim objNodeList As Xml.XmlNodeList
        ' Only direct children named User in the namespace bound to EMR by the shared namespace
        ' manager are matched; deeper descendants are ignored.
        objNodeList = objRootNode.SelectNodes("EMR:User", modxResponseEMR0011VBn40.NSManager)
        mvareUserCol = Nothing
        For Each objNode In objNodeList
            ' The collection is created only when a User is found; the users of an earlier load
            ' are cleared first.
            If mvareUserCol Is Nothing Then
                mvareUserCol = New xEMRUserCol
            End If
            ' Each node becomes a new xEMRUser holding its own deep copy, so later edits to a user
            ' reach this document only when GenerateXML copies them back.
            mvareUserCol.AddObjectNode(objNode)
        Next
        objNodeList = Nothing
        objRootNode = Nothing
        objNodeList = Nothing
		objNode = Nothing
	End Sub

    Public Property aID() As Object
        Get
            InitElement()
            ' GetAttribute returns an empty string when the attribute is absent, so an unset ID
            ' reads as an empty string; every attribute here is written without a namespace.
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

            ' Only Title, Lower, Upper and Mixed pass; any other value raises only while the
            ' shared mvarSTValidations flag is on, and then before the attribute is written, so
            ' the old value stays. With the flag off a value such as Bold is stored as given.
            Select Case Value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If modxResponseEMR0011VBn40.mvarSTValidations Then
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGroupUsers.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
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

    Public Property eUserCol() As Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRUserCol
        Get
            InitElement()
            ' Created on first read so callers can add users without a null check; after a load
            ' with no User children the field is Nothing and this getter supplies an empty
            ' collection.
            If mvareUserCol Is Nothing Then
                mvareUserCol = New Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRUserCol
            End If
            eUserCol = mvareUserCol
        End Get
        Set(ByVal Value As Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.xEMRUserCol)
            InitElement()
            ' The given collection object itself is kept, so later changes the caller makes to it
            ' show up in the next xmlNode.
            mvareUserCol = Value
        End Set
    End Property

End Class
