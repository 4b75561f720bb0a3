' Wraps a single Instance element with the EMR prefix inside an XmlDocument that the object owns,
' and exposes its attributes and text content as properties. It has no child parts: GenerateXML
' only clears element children, and LoadNodes only rebinds the root to the loaded document's root.
' InitElement creates the root only when first needed, so each accessor calls it before touching
' the element. LoadXMLNode replaces that root with a copy of a given node.
Option Explicit On
Imports System.Xml
Public Class xEMRInstance
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    ''' <summary>
    ''' Root element of mvarXMLDOM. It is Nothing until InitElement runs, and again after Nothing is
    ''' loaded. After LoadXMLNode it is the imported copy and keeps the input's name.
    ''' </summary>
    Private mvarXMLElement As XmlElement
    Private mvarXMLDOM As XmlDocument
    ''' <summary>
    ''' Set by the vString setter to choose between the innerXml and innerText paths.
    ''' </summary>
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
    ''' Builds EMR:Instance in the class namespace on first use and makes it the document root;
    ''' later calls reuse it.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = CType(mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace), XmlElement)
            Else
                mvarXMLElement = CType(mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace), XmlElement)
            End If
            mvarXMLDOM.appendChild(mvarXMLElement)
        End If
    End Sub
    ''' <summary>
    ''' Each read clears the root's element children before returning the live root. Example: after
    ''' loading an Instance that holds the text abc and a child element x, reading xmlNode leaves
    ''' only the text abc.
    ''' </summary>
    Public ReadOnly Property xmlNode() As XmlElement
        Get
            Call GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property
    ''' <summary>
    ''' Returns True once the copy is in place. Passing Nothing removes the current root, adds none,
    ''' and still returns True. mvarXMLElement then becomes Nothing, and the next accessor builds a
    ''' fresh empty root.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        ' Load this class from the passed xml node
        ' load each element
        ' load elements
        ' Assume that objNode is in the correct format...
        Dim objDOM As XmlDocument, objElement As XmlElement
        Try
            objDOM = mvarXMLDOM

            ' Add the node to the target
            If Not objDOM.documentElement Is Nothing Then objDOM.removeChild(objDOM.documentElement)

            ' importNode deep-copies the node into this document, so the caller's node stays
            ' unattached and later changes to it are not seen here.
            If Not objXMLNode Is Nothing Then objDOM.appendChild(objDOM.importNode(objXMLNode, True))

            ' Load it into the variables
            Call LoadNodes()
            objDOM = Nothing
            LoadXMLNode = True
        Catch err_ As Exception
            LoadXMLNode = False
        End Try

    End Function
    ''' <summary>
    ''' Sets the names that InitElement uses and creates the document; no element exists yet.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Dim objDOM As XmlDocument, objElement As XmlElement, iCount As Integer, objXMLDOMAttribute As XmlAttribute

        ' Setup DOM
        Call InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "Instance"
        End Sub
    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument

    End Sub
    Private Sub GenerateXML()
        Dim objElement As XmlElement, objNode As XmlNode, objNodeList As XmlNodeList, objChildNode As XmlNode, objAttribute As XmlAttribute

        Call InitElement()

        ' Remove all the current child nodes
        objNodeList = mvarXMLElement.SelectNodes("./*")
        For Each objNode In objNodeList
            Call mvarXMLElement.RemoveChild(objNode)
        Next
        objNodeList = Nothing

        objChildNode = Nothing
        objAttribute = Nothing
    End Sub
    ''' <summary>
    ''' Only rebinds mvarXMLElement. With no parts to load, the accessors read attributes and text
    ''' straight from the imported root.
    ''' </summary>
    Private Sub LoadNodes()
        Dim objElement As XmlElement, objNode As XmlNode, objXmlElement As XmlElement, objNodeList As XmlNodeList
        Dim mvarNewXMLElement As XmlElement, mvarXMLAttribute As XmlElement

            ' The XML Element may change if the definition of this file in the schema
            ' has a non-tree type structure
            mvarXMLElement = CType(mvarXMLDOM.documentElement, XmlElement)

    End Sub
    ''' <summary>
    ''' getAttribute returns an empty string for a missing attribute, and the other attribute
    ''' properties below behave the same way.
    ''' </summary>
    Public Property aID() As Object
        Get
            Call InitElement()
            aID = mvarXMLElement.getAttribute("ID")
        End Get
        Set(ByVal objValue As Object)
              Call InitElement()
                mvarXMLElement.setAttribute("ID", CType(objValue, String))

        End Set
    End Property
    Public Property aClass() As Object
        Get
            Call InitElement()
            aClass = mvarXMLElement.getAttribute("Class")
        End Get
        Set(ByVal objValue As Object)
              Call InitElement()
                mvarXMLElement.setAttribute("Class", CType(objValue, String))

        End Set
    End Property
    Public Property aAlias() As Object
        Get
            Call InitElement()
            aAlias = mvarXMLElement.getAttribute("Alias")
        End Get
        Set(ByVal objValue As Object)
              Call InitElement()
                mvarXMLElement.setAttribute("Alias", CType(objValue, String))

        End Set
    End Property
    Public Property aKey() As Object
        Get
            Call InitElement()
            aKey = mvarXMLElement.getAttribute("Key")
        End Get
        Set(ByVal objValue As Object)
              Call InitElement()
                mvarXMLElement.setAttribute("Key", CType(objValue, String))

        End Set
    End Property
    Public Property aKeyCase() As Object
        Get
            Call InitElement()
            aKeyCase = mvarXMLElement.getAttribute("KeyCase")
        End Get
        Set(ByVal objValue As Object)
            Call InitElement()
            ' Values other than the four listed raise only when mvarSTValidations is set;
            ' otherwise they are stored unchanged.
            Select Case objValue
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRInstance.aKeyCase", "Invalid enumeration value '" + objValue + "'" + " for element " + mvarXMLElement.localName)
            End Select
            mvarXMLElement.setAttribute("KeyCase", CType(objValue, String))
        End Set
    End Property
    Public Property aType() As Object
        Get
            Call InitElement()
            aType = mvarXMLElement.getAttribute("Type")
        End Get
        Set(ByVal objValue As Object)
              Call InitElement()
                mvarXMLElement.setAttribute("Type", CType(objValue, String))

        End Set
    End Property
    Public Property aSubtype() As Object
        Get
            Call InitElement()
            aSubtype = mvarXMLElement.getAttribute("Subtype")
        End Get
        Set(ByVal objValue As Object)
              Call InitElement()
                mvarXMLElement.setAttribute("Subtype", CType(objValue, String))

        End Set
    End Property
    Public Property ahref() As Object
        Get
            Call InitElement()
            ahref = mvarXMLElement.getAttribute("href")
        End Get
        Set(ByVal objValue As Object)
              Call InitElement()
                mvarXMLElement.setAttribute("href", CType(objValue, String))

        End Set
    End Property
    ''' <summary>
    ''' The getter returns innerText, which joins the text of all descendants. Example: an element
    ''' holding a and a child with b reads as "ab".
    ''' </summary>
    Public Property vString() As String
        Get
            Call InitElement()
            vString = mvarXMLElement.innerText
        End Get
        Set(ByVal objValue As String)
            Call InitElement()
            ' Nothing counts as not empty, so it takes the innerText path.
            If Not objValue Is Nothing Then
                If objValue.Length = 0 Or objValue = "" Then
                    mvarIsEmpty = True
                Else
                    mvarIsEmpty = False
                End If
            Else
                mvarIsEmpty = False
            End If
            ' An empty value goes through innerXml, which removes all existing children. A
            ' non-empty value goes through innerText, so markup is escaped: "a<b" is stored as
            ' text and written as "a&lt;b".
            If mvarIsEmpty Then
                mvarXMLElement.innerXml = objValue
            Else
                mvarXMLElement.innerText = objValue
            End If
        End Set
    End Property

End Class
