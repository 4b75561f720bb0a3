' Keeps one XML element, EMR:Groups, inside a private XmlDocument and exposes its attributes and
' content as properties. The element's text doubles as a payload store. AnyXMLNode and
' AnyXMLString write the UTF-8 bytes of an XML fragment as base64 and decode them on read, so each
' can read what the other wrote. vString writes plain text into the same place. Every accessor
' first calls InitElement to create the element lazily, and after LoadXMLNode or the xmlNode
' setter swaps in an imported copy, LoadNodes points the held reference at the document element.
Option Strict Off
Option Explicit On

Public Class xEMRGroups

    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    Private mvarXMLElement As Xml.XmlElement
    Private mvarXMLDOM As Xml.XmlDocument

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
    ''' The prefix set in New gives the qualified name EMR:Groups in mvarClsNamespace. AppendChild
    ''' makes it the document element, which works only while the document has none, hence the
    ''' Nothing check.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    ''' <summary>
    ''' Imports a deep copy, so later edits here do not reach the caller's tree. Passing Nothing
    ''' leaves the document empty, and the next accessor builds a blank element. Exceptions are
    ''' caught and reported as False.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As Xml.XmlNode) As Boolean
        Try
            With mvarXMLDOM
                If Not .DocumentElement Is Nothing Then .RemoveChild(.DocumentElement)
                If Not objXMLNode Is Nothing Then .AppendChild(.ImportNode(objXMLNode, True))
                Call LoadNodes()
            End With
            LoadXMLNode = True
        Catch ex As Exception
            LoadXMLNode = False
        End Try
    End Function
    ''' <summary>
    ''' InitDOM must run first because every member uses mvarXMLDOM; the element is built on first
    ''' access.
    ''' </summary>
    Public Sub New()
        Call InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "Groups"
    End Sub

    Private Sub InitDOM()
        mvarXMLDOM = New Xml.XmlDocument
    End Sub
    Private Sub GenerateXML()
        Call InitElement()
        Dim mvarTmpNodeList As Xml.XmlNodeList
        Dim mvarTmpNode As Xml.XmlNode
        Dim mvarTmpXMLNode As Xml.XmlNode
        Dim mvarAttribute As Xml.XmlAttribute
        mvarTmpNodeList = mvarXMLElement.SelectNodes("./*")
        For Each mvarTmpNode In mvarTmpNodeList
            mvarXMLElement.RemoveChild(mvarTmpNode)
        Next
        mvarTmpNodeList = Nothing
        mvarTmpXMLNode = Nothing
        mvarAttribute = Nothing
    End Sub
    Private Sub LoadNodes()
        mvarXMLElement = mvarXMLDOM.DocumentElement
    End Sub

#Region " Attributes "

    ''' <summary>
    ''' Attribute getters return an empty string when the attribute is absent, and reading one on a
    ''' fresh object creates the element.
    ''' </summary>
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

    ''' <summary>
    ''' Title, Lower, Upper and Mixed are accepted; any other value raises an error only when
    ''' mvarSTValidations is true, and is otherwise stored as given.
    ''' </summary>
    Public Property aKeyCase() As Object
        Get
            Call InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            Select Case Value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else : If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRGroups.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            mvarXMLElement.SetAttribute("KeyCase", Value)
        End Set
    End Property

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

#End Region

    Public Property AnyXMLNode() As Xml.XmlNode
        Get
            Call InitElement()
            Dim AnyXmlNodeDoc As Xml.XmlDocument = New Xml.XmlDocument
            ' The text is decoded with UTF-8 and then parsed. Text that is not base64
            ' or not XML throws, and an empty element makes LoadXml throw XmlException.
            AnyXmlNodeDoc.LoadXml(System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(mvarXMLElement.InnerText)))
            ' The clone is still owned by the temporary document, so a caller who inserts it into
            ' another document must import it there first.
            Dim objAnyXMLNode As Xml.XmlNode = AnyXmlNodeDoc.DocumentElement.CloneNode(True)
            AnyXMLNode = objAnyXMLNode
        End Get
        Set(ByVal Value As Xml.XmlNode)
            Call InitElement()
            If Not (Value Is Nothing) Then
                If TypeOf Value Is Xml.XmlNode Or TypeOf Value Is Xml.XmlElement Then
                    ' Stores OuterXml as base64 of UTF-8 bytes, for example <a/>
                    ' becomes PGEvPg==. Every reader must decode with the same encoding.
                    ' Existing child elements are replaced.
                    mvarXMLElement.InnerText = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Value.OuterXml))
                Else
                    Throw New Exception("Object value is not type of either XmlNode or XmlElement")
                End If
            Else
                Throw New Exception("Object value is Nothing")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike LoadXMLNode, this setter creates the element first so that ReplaceChild always has a
    ''' document element to replace, and it lets exceptions from ImportNode or ReplaceChild
    ''' propagate. Nothing leaves the element unchanged. The getter returns the held element itself
    ''' after GenerateXML strips its child elements.
    ''' </summary>
    Public Property xmlNode() As Xml.XmlElement
        Get
            Call GenerateXML()
            xmlNode = mvarXMLElement
        End Get
        Set(ByVal Value As Xml.XmlElement)
            Call InitElement()
            If Not Value Is Nothing Then
                mvarXMLDOM.ReplaceChild(mvarXMLDOM.ImportNode(Value, True), mvarXMLDOM.DocumentElement)
            End If
            Call LoadNodes()
        End Set
    End Property

    ''' <summary>
    ''' Plain text written here overwrites any base64 payload, so after vString = "x" both AnyXML
    ''' getters throw FormatException, because "x" is not valid base64.
    ''' </summary>
    Public Property vString() As String
        Get
            Call InitElement()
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
            If mvarIsEmpty = True Then
                mvarXMLElement.InnerXml = Value
            Else
                mvarXMLElement.InnerText = Value
            End If
        End Set
    End Property

    Public Property AnyXMLString() As String
        Get
            Call InitElement()

            ' Text starting with "Mixed:", which vString can write, is returned as Nothing without
            ' decoding. An empty element decodes to an empty string rather than throwing, because
            ' empty base64 gives zero bytes.
            If mvarXMLElement.InnerText.StartsWith("Mixed:") = False Then
                Return System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(mvarXMLElement.InnerText))
            Else
                Return Nothing
            End If

        End Get
        Set(ByVal Value As String)
            Call InitElement()

            Dim AnyXmlNodeDoc As Xml.XmlDocument = New Xml.XmlDocument

            Try
                ' Nothing, empty or whitespace-only input leaves the element unchanged.
                If Value IsNot Nothing AndAlso Value.Trim.Length > 0 Then
                    ' LoadXml serves only as a check. The original string is what gets encoded, so
                    ' whitespace and any XML declaration are kept, and AnyXMLNode later returns
                    ' just the root element.
                    AnyXmlNodeDoc.LoadXml(Value)
                    If AnyXmlNodeDoc.InnerXml <> "" Then
                        mvarXMLElement.InnerText = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Value))
                    Else
                        Throw New Exception("XmlString is not WelFormed")
                    End If
                End If
            Catch exXML As Xml.XmlException
                ' The XmlException is replaced by a plain Exception carrying the same message as
                ' the other failure path, without the original attached.
                Throw New Exception("XmlString is not WelFormed")
            End Try
        End Set
    End Property

End Class
