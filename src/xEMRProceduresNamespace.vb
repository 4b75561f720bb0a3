' Four classes each wrap one XML element held in their own private XmlDocument and expose its
' attributes and text content as properties. The element is created lazily by InitElement, named
' with the EMR prefix and the class's schema name in a fixed namespace. LoadXMLNode swaps in a
' copy of an outside node as the new root, and xmlNode hands the live root back after stripping
' its child elements. Every getter and setter calls InitElement first, so properties can be used
' in any order. The classes differ only in the element name and in the source text of the KeyCase
' error.
Imports System.Xml
''' <summary>
''' Wraps a single EMR:ProceduresNamespace element. Its state is the pair mvarXMLDOM and
''' mvarXMLElement: once the element is created or loaded, it is the document element of that
''' document.
''' </summary>
Public Class xEMRProceduresNamespace
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    ''' <summary>
    ''' Namespace URI passed to CreateNode in InitElement. Callers can read it through ClsNamespace.
    ''' </summary>
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    ''' <summary>
    ''' Root element being edited. It is Nothing until InitElement or LoadXMLNode sets it, and it
    ''' becomes Nothing again when LoadXMLNode is given Nothing.
    ''' </summary>
    Private mvarXMLElement As XmlElement
    Private mvarXMLDOM As XmlDocument
    ''' <summary>
    ''' Written only by the vString setter to choose between InnerXml and InnerText. It holds the
    ''' outcome of the most recent assignment.
    ''' </summary>
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer
    ReadOnly Property ClsNamespace() As String
        Get
            ClsNamespace = mvarClsNamespace
        End Get
    End Property
    ReadOnly Property NamespacePrefix() As String
        Get
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property
    
    ''' <summary>
    ''' Creates the root on demand. With prefix "EMR" and schema name "ProceduresNamespace" the
    ''' qualified name is "EMR:ProceduresNamespace" in mvarClsNamespace; an empty prefix gives an
    ''' unprefixed element in the same namespace. mvarXMLElement is Nothing only while the document
    ''' holds no element, so AppendChild does not meet an existing document element.
    ''' </summary>
    Private Sub InitElement()
        Dim objXMLNode As System.Xml.XmlNode
            If (mvarXMLElement Is Nothing) Then
            
                If (mvarNamespacePrefix = "") Then
                    mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
                Else
                    mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
                End If

                ' The element has to be the document's root so that LoadXMLNode can find it
                ' through DocumentElement and remove it.
                mvarXMLDOM.AppendChild(mvarXMLElement)

            End If
    End Sub


    ''' <summary>
    ''' Returns the live root owned by this object's XmlDocument, not a copy, so a caller must
    ''' import it before placing it in another document. Attributes and text survive; child elements
    ''' do not.
    ''' </summary>
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            ' Runs on every read, so child elements are dropped each time this property is read.
            GenerateXML()

            xmlNode = mvarXMLElement


        End Get
    End Property

    ''' <summary>
    ''' Replaces the wrapped element with a deep copy of objXMLNode imported into the private
    ''' document, leaving the caller's node where it was. Passing Nothing empties the object, so the
    ''' next property access starts a fresh element. Any exception, for example ImportNode refusing
    ''' a whole XmlDocument, ends in False. If that exception comes after the old root was removed,
    ''' LoadNodes is skipped and mvarXMLElement still refers to the detached old root. The imported
    ''' element's name is not checked against mvarClsSchemaName.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Dim objXMLDOM As XmlDocument

        Try

            objXMLDOM = mvarXMLDOM

            ' An XmlDocument accepts only one document element, so the old root has to be removed
            ' before the import is appended.
            If Not (objXMLDOM.DocumentElement Is Nothing) Then
                objXMLDOM.RemoveChild(objXMLDOM.DocumentElement)
            End If

            If Not (objXMLNode Is Nothing) Then
                ' ImportNode with True copies the whole subtree, attributes and descendants
                ' included, into this document so it can be appended here.
                objXMLDOM.AppendChild(objXMLDOM.ImportNode(objXMLNode, True))
            End If

            ' Points mvarXMLElement at whatever became the root. That is Nothing when no element
            ' was appended.
            LoadNodes()

            objXMLDOM = Nothing

            LoadXMLNode = True

        Catch ex As Exception

            LoadXMLNode = False

        End Try
    End Function
    ''' <summary>
    ''' Only the document is created here; the element waits for the first InitElement call. An
    ''' object whose properties are never touched therefore holds no element.
    ''' </summary>
    Public Sub New()
        InitDOM()

        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "ProceduresNamespace"

        Exit Sub
    End Sub

    
    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument
        Exit Sub
    End Sub
    Private Sub GenerateXML()
        Dim objXMLNodeList As System.Xml.XmlNodeList
        Dim objXMLNode As System.Xml.XmlNode
        Dim objObjectAttribute As System.Xml.XmlAttribute

        InitElement()

        objXMLNodeList = mvarXMLElement.SelectNodes("./*")

        For Each objXMLNode In objXMLNodeList
            mvarXMLElement.RemoveChild(objXMLNode)
        Next

        objXMLNodeList = Nothing
        objXMLNode = Nothing
        objObjectAttribute = Nothing
        Exit Sub
    End Sub

    ''' <summary>
    ''' Takes the document element as it stands, without checking its name or namespace.
    ''' </summary>
    Private Sub LoadNodes()
        mvarXMLElement = mvarXMLDOM.DocumentElement
        Exit Sub
    End Sub

    ''' <summary>
    ''' Each attribute accessor follows the same pattern: InitElement, then GetAttribute or
    ''' SetAttribute on the root. GetAttribute yields an empty string for a missing attribute, so
    ''' reading an unset ID gives "" rather than Nothing.
    ''' </summary>
    Public Property aID() As Object
        Get
            InitElement()

            aID = mvarXMLElement.GetAttribute("ID")
        End Get

        Set(ByVal Value As Object)
            ' Setting an attribute on a fresh object also builds the root. The Object value is
            ' converted to String for SetAttribute, so 5 is stored as "5".
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("ID", Value)

            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' XML attribute names are case-sensitive, so "Class" written here and a "class" attribute on a
    ''' loaded element are different attributes.
    ''' </summary>
    Public Property aClass() As Object
        Get
            InitElement()

            aClass = mvarXMLElement.GetAttribute("Class")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("Class", Value)

            Exit Property
        End Set
    End Property
    Public Property aAlias() As Object
        Get
            InitElement()

            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("Alias", Value)

            Exit Property
        End Set
    End Property
    Public Property aKey() As Object
        Get
            InitElement()

            aKey = mvarXMLElement.GetAttribute("Key")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("Key", Value)

            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the stored text as is, without checking it against the accepted names.
    ''' </summary>
    Public Property aKeyCase() As Object
        Get
            InitElement()

            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Title, Lower, Upper and Mixed are accepted. Their empty Case branches simply fall
            ' through to the write below.
            Select Case Value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    ' Any other value raises an error numbered vbObjectError plus
                    ' INVALIDENUMVALUE, but only while mvarSTValidations is true. When raised, the
                    ' setter is left before the write, so the earlier KeyCase stays. With
                    ' validation off, a value such as "Proper" is stored unchanged.
                    If (mvarSTValidations) Then
                        Call Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRProceduresNamespace.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select

            ' Set Attribute
            mvarXMLElement.SetAttribute("KeyCase", Value)

            Exit Property
        End Set
    End Property
    Public Property aType() As Object
        Get
            InitElement()

            aType = mvarXMLElement.GetAttribute("Type")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("Type", Value)

            Exit Property
        End Set
    End Property
    Public Property aSubtype() As Object
        Get
            InitElement()

            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("Subtype", Value)

            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Like the other attributes, href is stored under its plain local name with no namespace.
    ''' </summary>
    Public Property ahref() As Object
        Get
            InitElement()

            ahref = mvarXMLElement.GetAttribute("href")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("href", Value)

            Exit Property
        End Set
    End Property

    ''' <summary>
    ''' The getter returns InnerText, which joins the text of all descendant nodes. After a load
    ''' with child elements it therefore includes their text until xmlNode strips them.
    ''' </summary>
    Property vString() As String
        Get
            InitElement()

            vString = mvarXMLElement.InnerText

        End Get
        Set(ByVal Value As String)
            InitElement()

            ' Both Nothing and a non-empty string leave mvarIsEmpty False; only a zero-length
            ' string sets it True, and both tests in the inner If match that same case.
            If Not (Value Is Nothing) Then
                If (Value.Length = 0) Or (Value = "") Then
                    mvarIsEmpty = True
                Else
                    mvarIsEmpty = False
                End If
            Else
                mvarIsEmpty = False
            End If

            ' An empty string goes through InnerXml and every other value through InnerText.
            ' Either one replaces all existing children, including child elements. InnerText
            ' escapes markup, so "a<b" is kept as text and written out as a&lt;b.
            If (mvarIsEmpty) Then
                mvarXMLElement.InnerXml = Value
            Else

                mvarXMLElement.InnerText = Value

            End If

            Exit Property

        End Set

    End Property
End Class
''' <summary>
''' Same wrapper as xEMRProceduresNamespace, producing an element named DiagnosisNew under the EMR
''' prefix.
''' </summary>
Public Class xEMRDiagnosisNew
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    Private mvarXMLElement As XmlElement
    Private mvarXMLDOM As XmlDocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer
    ReadOnly Property ClsNamespace() As String
        Get
            ClsNamespace = mvarClsNamespace
        End Get
    End Property
    ReadOnly Property NamespacePrefix() As String
        Get
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property
    
    ''' <summary>
    ''' With the fields set in New this builds "EMR:DiagnosisNew". CreateNode splits the
    ''' colon-joined name into prefix and local name and binds the prefix to mvarClsNamespace.
    ''' </summary>
    Private Sub InitElement()
        Dim objXMLNode As System.Xml.XmlNode
            If (mvarXMLElement Is Nothing) Then
            
                If (mvarNamespacePrefix = "") Then
                    mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
                Else
                    mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
                End If

                mvarXMLDOM.AppendChild(mvarXMLElement)

            End If
    End Sub


    ''' <summary>
    ''' Because GenerateXML runs first, the element returned carries only attributes and non-element
    ''' content.
    ''' </summary>
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            GenerateXML()

            xmlNode = mvarXMLElement


        End Get
    End Property

    ''' <summary>
    ''' Returns True on success, including when objXMLNode is Nothing. In that case the object ends
    ''' up empty and the next property access rebuilds a fresh DiagnosisNew element.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Dim objXMLDOM As XmlDocument

        Try

            objXMLDOM = mvarXMLDOM

            ' On the first load the document is still empty unless a property was already used, so
            ' this removal is skipped.
            If Not (objXMLDOM.DocumentElement Is Nothing) Then
                objXMLDOM.RemoveChild(objXMLDOM.DocumentElement)
            End If

            If Not (objXMLNode Is Nothing) Then
                objXMLDOM.AppendChild(objXMLDOM.ImportNode(objXMLNode, True))
            End If

            LoadNodes()

            objXMLDOM = Nothing

            LoadXMLNode = True

        Catch ex As Exception

            LoadXMLNode = False

        End Try
    End Function
    ''' <summary>
    ''' InitElement reads the prefix, namespace and schema name set here. The constructor assigns
    ''' them before any property can be reached.
    ''' </summary>
    Public Sub New()
        InitDOM()

        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "DiagnosisNew"

        Exit Sub
    End Sub

    
    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument
        Exit Sub
    End Sub
    Private Sub GenerateXML()
        Dim objXMLNodeList As System.Xml.XmlNodeList
        Dim objXMLNode As System.Xml.XmlNode
        Dim objObjectAttribute As System.Xml.XmlAttribute

        InitElement()

        objXMLNodeList = mvarXMLElement.SelectNodes("./*")

        For Each objXMLNode In objXMLNodeList
            mvarXMLElement.RemoveChild(objXMLNode)
        Next

        objXMLNodeList = Nothing
        objXMLNode = Nothing
        objObjectAttribute = Nothing
        Exit Sub
    End Sub

    Private Sub LoadNodes()
        mvarXMLElement = mvarXMLDOM.DocumentElement
        Exit Sub
    End Sub

    ''' <summary>
    ''' Attribute values come back as strings: whatever Object is set, the getter returns its String
    ''' form, or "" if the attribute was never set.
    ''' </summary>
    Public Property aID() As Object
        Get
            InitElement()

            aID = mvarXMLElement.GetAttribute("ID")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("ID", Value)

            Exit Property
        End Set
    End Property
    Public Property aClass() As Object
        Get
            InitElement()

            aClass = mvarXMLElement.GetAttribute("Class")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("Class", Value)

            Exit Property
        End Set
    End Property
    Public Property aAlias() As Object
        Get
            InitElement()

            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("Alias", Value)

            Exit Property
        End Set
    End Property
    Public Property aKey() As Object
        Get
            InitElement()

            aKey = mvarXMLElement.GetAttribute("Key")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("Key", Value)

            Exit Property
        End Set
    End Property
    Public Property aKeyCase() As Object
        Get
            InitElement()

            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Validation runs before the write, so a rejected value leaves any earlier KeyCase
            ' attribute in place.
            Select Case Value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If (mvarSTValidations) Then
                        ' The message combines the rejected value with the element's local name,
                        ' for example "Invalid enumeration value 'X' for element DiagnosisNew".
                        Call Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRDiagnosisNew.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select

            ' Set Attribute
            mvarXMLElement.SetAttribute("KeyCase", Value)

            Exit Property
        End Set
    End Property
    Public Property aType() As Object
        Get
            InitElement()

            aType = mvarXMLElement.GetAttribute("Type")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("Type", Value)

            Exit Property
        End Set
    End Property
    Public Property aSubtype() As Object
        Get
            InitElement()

            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("Subtype", Value)

            Exit Property
        End Set
    End Property
    Public Property ahref() As Object
        Get
            InitElement()

            ahref = mvarXMLElement.GetAttribute("href")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("href", Value)

            Exit Property
        End Set
    End Property

    Property vString() As String
        Get
            ' An element with no text content yields an empty string here.
            InitElement()

            vString = mvarXMLElement.InnerText

        End Get
        Set(ByVal Value As String)
            InitElement()

            ' Example: "" takes the InnerXml branch and removes every child, leaving an empty
            ' element. "Left knee" takes the InnerText branch and leaves a single text node with
            ' that value.
            If Not (Value Is Nothing) Then
                If (Value.Length = 0) Or (Value = "") Then
                    mvarIsEmpty = True
                Else
                    mvarIsEmpty = False
                End If
            Else
                mvarIsEmpty = False
            End If

            If (mvarIsEmpty) Then
                mvarXMLElement.InnerXml = Value
            Else

                mvarXMLElement.InnerText = Value

            End If

            Exit Property

        End Set

    End Property
End Class
''' <summary>
''' Same wrapper again, producing an element named Diagnosis under the EMR prefix.
''' </summary>
Public Class xEMRDiagnosis
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    Private mvarXMLElement As XmlElement
    Private mvarXMLDOM As XmlDocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer
    ReadOnly Property ClsNamespace() As String
        Get
            ClsNamespace = mvarClsNamespace
        End Get
    End Property
    ReadOnly Property NamespacePrefix() As String
        Get
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property
    
    ''' <summary>
    ''' Every getter and setter calls this first. That is why any property can be used first, and
    ''' why even a read creates the element.
    ''' </summary>
    Private Sub InitElement()
        Dim objXMLNode As System.Xml.XmlNode
            If (mvarXMLElement Is Nothing) Then
            
                If (mvarNamespacePrefix = "") Then
                    mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
                Else
                    mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
                End If

                mvarXMLDOM.AppendChild(mvarXMLElement)

            End If
    End Sub


    ''' <summary>
    ''' The second of two reads in a row returns the same element, with no child elements left to
    ''' remove.
    ''' </summary>
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            GenerateXML()

            xmlNode = mvarXMLElement


        End Get
    End Property

    ''' <summary>
    ''' The ByRef parameter is only read; the caller's variable is never reassigned.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Dim objXMLDOM As XmlDocument

        Try

            objXMLDOM = mvarXMLDOM

            If Not (objXMLDOM.DocumentElement Is Nothing) Then
                objXMLDOM.RemoveChild(objXMLDOM.DocumentElement)
            End If

            If Not (objXMLNode Is Nothing) Then
                ' The copy belongs to this document from now on, so later edits through the
                ' properties do not reach the caller's original node.
                objXMLDOM.AppendChild(objXMLDOM.ImportNode(objXMLNode, True))
            End If

            LoadNodes()

            objXMLDOM = Nothing

            LoadXMLNode = True

        Catch ex As Exception

            LoadXMLNode = False

        End Try
    End Function
    ''' <summary>
    ''' The fields assigned here stay fixed for the object's lifetime; no member shown changes the
    ''' prefix or names.
    ''' </summary>
    Public Sub New()
        InitDOM()

        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "Diagnosis"

        Exit Sub
    End Sub

    
    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument
        Exit Sub
    End Sub
    ''' <summary>
    ''' Removal happens on the element held in mvarXMLElement, so a root loaded by LoadXMLNode loses
    ''' its child elements the first time xmlNode is read.
    ''' </summary>
    Private Sub GenerateXML()
        Dim objXMLNodeList As System.Xml.XmlNodeList
        Dim objXMLNode As System.Xml.XmlNode
        Dim objObjectAttribute As System.Xml.XmlAttribute

        InitElement()

        objXMLNodeList = mvarXMLElement.SelectNodes("./*")

        For Each objXMLNode In objXMLNodeList
            mvarXMLElement.RemoveChild(objXMLNode)
        Next

        objXMLNodeList = Nothing
        objXMLNode = Nothing
        objObjectAttribute = Nothing
        Exit Sub
    End Sub

    ''' <summary>
    ''' After this call mvarXMLElement and the document element are the same object, which is the
    ''' state InitElement relies on.
    ''' </summary>
    Private Sub LoadNodes()
        mvarXMLElement = mvarXMLDOM.DocumentElement
        Exit Sub
    End Sub

    Public Property aID() As Object
        Get
            InitElement()

            aID = mvarXMLElement.GetAttribute("ID")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("ID", Value)

            Exit Property
        End Set
    End Property
    Public Property aClass() As Object
        Get
            InitElement()

            aClass = mvarXMLElement.GetAttribute("Class")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("Class", Value)

            Exit Property
        End Set
    End Property
    Public Property aAlias() As Object
        Get
            InitElement()

            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("Alias", Value)

            Exit Property
        End Set
    End Property
    Public Property aKey() As Object
        Get
            InitElement()

            aKey = mvarXMLElement.GetAttribute("Key")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("Key", Value)

            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' KeyCase is the only attribute whose setter checks its value; every other setter accepts
    ''' anything.
    ''' </summary>
    Public Property aKeyCase() As Object
        Get
            InitElement()

            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            Select Case Value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    ' The raise depends on mvarSTValidations, which none of these classes declare
                    ' or assign.
                    If (mvarSTValidations) Then
                        Call Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRDiagnosis.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select

            ' Set Attribute
            mvarXMLElement.SetAttribute("KeyCase", Value)

            Exit Property
        End Set
    End Property
    Public Property aType() As Object
        Get
            InitElement()

            aType = mvarXMLElement.GetAttribute("Type")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("Type", Value)

            Exit Property
        End Set
    End Property
    Public Property aSubtype() As Object
        Get
            InitElement()

            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("Subtype", Value)

            Exit Property
        End Set
    End Property
    Public Property ahref() As Object
        Get
            InitElement()

            ahref = mvarXMLElement.GetAttribute("href")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("href", Value)

            Exit Property
        End Set
    End Property

    ''' <summary>
    ''' Setting this property replaces all children, so a vString assignment after a load also
    ''' discards any loaded child elements.
    ''' </summary>
    Property vString() As String
        Get
            InitElement()

            vString = mvarXMLElement.InnerText

        End Get
        Set(ByVal Value As String)
            InitElement()

            ' A Nothing value skips the emptiness test and goes through the InnerText branch with
            ' mvarIsEmpty False.
            If Not (Value Is Nothing) Then
                If (Value.Length = 0) Or (Value = "") Then
                    mvarIsEmpty = True
                Else
                    mvarIsEmpty = False
                End If
            Else
                mvarIsEmpty = False
            End If

            If (mvarIsEmpty) Then
                mvarXMLElement.InnerXml = Value
            Else

                mvarXMLElement.InnerText = Value

            End If

            Exit Property

        End Set

    End Property
End Class
''' <summary>
''' Same wrapper once more, producing an element named ICD under the EMR prefix.
''' </summary>
Public Class xEMRICD
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    Private mvarXMLElement As XmlElement
    Private mvarXMLDOM As XmlDocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer
    ReadOnly Property ClsNamespace() As String
        Get
            ClsNamespace = mvarClsNamespace
        End Get
    End Property
    ReadOnly Property NamespacePrefix() As String
        Get
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property
    
    ''' <summary>
    ''' For this class the created element is "EMR:ICD". It is appended as the document's only
    ''' element.
    ''' </summary>
    Private Sub InitElement()
        Dim objXMLNode As System.Xml.XmlNode
            If (mvarXMLElement Is Nothing) Then
            
                If (mvarNamespacePrefix = "") Then
                    mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
                Else
                    mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
                End If

                mvarXMLDOM.AppendChild(mvarXMLElement)

            End If
    End Sub


    ''' <summary>
    ''' The returned element still belongs to this object, so later setter calls change what the
    ''' caller holds.
    ''' </summary>
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            GenerateXML()

            xmlNode = mvarXMLElement


        End Get
    End Property

    ''' <summary>
    ''' Import, replacement and LoadNodes run inside one Try, so a failing import is reported as
    ''' False instead of an exception.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Dim objXMLDOM As XmlDocument

        Try

            objXMLDOM = mvarXMLDOM

            If Not (objXMLDOM.DocumentElement Is Nothing) Then
                objXMLDOM.RemoveChild(objXMLDOM.DocumentElement)
            End If

            ' With Nothing, the old root has already been removed above, so the document is left
            ' without an element.
            If Not (objXMLNode Is Nothing) Then
                objXMLDOM.AppendChild(objXMLDOM.ImportNode(objXMLNode, True))
            End If

            LoadNodes()

            objXMLDOM = Nothing

            LoadXMLNode = True

        Catch ex As Exception

            LoadXMLNode = False

        End Try
    End Function
    ''' <summary>
    ''' InitDOM runs first so mvarXMLDOM exists before any member can call CreateNode or AppendChild
    ''' on it.
    ''' </summary>
    Public Sub New()
        InitDOM()

        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "ICD"

        Exit Sub
    End Sub

    
    Private Sub InitDOM()
        mvarXMLDOM = New XmlDocument
        Exit Sub
    End Sub
    ''' <summary>
    ''' Ensures the element exists before SelectNodes runs. Called from xmlNode on a fresh object,
    ''' it therefore yields an empty EMR:ICD element.
    ''' </summary>
    Private Sub GenerateXML()
        Dim objXMLNodeList As System.Xml.XmlNodeList
        Dim objXMLNode As System.Xml.XmlNode
        Dim objObjectAttribute As System.Xml.XmlAttribute

        InitElement()

        objXMLNodeList = mvarXMLElement.SelectNodes("./*")

        For Each objXMLNode In objXMLNodeList
            mvarXMLElement.RemoveChild(objXMLNode)
        Next

        objXMLNodeList = Nothing
        objXMLNode = Nothing
        objObjectAttribute = Nothing
        Exit Sub
    End Sub

    Private Sub LoadNodes()
        mvarXMLElement = mvarXMLDOM.DocumentElement
        Exit Sub
    End Sub

    ''' <summary>
    ''' Reading ID on an object never loaded or set creates the ICD element as a side effect of
    ''' InitElement.
    ''' </summary>
    Public Property aID() As Object
        Get
            InitElement()

            aID = mvarXMLElement.GetAttribute("ID")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("ID", Value)

            Exit Property
        End Set
    End Property
    Public Property aClass() As Object
        Get
            InitElement()

            aClass = mvarXMLElement.GetAttribute("Class")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("Class", Value)

            Exit Property
        End Set
    End Property
    Public Property aAlias() As Object
        Get
            InitElement()

            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("Alias", Value)

            Exit Property
        End Set
    End Property
    Public Property aKey() As Object
        Get
            InitElement()

            aKey = mvarXMLElement.GetAttribute("Key")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("Key", Value)

            Exit Property
        End Set
    End Property
    Public Property aKeyCase() As Object
        Get
            InitElement()

            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get

        Set(ByVal Value As Object)
            ' Creating the element before validation means a rejected value still leaves an ICD
            ' element in place.
            InitElement()

            Select Case Value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If (mvarSTValidations) Then
                        ' The source string names this class and property, which tells the four
                        ' near-identical classes apart in a raised error.
                        Call Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRICD.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select

            ' Set Attribute
            mvarXMLElement.SetAttribute("KeyCase", Value)

            Exit Property
        End Set
    End Property
    Public Property aType() As Object
        Get
            InitElement()

            aType = mvarXMLElement.GetAttribute("Type")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("Type", Value)

            Exit Property
        End Set
    End Property
    Public Property aSubtype() As Object
        Get
            InitElement()

            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("Subtype", Value)

            Exit Property
        End Set
    End Property
    Public Property ahref() As Object
        Get
            InitElement()

            ahref = mvarXMLElement.GetAttribute("href")
        End Get

        Set(ByVal Value As Object)
            InitElement()

            ' Set Attribute
            mvarXMLElement.SetAttribute("href", Value)

            Exit Property
        End Set
    End Property

    ''' <summary>
    ''' The getter goes through InitElement like every other accessor, so it returns "" on a fresh
    ''' object rather than failing.
    ''' </summary>
    Property vString() As String
        Get
            InitElement()

            vString = mvarXMLElement.InnerText

        End Get
        Set(ByVal Value As String)
            InitElement()

            ' Only a zero-length string is treated as empty; a string of spaces goes through
            ' InnerText and is kept as whitespace text.
            If Not (Value Is Nothing) Then
                If (Value.Length = 0) Or (Value = "") Then
                    mvarIsEmpty = True
                Else
                    mvarIsEmpty = False
                End If
            Else
                mvarIsEmpty = False
            End If

            If (mvarIsEmpty) Then
                mvarXMLElement.InnerXml = Value
            Else

                mvarXMLElement.InnerText = Value

            End If

            Exit Property

        End Set

    End Property
End Class
