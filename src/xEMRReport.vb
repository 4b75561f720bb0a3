Option Explicit On

Imports System.Xml
Imports System.Text

Imports solraTra.Medical_Surgery_OperativeNote_EMR_01_RR_01_ResponseResponse.modxResponseEMR0011VBn40

''' <summary>
''' Wraps one EMR:Report element as the root of a private XmlDocument, with standard attributes and
''' an optional Base64-encoded XML fragment as its text.
''' </summary>
Public Class xEMRReport

    '**************************
    'Private Module variables
    '**************************

    'Standard Instantiation Member Variables
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    Private mvarXMLElement As XmlElement
    Private mvarXMLDOM As XmlDocument
    Private mvarIsEmpty As Boolean

    Private iStatus As Integer

    '----------------------------------------
    'Namespace Property (Constant) as String
    '----------------------------------------
    Public ReadOnly Property ClsNamespace() As String
        Get
            ClsNamespace = mvarClsNamespace
        End Get
    End Property
    '----------------------------------------
    'NamespacePrefix Property (ReadOnly) as String
    '----------------------------------------
    Public ReadOnly Property NamespacePrefix() As String
        Get
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property

    ''' <summary>
    ''' Built lazily on first access. The guard matters because the document can hold only one root
    ''' element.
    ''' </summary>
    Private Sub InitElement()

        If mvarXMLElement Is Nothing Then

            'If no Namespace Prefix was provided, then a NameSpace was assumed
            If mvarNamespacePrefix = "" Then

                'Create New Element Node With NameSpace Specified
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)

            Else

                'Create New Element Node With NameSpace Specified
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)

            End If

            'Append the New Element To the Document in Memory
            mvarXMLDOM.AppendChild(mvarXMLElement)

        End If

    End Sub

    '----------------------------------------
    'XML Property (Read Only) As XmlNode
    '----------------------------------------
    Public ReadOnly Property xmlNode() As XmlElement
        Get

            ' Removes child elements only, so attributes and the Base64 text survive. The live
            ' element is returned, not a copy.
            GenerateXML()

            'Return the XML Value for the Class
            xmlNode = mvarXMLElement

        End Get
    End Property
    '========================================================
    'LoadXMLNode() Method
    '========================================================
    '
    'Usage: LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
    '
    'This Method performs the actual work of Loading the contents
    'of the XmlNode into the internal form of the object Class
    ' Returns True if the load operation was successful.
    '========================================================
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        ' Any exception returns False; by then the earlier root may already have been removed. The
        ' node is deep-copied by ImportNode, and its name is not checked.
        Try
            With mvarXMLDOM
                If Not .DocumentElement Is Nothing Then .RemoveChild(.DocumentElement)
                If Not objXMLNode Is Nothing Then .AppendChild(.ImportNode(objXMLNode, True))
                ' Repoints mvarXMLElement at the imported root, or at Nothing when no node was
                ' given, so the next accessor builds a new element.
                LoadNodes()
            End With

            'If it goes all the way through, it was successful.
            LoadXMLNode = True

        Catch e As Exception
            'If we encounter any error, it fails.
            LoadXMLNode = False
        End Try

    End Function

    '========================================================
    'Initialize Property Values
    '========================================================
    Public Sub New()

        InitDOM()

        ' Used only when the element is first created, giving the name "EMR:Report".
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "Report"

    End Sub

    Private Sub InitDOM()

        ''Initialize the DOM
        mvarXMLDOM = New XmlDocument
    End Sub

    Private Sub GenerateXML()

        Call InitElement()

        'First Remove Any Previously Defined Elements
        Dim mvarKids As XmlNodeList
        Dim mvarKid As XmlNode
        Dim mvarAttributes As XmlAttribute

        mvarKids = mvarXMLElement.SelectNodes("./*")
        For Each mvarKid In mvarKids
            mvarXMLElement.RemoveChild(mvarKid)
        Next

        mvarKids = Nothing
        mvarKid = Nothing
        mvarAttributes = Nothing

    End Sub

    Private Sub LoadNodes()

        'Sets appropriate Object References
        mvarXMLElement = mvarXMLDOM.DocumentElement

    End Sub

    '----------------------------------------
    'ID Attribute (As String)
    '----------------------------------------
    Public Property aID() As Object
        Get
            Call Me.InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value As Object)

            Call Me.InitElement()

            mvarXMLElement.SetAttribute("ID", CStr(Value))

        End Set

    End Property
    '----------------------------------------
    'Class Attribute (As String)
    '----------------------------------------
    Public Property aClass() As Object
        Get
            Call Me.InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal Value As Object)

            Call Me.InitElement()

            mvarXMLElement.SetAttribute("Class", CStr(Value))

        End Set

    End Property
    '----------------------------------------
    'Alias Attribute (As String)
    '----------------------------------------
    Public Property aAlias() As Object
        Get
            Call Me.InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal Value As Object)

            Call Me.InitElement()

            mvarXMLElement.SetAttribute("Alias", CStr(Value))

        End Set

    End Property
    '----------------------------------------
    'Key Attribute (As String)
    '----------------------------------------
    Public Property aKey() As Object
        Get
            Call Me.InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal Value As Object)

            Call Me.InitElement()

            mvarXMLElement.SetAttribute("Key", CStr(Value))

        End Set

    End Property
    '----------------------------------------
    'KeyCase Attribute (As String)
    '----------------------------------------
    Public Property aKeyCase() As Object
        Get
            Call Me.InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)

            Call Me.InitElement()

            ' Valid values are "Title", "Lower", "Upper" and "Mixed".
            Select Case Value

                Case "Title"

                Case "Lower"

                Case "Upper"

                Case "Mixed"

                Case Else
                    'Invalid Value
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRReport.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select

            mvarXMLElement.SetAttribute("KeyCase", CStr(Value))

        End Set

    End Property
    '----------------------------------------
    'Type Attribute (As String)
    '----------------------------------------
    Public Property aType() As Object
        Get
            Call Me.InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal Value As Object)

            Call Me.InitElement()

            mvarXMLElement.SetAttribute("Type", CStr(Value))

        End Set

    End Property
    '----------------------------------------
    'Subtype Attribute (As String)
    '----------------------------------------
    Public Property aSubtype() As Object
        Get
            Call Me.InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal Value As Object)

            Call Me.InitElement()

            mvarXMLElement.SetAttribute("Subtype", CStr(Value))

        End Set

    End Property
    '----------------------------------------
    'href Attribute (As String)
    '----------------------------------------
    Public Property ahref() As Object
        Get
            Call Me.InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal Value As Object)

            Call Me.InitElement()

            mvarXMLElement.SetAttribute("href", CStr(Value))

        End Set

    End Property
    '----------------------------------------------------------------
    'AnyXML Property as XmlNode
    '----------------------------------------------------------------
    Public Property AnyXMLNode() As XmlNode
        Get

            Call InitElement()

            Dim xmlDoc As New XmlDocument

            ' Decodes the Base64 bytes with UTF-8 and parses them. Empty text makes
            ' LoadXml throw, and non-Base64 text throws FormatException.
            xmlDoc.LoadXml(System.Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(mvarXMLElement.InnerText)))

            ' This is a deep copy, so changes to it are not written back to the element.
            Dim mvarXMLNode As XmlNode = xmlDoc.DocumentElement.CloneNode(True)

            Return mvarXMLNode

        End Get

        Set(ByVal value As XmlNode)

            Call InitElement()

            If (Not value Is Nothing) Then
                If (TypeOf value Is XmlNode) Or (TypeOf value Is XmlElement) Then
                    ' For example "<a/>" is stored as "PGEvPg==". Setting InnerText replaces all
                    ' children with this one text node.
                    mvarXMLElement.InnerText = System.Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(value.OuterXml))
                Else
                    Throw New System.Exception("Object value is not type of either XmlNode or XmlElement")
                End If
            Else
                Throw New System.Exception("Object value is Nothing")
            End If

        End Set

    End Property
    '----------------------------------------------------------------
    'AnyXML Property as XML Encoded String
    '----------------------------------------------------------------
    Public Property AnyXMLString() As String
        Get

            Call InitElement()

            ' Text starting "Mixed:" yields Nothing; empty text yields an empty string.
            If (mvarXMLElement.InnerText.StartsWith("Mixed:") = False) Then
                Return System.Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(mvarXMLElement.InnerText))
            Else
                Return Nothing
            End If

        End Get

        Set(ByVal Value As String)

            Call InitElement()

            Dim xmlDoc As New XmlDocument

            Try
                ' Nothing or a blank value keeps the previous content.
                If (Value IsNot Nothing AndAlso Value.Trim.Length > 0) Then
                    ' Only well-formedness is checked; the original string is what gets encoded.
                    xmlDoc.LoadXml(Value)
                    If (xmlDoc.InnerXml <> "") Then
                        mvarXMLElement.InnerText = System.Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Value))
                    Else
                        Throw New System.Exception("XmlString is not WelFormed")
                    End If
                End If
            Catch ex As XmlException
                ' Line and position from the XmlException are not passed on.
                Throw New System.Exception("XmlString is not WelFormed")
            End Try

        End Set

    End Property
End Class
