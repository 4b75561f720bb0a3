Option Explicit On

Imports System.Xml
Imports System.Text


''' <summary>
''' Wraps one EMR:UsersRoles element that is the root of a private XmlDocument. Standard attributes
''' are read and written on it, and its text may carry a Base64-encoded XML fragment.
''' </summary>
Public Class xEMRUsersRoles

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
    ''' Creates the element only on first use, so every accessor can rely on mvarXMLElement being
    ''' set. The guard must stay: the document can hold one root, and a second AppendChild would
    ''' throw.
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

            ' Only child elements are stripped, so attributes and text, including an AnyXML
            ' payload, survive. The returned element is the live one owned by the private
            ' document, not a copy; to place it in another document the caller has to import it.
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
        ' Any exception gives False instead of propagating; by then the earlier root may already
        ' have been removed. The argument is only read, never reassigned, and its name and
        ' namespace are not checked, so any element becomes the new root.
        Try
            With mvarXMLDOM
                If Not .DocumentElement Is Nothing Then .RemoveChild(.DocumentElement)
                ' ImportNode makes a deep copy owned by this document, so later edits here do not
                ' reach the caller's node. If Nothing is passed the document is left empty and the
                ' next accessor creates a fresh element.
                If Not objXMLNode Is Nothing Then .AppendChild(.ImportNode(objXMLNode, True))
                ' Must run after the import so that mvarXMLElement points to the new root rather
                ' than the removed one.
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

        ' These values are read only when the element is first created, so they must be set before
        ' any accessor runs.
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "UsersRoles"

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
            ' GetAttribute gives an empty string, not Nothing, when the attribute is absent.
            ' Reading on a fresh object also creates the empty element.
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value As Object)

            Call Me.InitElement()

            ' The attribute is unqualified, outside the element's namespace, and CStr stores the
            ' value as text.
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

            ' Only "Title", "Lower", "Upper" and "Mixed" are listed as valid values.
            Select Case Value

                Case "Title"

                Case "Lower"

                Case "Upper"

                Case "Mixed"

                Case Else
                    'Invalid Value
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRUsersRoles.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select

            ' Reached for any value the Case Else does not raise on.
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
    'AnyXML Property as XmlNode (8/10/2010 8:09:55 PM)
    '----------------------------------------------------------------
    'Modified [8/11/2010 3:25:48 PM]
    'Modified [1/4/2011 7:18:11 PM]
    '----------------------------------------------------------------
    Public Property AnyXMLNode() As XmlNode
        Get

            Call InitElement()

            Dim xmlDoc As New XmlDocument

            ' The text is Base64 of the fragment's UTF-8 bytes, so reading and
            ' writing must use the same encoding. An element with no text decodes to an empty
            ' string and LoadXml throws; text that is not Base64 throws FormatException.
            xmlDoc.LoadXml(System.Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(mvarXMLElement.InnerText)))

            ' The clone belongs to the temporary document; editing it does not change the stored
            ' text, so the property has to be set again.
            Dim mvarXMLNode As XmlNode = xmlDoc.DocumentElement.CloneNode(True)

            Return mvarXMLNode

        End Get

        Set(ByVal value As XmlNode)

            Call InitElement()

            If (Not value Is Nothing) Then
                If (TypeOf value Is XmlNode) Or (TypeOf value Is XmlElement) Then
                    ' Example: the fragment "<a/>" is four bytes and is stored as "PGEvPg==".
                    ' Setting InnerText replaces every child of the element with that single text
                    ' node.
                    mvarXMLElement.InnerText = System.Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(value.OuterXml))
                Else
                    Throw New System.Exception("Object value is not type of either XmlNode or XmlElement")
                End If
            Else
                ' Nothing is rejected here, and the stored text is left unchanged.
                Throw New System.Exception("Object value is Nothing")
            End If

        End Set

    End Property
    '----------------------------------------------------------------
    'AnyXML Property as XML Encoded String (8/10/2010 8:09:55 PM)
    '----------------------------------------------------------------
    Public Property AnyXMLString() As String
        Get

            Call InitElement()

            ' Text beginning "Mixed:" is not decoded and yields Nothing. An element with no text
            ' decodes to an empty string here, whereas AnyXMLNode throws on the same state.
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
                ' Nothing, or a blank or whitespace-only value, leaves the stored text unchanged.
                If (Value IsNot Nothing AndAlso Value.Trim.Length > 0) Then
                    ' Parsing only checks that the string is well-formed; the original string, not
                    ' the parsed form, is what gets encoded, so its whitespace and any declaration
                    ' are kept.
                    xmlDoc.LoadXml(Value)
                    If (xmlDoc.InnerXml <> "") Then
                        mvarXMLElement.InnerText = System.Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Value))
                    Else
                        Throw New System.Exception("XmlString is not WelFormed")
                    End If
                End If
            Catch ex As XmlException
                ' The XmlException is not passed on, so its line and position are lost to the
                ' caller.
                Throw New System.Exception("XmlString is not WelFormed")
            End Try

        End Set

    End Property
End Class

''' <summary>
''' Same shape as xEMRUsersRoles for an EMR:UsersRolesNamespace element, but its content is plain
''' text set through vString instead of an encoded fragment.
''' </summary>
Public Class xEMRUsersRolesNamespace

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

            ' Child elements are removed here, so content set through vString survives.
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
        Try
            With mvarXMLDOM
                If Not .DocumentElement Is Nothing Then .RemoveChild(.DocumentElement)
                If Not objXMLNode Is Nothing Then .AppendChild(.ImportNode(objXMLNode, True))
                LoadNodes()
            End With

            'If it goes all the way through, it was successful.
            LoadXMLNode = True

        Catch e As Exception
            'If we encounter any error, it fails.
            LoadXMLNode = False
        End Try

    End Function

    '================================================================================
    'Initialize Class Property Values
    '================================================================================
    Public Sub New()

        InitDOM()

        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "UsersRolesNamespace"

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

            Select Case Value

                Case "Title"

                Case "Lower"

                Case "Upper"

                Case "Mixed"

                Case Else
                    'Invalid Value
                    If mvarSTValidations Then Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRUsersRolesNamespace.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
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
    '----------------------------------------
    'vstring Property As String
    '----------------------------------------
    Public Property vString() As String
        Get

            Call Me.InitElement()

            'Return the XML Value for the Class
            vString = mvarXMLElement.InnerText

        End Get
        Set(ByVal Value As String)
            'Load the value into the DOM

            Call Me.InitElement()

            ' Nothing and empty strings take different branches; mvarIsEmpty only picks the branch
            ' below and is not read elsewhere in this class.
            If Not Value Is Nothing Then
                If Value.Length = 0 Or Value = "" Then
                    'Set a flag for custom processing of empty elements
                    mvarIsEmpty = True
                Else
                    'An actual value is specified
                    mvarIsEmpty = False
                End If
            Else
                'Allow value to be set to Nothing
                mvarIsEmpty = False
            End If

            ' InnerText escapes markup, so "a<b" is kept as text and written as "a&lt;b". Either
            ' branch replaces any existing children.
            If mvarIsEmpty Then
                ' Assigning an empty InnerXml removes every child, leaving the element with no
                ' content.
                mvarXMLElement.InnerXml = Value
            Else
                'Set the value
                mvarXMLElement.InnerText = Value
            End If

        End Set
    End Property

End Class
