' Wraps one AddGroup element of the EMR response schema. The element's attributes are read and
' written directly on a private XmlDocument, while its four possible child elements are held as
' sub-objects of types xEMRInstance, xEMRRunMode, xEMRErrorStatus and xEMRErrorMessage.
' LoadXMLNode copies an incoming node into the private document, and LoadNodes then turns each
' recognised child into a sub-object. Reading xmlNode runs GenerateXML, which throws away the
' current child elements and rebuilds them from those sub-objects. InitElement creates the element
' lazily the first time any property is touched, so the constructor must set the prefix, namespace
' and schema name before that happens.
Option Strict Off
Option Explicit On

Imports System.Xml
''' <summary>
''' Each instance owns its own XmlDocument, so the element it hands out belongs to that document and
''' has to be imported before it can be placed in another one.
''' </summary>
Public Class xEMRAddGroup
    '******************************************************************************
    '       Generated from XMLBuilder.xsl
    '       Schema: Medical_Surgery_OperativeNote_EMR_01_RR_01_Response.xsd
    '******************************************************************************
    '
    '		Property declarations
    '
    '******************************************************************************


    '******************************************************************************
    '		Namespace/class declarations 
    '******************************************************************************
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    ''' <summary>
    ''' Namespace URI that InitElement gives the element and that ClsNamespace exposes; a parent
    ''' reads it the same way GenerateXML here reads mvareInstance.ClsNamespace when it rebuilds a
    ''' child.
    ''' </summary>
    Private mvarClsNamespace As String
    ''' <summary>
    ''' Local name of the element; InitElement joins it to the prefix, giving "EMR:AddGroup".
    ''' </summary>
    Private mvarClsSchemaName As String

    '******************************************************************************
    '		XML instance variables
    '******************************************************************************
    Private mvarXMLElement As XmlElement
    ''' <summary>
    ''' Private document that owns mvarXMLElement; LoadXMLNode swaps its root, so it never holds
    ''' more than one AddGroup element.
    ''' </summary>
    Private mvarXMLDOM As XmlDocument
    Private mvarIsEmpty As Boolean
    '******************************************************************************
    '		Class instance variables
    '******************************************************************************
    Private iStatus As Integer

    '******************************************************************************
    '       Propeties - ClsNamespace (Read Only)
    '******************************************************************************
    Public ReadOnly Property ClsNamespace() As String
        Get
            '   Return the class namespace for the current class
            ClsNamespace = mvarClsNamespace  'get the namespace

        End Get
    End Property
    '******************************************************************************
    '       Propeties - NamespacePrefix (Read Only)
    '******************************************************************************
    Public ReadOnly Property NamespacePrefix() As String
        Get
            '   Return the namespace prefix for the current class
            NamespacePrefix = mvarNamespacePrefix 'get the namespace prefix

        End Get
    End Property
    '******************************************************************************
    '       Sub - InitElement
    '******************************************************************************
    Private Sub InitElement()
        '   If we haven't created own element yet, do so.
        '   Otherwise, existing nodes will get wiped out

        If mvarXMLElement Is Nothing Then
            ' Create doc node
            If mvarNamespacePrefix = "" Then
                ' Unprefixed branch, which puts the element in the class namespace as a
                ' default-namespace element; with the constructor's prefix of "EMR" it is not
                ' taken.
                mvarXMLElement = mvarXMLDOM.CreateNode _
                      (XmlNodeType.Element, mvarClsSchemaName, _
                      mvarClsNamespace)

            Else
                ' Builds "EMR:AddGroup" in mvarClsNamespace; CreateNode returns an XmlNode, and
                ' storing it in an XmlElement field depends on Option Strict Off for the implicit
                ' cast.
                mvarXMLElement = mvarXMLDOM.CreateNode _
                      (XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, _
                      mvarClsNamespace)
            End If
            ' Add doc node to the DOM
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    '******************************************************************************
    '       Property - xmlNode
    '******************************************************************************
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            '   Generate active XML - all member subobjects
            GenerateXML()

            ' The live element is returned, not a copy: attributes a caller sets on it persist,
            ' but any child elements the caller adds are stripped by the next GenerateXML.
            xmlNode = mvarXMLElement

        End Get
    End Property
    '******************************************************************************
    '       Function - LoadXMLNode
    '******************************************************************************
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
        '   This load method uses the XML object itself
        Try
            ' Order matters here: the old root must be removed before the import, because an
            ' XmlDocument accepts only one document element and a second AppendChild would throw.
            With mvarXMLDOM
                ' Remove any existing child nodes
                If Not .DocumentElement Is Nothing Then
                    .RemoveChild(.DocumentElement)
                End If

                ' Append new nodes if available
                If Not objXMLNode Is Nothing Then
                    ' ImportNode with deep set to True copies the node and all its descendants
                    ' into this document, so later edits here never reach the caller's tree; the
                    ' ByRef argument is never reassigned.
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If

                ' Sub-objects that were already set and are missing from the new XML are cleared,
                ' so they do not appear in the next generated output.
                Call LoadNodes()
            End With
            ' True is reached only once LoadNodes finishes. Passing Nothing leaves the document
            ' empty, so LoadNodes throws on the missing element and the result is False instead.
            LoadXMLNode = True

        Catch e As Exception
            ' Exceptions are swallowed and reported only as False, and nothing done before the
            ' failure is rolled back; if mvarXMLElement was left Nothing, the next property access
            ' builds a fresh, empty element.
            LoadXMLNode = False
        End Try

    End Function
    '******************************************************************************
    '       Class initializer
    '******************************************************************************
    '   Constructor for the class
    Public Sub New()
        '   Init DOM and document nodes
        Call InitDOM()
        ' These values must be in place before any property access, because InitElement reads them
        ' when it first builds the element; InitDOM only creates an empty document, so it can
        ' safely run first.
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        ' This name is also what LocalName reports in the aKeyCase error message.
        mvarClsSchemaName = "AddGroup"

    End Sub
    '******************************************************************************
    '       InitDOM
    '******************************************************************************
    '   Initialize the DOM for the class
    Private Sub InitDOM()

        mvarXMLDOM = New XmlDocument()
    End Sub
    '******************************************************************************
    '		GenerateXML
    '******************************************************************************
    Private Sub GenerateXML()
        Dim objNode As XmlNode
        Dim objClonedNode As XmlNode
        Dim objAttr As XmlAttribute
        ' InitElement makes sure an element exists even if nothing was ever set or loaded; with no
        ' sub-objects the result is a bare element that carries only its attributes.
        InitElement()

        '       Strip children
        Dim objNodeList As XmlNodeList = mvarXMLElement.SelectNodes("./*")
        For Each objNode In objNodeList
            '   Remove it
            mvarXMLElement.RemoveChild(objNode)
        Next
        objNodeList = Nothing

        'Process subobjects...
        '       eInstance
        If Not mvareInstance Is Nothing Then
            ' Children are emitted in the fixed order Instance, RunMode, ErrorStatus,
            ' ErrorMessage, whatever order they were set in. Each one becomes a new element with
            ' the EMR prefix and the sub-object's own ClsNamespace.
            objNode = mvarXMLElement.AppendChild( _
            mvarXMLDOM.CreateNode( _
            XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
            ' Get attrs
            For Each objAttr In mvareInstance.xmlNode.Attributes
                ' The sub-object's xmlNode is read here for attributes and again below for
                ' children, so the sub-object's own generation runs twice for each copy.
                objNode.Attributes.SetNamedItem(objAttr.Clone)
            Next
            ' Get children, if any
            For Each objClonedNode In mvareInstance.xmlNode.ChildNodes
                ' CloneNode followed by ImportNode gives a deep copy owned by this document, so
                ' the sub-object's tree is left untouched and can be regenerated on its own.
                objNode.AppendChild(mvarXMLDOM.ImportNode(objClonedNode.CloneNode(True), True))
            Next
            objNode = Nothing
        End If
        '       eRunMode
        If Not mvareRunMode Is Nothing Then
            ' Same copy pattern as Instance; a RunMode sub-object created only by reading eRunMode
            ' still yields an empty EMR:RunMode element here.
            objNode = mvarXMLElement.AppendChild( _
            mvarXMLDOM.CreateNode( _
            XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
            ' Get attrs
            For Each objAttr In mvareRunMode.xmlNode.Attributes
                objNode.Attributes.SetNamedItem(objAttr.Clone)
            Next
            ' Get children, if any
            For Each objClonedNode In mvareRunMode.xmlNode.ChildNodes
                objNode.AppendChild(mvarXMLDOM.ImportNode(objClonedNode.CloneNode(True), True))
            Next
            objNode = Nothing
        End If
        '       eErrorStatus
        If Not mvareErrorStatus Is Nothing Then
            objNode = mvarXMLElement.AppendChild( _
            mvarXMLDOM.CreateNode( _
            XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
            ' Get attrs
            For Each objAttr In mvareErrorStatus.xmlNode.Attributes
                objNode.Attributes.SetNamedItem(objAttr.Clone)
            Next
            ' Get children, if any
            For Each objClonedNode In mvareErrorStatus.xmlNode.ChildNodes
                objNode.AppendChild(mvarXMLDOM.ImportNode(objClonedNode.CloneNode(True), True))
            Next
            objNode = Nothing
        End If
        '       eErrorMessage
        If Not mvareErrorMessage Is Nothing Then
            objNode = mvarXMLElement.AppendChild( _
            mvarXMLDOM.CreateNode( _
            XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
            ' Get attrs
            For Each objAttr In mvareErrorMessage.xmlNode.Attributes
                objNode.Attributes.SetNamedItem(objAttr.Clone)
            Next
            ' Get children, if any
            For Each objClonedNode In mvareErrorMessage.xmlNode.ChildNodes
                objNode.AppendChild(mvarXMLDOM.ImportNode(objClonedNode.CloneNode(True), True))
            Next
            objNode = Nothing
        End If
        objClonedNode = Nothing
        objAttr = Nothing
    End Sub
    '******************************************************************************
    '		LoadNodes
    '******************************************************************************
    Private Sub LoadNodes()
        Dim objElem As System.Xml.XmlElement
        Dim objNode As System.Xml.XmlNode
        Dim objNodeList As System.Xml.XmlNodeList
        '   Set feedback pointer
        mvarXMLElement = mvarXMLDOM.DocumentElement
        objElem = mvarXMLElement
        With objElem
            ' SelectSingleNode returns only the first match, so any extra EMR:Instance elements
            ' are ignored; the EMR prefix has to be resolvable through NSManager for the lookup to
            ' work.
            objNode = .SelectSingleNode("EMR:Instance", NSManager)
            If Not objNode Is Nothing Then
                ' An existing sub-object is reloaded rather than replaced, so a reference that a
                ' caller took earlier from eInstance stays attached to this group.
                If mvareInstance Is Nothing Then
                    mvareInstance = New xEMRInstance
                End If
                ' The child's Boolean result is ignored, so a child that fails to load does not
                ' make this load fail.
                Call mvareInstance.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareInstance = Nothing
            End If
            objNode = .SelectSingleNode("EMR:RunMode", NSManager)
            If Not objNode Is Nothing Then
                If mvareRunMode Is Nothing Then
                    mvareRunMode = New xEMRRunMode
                End If
                Call mvareRunMode.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareRunMode = Nothing
            End If
            objNode = .SelectSingleNode("EMR:ErrorStatus", NSManager)
            If Not objNode Is Nothing Then
                If mvareErrorStatus Is Nothing Then
                    mvareErrorStatus = New xEMRErrorStatus
                End If
                Call mvareErrorStatus.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareErrorStatus = Nothing
            End If
            objNode = .SelectSingleNode("EMR:ErrorMessage", NSManager)
            If Not objNode Is Nothing Then
                If mvareErrorMessage Is Nothing Then
                    mvareErrorMessage = New xEMRErrorMessage
                End If
                Call mvareErrorMessage.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareErrorMessage = Nothing
            End If
        End With
        objElem = Nothing
        objNodeList = Nothing
        objNode = Nothing
    End Sub
    '******************************************************************************
    '       Property - aID (String 256)
    '******************************************************************************
    Public Property aID() As Object
        Get
            Call InitElement()
            ' GetAttribute returns an empty string when ID is absent, so an unset attribute and an
            ' empty one read the same.
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            ' Attributes live on the element itself, so they survive GenerateXML, which strips
            ' only child elements; the Object value is converted to a string late, under Option
            ' Strict Off.
            mvarXMLElement.SetAttribute("ID", Value)
        End Set
    End Property
    '******************************************************************************
    '       Property - aClass (String 256)
    '******************************************************************************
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
    '******************************************************************************
    '       Property - aAlias (String 256)
    '******************************************************************************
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
    '******************************************************************************
    '       Property - aKey (String 256)
    '******************************************************************************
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
    '******************************************************************************
    '       Property - aKeyCase (enumerated list-based)
    ' Possible values include:
    '				Title, Lower, Upper, Mixed
    '******************************************************************************
    Public Property aKeyCase() As Object
        Get
            Call InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            'Validate the enumerations at run-time...
            Select Case Value
                ' Only these four strings take the valid branch; for example "Mixed" passes, while
                ' "Proper" falls through to Case Else.
                Case "Title", "Lower", "Upper", "Mixed"
                    ' Valid
                Case Else
                    ' Whether an error is raised depends on mvarSTValidations; when it is False,
                    ' an invalid value is still written below.
                    If mvarSTValidations Then
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, _
                        ".xEMRAddGroup.aKeyCase", _
                        "Invalid enumeration value '" + _
                        Value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select
            ' Reached for every valid value, and for an invalid one whenever no error was raised;
            ' Err.Raise leaves the setter before this line.
            mvarXMLElement.SetAttribute("KeyCase", Value)
        End Set
    End Property
    '******************************************************************************
    '       Property - aType (String 256)
    '******************************************************************************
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
    '******************************************************************************
    '       Property - aSubtype (String 256)
    '******************************************************************************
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
    '******************************************************************************
    '       Property - ahref (String 256)
    '******************************************************************************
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
    '******************************************************************************
    '       Property - eInstance (e-object - xEMRInstance)
    '******************************************************************************
    '   Local copy
    Dim mvareInstance As xEMRInstance
    Public Property eInstance() As xEMRInstance
        Get
            '******************************************************************************
            'Used:
            'As e-Element object
            'EMR:Instance
            '******************************************************************************
            Call InitElement()
            ' Reading creates an empty sub-object when none exists, and GenerateXML emits any
            ' sub-object that is not Nothing, so merely reading eInstance adds an EMR:Instance
            ' element to the next output.
            If mvareInstance Is Nothing Then
                mvareInstance = New xEMRInstance
            End If
            eInstance = mvareInstance

        End Get
        Set(ByVal Value As xEMRInstance)
            Call InitElement()
            ' The reference is stored as given, so later changes to the caller's object show up in
            ' the next generated XML; assigning Nothing drops the element from output.
            mvareInstance = Value

        End Set
    End Property
    '******************************************************************************
    '       Property - eRunMode (e-object - xEMRRunMode)
    '******************************************************************************
    '   Local copy
    Dim mvareRunMode As xEMRRunMode
    Public Property eRunMode() As xEMRRunMode
        Get
            '******************************************************************************
            'Used:
            'As e-Element object
            'EMR:RunMode
            '******************************************************************************
            Call InitElement()
            If mvareRunMode Is Nothing Then
                mvareRunMode = New xEMRRunMode
            End If
            eRunMode = mvareRunMode

        End Get
        Set(ByVal Value As xEMRRunMode)
            Call InitElement()
            mvareRunMode = Value

        End Set
    End Property
    '******************************************************************************
    '       Property - eErrorStatus (e-object - xEMRErrorStatus)
    '******************************************************************************
    '   Local copy
    Dim mvareErrorStatus As xEMRErrorStatus
    Public Property eErrorStatus() As xEMRErrorStatus
        Get
            '******************************************************************************
            'Used:
            'As e-Element object
            'EMR:ErrorStatus
            '******************************************************************************
            Call InitElement()
            ' Like eInstance, this getter never returns Nothing, so it cannot be used to test
            ' whether an ErrorStatus was loaded without also creating one.
            If mvareErrorStatus Is Nothing Then
                mvareErrorStatus = New xEMRErrorStatus
            End If
            eErrorStatus = mvareErrorStatus

        End Get
        Set(ByVal Value As xEMRErrorStatus)
            Call InitElement()
            mvareErrorStatus = Value

        End Set
    End Property
    '******************************************************************************
    '       Property - eErrorMessage (e-object - xEMRErrorMessage)
    '******************************************************************************
    '   Local copy
    Dim mvareErrorMessage As xEMRErrorMessage
    Public Property eErrorMessage() As xEMRErrorMessage
        Get
            '******************************************************************************
            'Used:
            'As e-Element object
            'EMR:ErrorMessage
            '******************************************************************************
            Call InitElement()
            ' Reading this property is enough to make an empty EMR:ErrorMessage element appear the
            ' next time xmlNode is read.
            If mvareErrorMessage Is Nothing Then
                mvareErrorMessage = New xEMRErrorMessage
            End If
            eErrorMessage = mvareErrorMessage

        End Get
        Set(ByVal Value As xEMRErrorMessage)
            Call InitElement()
            mvareErrorMessage = Value

        End Set
    End Property
End Class
