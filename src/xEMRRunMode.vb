Option Explicit On
Option Infer Off
Imports System.Xml

''' <summary>
''' Wraps one EMR:RunMode element, held as the root of a private XmlDocument. The element is created
''' on first use and is replaced wholesale by LoadXMLNode.
''' </summary>
Public Class xEMRRunMode
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    Private mvarXMLElement As XmlElement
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
    ''' A document holds only one root element, so the element is built only while none is held.
    ''' This makes it harmless to call before every property access.
    ''' </summary>
    Private Sub InitElement()
        
    'initializes the element with its parent dom
        'if the element has already been initialized, do nothing
        If mvarXMLElement Is Nothing Then
            
            If mvarNamespacePrefix = "" Then
                
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                ' With prefix "EMR" and schema name "RunMode" this gives the qualified name
                ' "EMR:RunMode" in the class namespace.
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            
            'add self to parent document
            mvarXMLDOM.AppendChild(mvarXMLElement)
            
        End If 'not already initialized
        
    End Sub
    
    ''' <summary>
    ''' Returns the live element, not a copy, so later property writes show up in it. It belongs to
    ''' this object's own XmlDocument and must be imported before a caller adds it to another
    ''' document.
    ''' </summary>
    Public ReadOnly Property xmlNode() As XmlElement
        Get
            
        'generate the xml
            GenerateXML()
            xmlNode = mvarXMLElement
            
        End Get
    End Property
    
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        
        ' The old root must go before the import is appended, since a document takes only one
        ' root. If objXMLNode is Nothing the document ends up empty and the held element becomes
        ' Nothing. The next property access then builds a fresh empty element.
        Try
            
            'destroys any existing data and resets the object,
            'then loads the object with data from the xml node
            With mvarXMLDOM
                
                'remove all child nodes under the parent dom element
                If Not (.DocumentElement Is Nothing) Then .RemoveChild(.DocumentElement)
                
                'copy the new node as a child of the parent dom element
                'the copied node will carry with it any child nodes
                If Not (objXMLNode Is Nothing) Then .AppendChild(.ImportNode(objXMLNode, True))
                
                'load the node elements into their object properties
                LoadNodes()
                
            End With
            
            'retrieve return value
            LoadXMLNode = True
            
        Catch ex As Exception
            
            ' Any exception ends here. Steps already taken are not undone, so the old root may
            ' already have been removed.
            LoadXMLNode = False
            
        End Try
        
    End Function
    
    ''' <summary>
    ''' InitDOM has to run before any element can be created. No element exists until a property or
    ''' xmlNode is first used.
    ''' </summary>
    Public Sub New()
        
        InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "RunMode"
        
    End Sub
    
    Private Sub InitDOM()
        
        'the xDOM is an XmlDocument object that the object
        'uses to create elements and attributes
        mvarXMLDOM = New XmlDocument
        
    End Sub
    
    Private Sub GenerateXML()
        
        'builds child xml from objects under the existing xmlnode
        Dim objXMLNodeList As XmlNodeList
        Dim objXMLNode As XmlNode
        Dim objXMLAttributeNode As XmlAttribute
        
        InitElement()
        
        'reset - remove existing nodes
        'remove all elements generated by this class
        objXMLNodeList = mvarXMLElement.SelectNodes("./*")
        For Each objXMLNode In objXMLNodeList
            mvarXMLElement.RemoveChild(objXMLNode)
        Next
        'release objects
        objXMLNodeList = Nothing
        objXMLNode = Nothing
        objXMLAttributeNode = Nothing
        
    End Sub
    
    ''' <summary>
    ''' After a load this is the imported root, or Nothing when nothing was imported.
    ''' </summary>
    Private Sub LoadNodes()
        
        'load child nodes of the current node into their objects
        mvarXMLElement = mvarXMLDOM.DocumentElement
        
    End Sub
    
    ''' <summary>
    ''' Getters also create the element on first use. GetAttribute returns an empty string, not
    ''' Nothing, for an absent attribute. Setters write the value as text, so 5 is stored as "5".
    ''' </summary>
    Public Property aID() As Object
        Get
            
            'initialize element if necessary
            InitElement()
            
            'get attribute value
            aID = mvarXMLElement.GetAttribute("ID")
            
        End Get
        Set(ByVal Value As Object)
            
            'initialize element in case this is the first property access
            InitElement()
            
            'set attribute value
            mvarXMLElement.SetAttribute("ID", Value)
            
        End Set
    End Property
    
    Public Property aClass() As Object
        Get
            
            'initialize element if necessary
            InitElement()
            
            'get attribute value
            aClass = mvarXMLElement.GetAttribute("Class")
            
        End Get
        Set(ByVal Value As Object)
            
            'initialize element in case this is the first property access
            InitElement()
            
            'set attribute value
            mvarXMLElement.SetAttribute("Class", Value)
            
        End Set
    End Property
    
    Public Property aAlias() As Object
        Get
            
            'initialize element if necessary
            InitElement()
            
            'get attribute value
            aAlias = mvarXMLElement.GetAttribute("Alias")
            
        End Get
        Set(ByVal Value As Object)
            
            'initialize element in case this is the first property access
            InitElement()
            
            'set attribute value
            mvarXMLElement.SetAttribute("Alias", Value)
            
        End Set
    End Property
    
    Public Property aKey() As Object
        Get
            
            'initialize element if necessary
            InitElement()
            
            'get attribute value
            aKey = mvarXMLElement.GetAttribute("Key")
            
        End Get
        Set(ByVal Value As Object)
            
            'initialize element in case this is the first property access
            InitElement()
            
            'set attribute value
            mvarXMLElement.SetAttribute("Key", Value)
            
        End Set
    End Property
    
    ''' <summary>
    ''' Accepted values are "Title", "Lower", "Upper" and "Mixed". Others are stored as given unless
    ''' modxResponseEMR0011VBn40.mvarSTValidations is True. In that case error vbObjectError + 4 is
    ''' raised before the write and the stored value stays unchanged.
    ''' </summary>
    Public Property aKeyCase() As Object
        Get
            
            'initialize element if necessary
            InitElement()
            
            'get attribute value
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
            
        End Get
        Set(ByVal Value As Object)
            
            'initialize element in case this is the first property access
            InitElement()
            
            'validate that new value is acceptable
            Select Case Value
                
                Case "Title", "Lower", "Upper", "Mixed"	'no action - valid
                    
                Case Else
                    If modxResponseEMR0011VBn40.mvarSTValidations Then
                        
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRRunMode.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                        
                    End If
                    
            End Select
            
            'set attribute value
            mvarXMLElement.SetAttribute("KeyCase", Value)
            
        End Set
    End Property
    
    Public Property aType() As Object
        Get
            
            'initialize element if necessary
            InitElement()
            
            'get attribute value
            aType = mvarXMLElement.GetAttribute("Type")
            
        End Get
        Set(ByVal Value As Object)
            
            'initialize element in case this is the first property access
            InitElement()
            
            'set attribute value
            mvarXMLElement.SetAttribute("Type", Value)
            
        End Set
    End Property
    
    Public Property aSubtype() As Object
        Get
            
            'initialize element if necessary
            InitElement()
            
            'get attribute value
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
            
        End Get
        Set(ByVal Value As Object)
            
            'initialize element in case this is the first property access
            InitElement()
            
            'set attribute value
            mvarXMLElement.SetAttribute("Subtype", Value)
            
        End Set
    End Property
    
    Public Property ahref() As Object
        Get
            
            'initialize element if necessary
            InitElement()
            
            'get attribute value
            ahref = mvarXMLElement.GetAttribute("href")
            
        End Get
        Set(ByVal Value As Object)
            
            'initialize element in case this is the first property access
            InitElement()
            
            'set attribute value
            mvarXMLElement.SetAttribute("href", Value)
            
        End Set
    End Property
    
    Public Property vString() As String
        Get
            
            'initialize element if necessary
            InitElement()
            
            'get property value
            vString = mvarXMLElement.InnerText
            
        End Get
        Set(ByVal Value As String)
            
            'initialize element in case this is the first property access
            InitElement()
            
            ' An empty string goes through InnerXml, which removes every child node and leaves no
            ' content. Other text goes through InnerText, which escapes markup: "a<b" is stored as
            ' text, not parsed.
            If Not (Value Is Nothing) Then
                If ((Value.Length = 0) Or (Value = "")) Then
                    mvarIsEmpty = True
                Else
                    mvarIsEmpty = False
                End If
            Else
                ' Nothing does not count as empty and takes the InnerText path.
                mvarIsEmpty = False
            End If
            
            
            'set property value
            If mvarIsEmpty Then
                mvarXMLElement.InnerXml = Value
            Else
                mvarXMLElement.InnerText = Value
            End If
            
        End Set
    End Property
    
End Class
