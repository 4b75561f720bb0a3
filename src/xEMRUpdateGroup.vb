' Holds one UpdateGroup element of the EMR response schema as two kinds of state. Its attributes
' sit on an element inside a private XmlDocument, and its five optional child elements are held as
' sub-objects of types xEMRGroupNew, xEMRInstance, xEMRRunMode, xEMRErrorStatus and
' xEMRErrorMessage. Incoming XML flows through LoadXMLNode, which imports it, then LoadNodes,
' which maps each known child onto a sub-object. Outgoing XML is rebuilt on every read of xmlNode,
' when GenerateXML clears the element's children and regenerates them from the sub-objects. The
' element is created on first use by InitElement, which depends on the names the constructor sets.
Option Strict Off
Option Explicit On

Imports System.Xml
''' <summary>
''' The private XmlDocument makes every node this class returns belong to that document, so a caller
''' placing it elsewhere must import it first.
''' </summary>
Public Class xEMRUpdateGroup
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
    ''' URI used for the UpdateGroup element itself; ClsNamespace publishes it so that an enclosing
    ''' object can recreate this element in the right namespace, just as GenerateXML below uses each
    ''' child's ClsNamespace.
    ''' </summary>
    Private mvarClsNamespace As String
    ''' <summary>
    ''' Combined with the prefix by InitElement into the qualified name "EMR:UpdateGroup".
    ''' </summary>
    Private mvarClsSchemaName As String

    '******************************************************************************
    '		XML instance variables
    '******************************************************************************
    Private mvarXMLElement As XmlElement
    ''' <summary>
    ''' Owner of mvarXMLElement; because LoadXMLNode removes the old root before appending a new
    ''' one, the document holds at most one element at its top.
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
                ' Used only when the prefix is empty; the constructor always sets "EMR", so as
                ' constructed the prefixed branch below runs instead.
                mvarXMLElement = mvarXMLDOM.CreateNode _
                      (XmlNodeType.Element, mvarClsSchemaName, _
                      mvarClsNamespace)

            Else
                ' CreateNode hands back an XmlNode, and Option Strict Off lets it be stored in the
                ' XmlElement field without an explicit cast.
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

            ' This is the element GenerateXML just rebuilt, returned by reference: attribute
            ' changes made through it stick, but child elements added through it are removed on
            ' the next read.
            xmlNode = mvarXMLElement

        End Get
    End Property
    '******************************************************************************
    '       Function - LoadXMLNode
    '******************************************************************************
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
        '   This load method uses the XML object itself
        Try
            ' The existing root has to go first; an XmlDocument allows only one document element,
            ' so appending the imported node while the old one remains would throw.
            With mvarXMLDOM
                ' Remove any existing child nodes
                If Not .DocumentElement Is Nothing Then
                    .RemoveChild(.DocumentElement)
                End If

                ' Append new nodes if available
                If Not objXMLNode Is Nothing Then
                    ' The deep import gives this document its own copy of the node and every
                    ' descendant, so the caller's tree and this one never change each other.
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If

                ' Only sub-objects found in the new XML are loaded. Those set earlier and absent
                ' now are dropped, and they are not written again by the next GenerateXML.
                Call LoadNodes()
            End With
            ' This line is reached only after LoadNodes completes. A Nothing argument leaves the
            ' document without a root, LoadNodes fails on the missing element, and the function
            ' reports False.
            LoadXMLNode = True

        Catch e As Exception
            ' Every exception ends here as False with no detail, and earlier changes stay in
            ' place; mvarXMLElement may be Nothing afterwards, in which case InitElement builds an
            ' empty element on the next access.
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
        ' InitElement reads these fields lazily, so they only need to be set before the first
        ' property access; InitDOM creates nothing but an empty document, so calling it first is
        ' harmless.
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        ' Also appears as LocalName in the message raised by the aKeyCase setter.
        mvarClsSchemaName = "UpdateGroup"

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
        ' Ensures an element exists even for a freshly constructed object; with every sub-object
        ' Nothing, the output is just the element and its attributes.
        InitElement()

        '       Strip children
        Dim objNodeList As XmlNodeList = mvarXMLElement.SelectNodes("./*")
        For Each objNode In objNodeList
            '   Remove it
            mvarXMLElement.RemoveChild(objNode)
        Next
        objNodeList = Nothing

        'Process subobjects...
        '       eGroupNew
        If Not mvareGroupNew Is Nothing Then
            ' Output order is fixed at GroupNew, Instance, RunMode, ErrorStatus, ErrorMessage,
            ' regardless of the order in which the properties were assigned. Each child gets a
            ' fresh element named with the EMR prefix in the sub-object's ClsNamespace.
            objNode = mvarXMLElement.AppendChild( _
            mvarXMLDOM.CreateNode( _
            XmlNodeType.Element, "EMR:GroupNew", mvareGroupNew.ClsNamespace))
            ' Get attrs
            For Each objAttr In mvareGroupNew.xmlNode.Attributes
                ' Reading mvareGroupNew.xmlNode runs that object's generation, and the loop below
                ' reads it again, so a child is regenerated twice for each rebuild of this group.
                objNode.Attributes.SetNamedItem(objAttr.Clone)
            Next
            ' Get children, if any
            For Each objClonedNode In mvareGroupNew.xmlNode.ChildNodes
                ' A deep clone imported into this document is appended, leaving the sub-object's
                ' own tree unchanged for its next regeneration.
                objNode.AppendChild(mvarXMLDOM.ImportNode(objClonedNode.CloneNode(True), True))
            Next
            objNode = Nothing
        End If
        '       eInstance
        If Not mvareInstance Is Nothing Then
            ' Instance is copied with the same attribute and child pattern as GroupNew; any
            ' Instance object present, even an empty one created by the getter, yields an
            ' EMR:Instance element.
            objNode = mvarXMLElement.AppendChild( _
            mvarXMLDOM.CreateNode( _
            XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
            ' Get attrs
            For Each objAttr In mvareInstance.xmlNode.Attributes
                objNode.Attributes.SetNamedItem(objAttr.Clone)
            Next
            ' Get children, if any
            For Each objClonedNode In mvareInstance.xmlNode.ChildNodes
                objNode.AppendChild(mvarXMLDOM.ImportNode(objClonedNode.CloneNode(True), True))
            Next
            objNode = Nothing
        End If
        '       eRunMode
        If Not mvareRunMode Is Nothing Then
            ' A RunMode sub-object that exists only because eRunMode was read still produces an
            ' empty EMR:RunMode element here.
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
            ' Only the first EMR:GroupNew child is taken, and further ones are ignored; the EMR
            ' prefix in each query has to resolve through NSManager.
            objNode = .SelectSingleNode("EMR:GroupNew", NSManager)
            If Not objNode Is Nothing Then
                ' An existing sub-object is reused and reloaded, so a GroupNew object a caller
                ' obtained earlier keeps reflecting this group's content.
                If mvareGroupNew Is Nothing Then
                    mvareGroupNew = New xEMRGroupNew
                End If
                ' The child's success flag is not checked, so a child that fails to load does not
                ' change this method's result.
                Call mvareGroupNew.LoadXMLNode(objNode)
                objNode = Nothing
            Else
                mvareGroupNew = Nothing
            End If
            ' Same rule as GroupNew: the first Instance child is loaded into a reused or new
            ' object, and with no match the field is cleared.
            objNode = .SelectSingleNode("EMR:Instance", NSManager)
            If Not objNode Is Nothing Then
                If mvareInstance Is Nothing Then
                    mvareInstance = New xEMRInstance
                End If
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
            ' An absent ID reads back as an empty string, which GetAttribute returns when the
            ' attribute does not exist.
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            ' Stored as an attribute on the element, so it is untouched when GenerateXML clears
            ' child elements; Option Strict Off lets the Object value be passed where a string is
            ' expected.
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
                ' The valid set is exactly these four strings; "Upper" takes this branch, while a
                ' value such as "Camel" goes to Case Else.
                Case "Title", "Lower", "Upper", "Mixed"
                    ' Valid
                Case Else
                    ' With mvarSTValidations False no error is raised, and the unlisted value is
                    ' stored anyway by the SetAttribute below.
                    If mvarSTValidations Then
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, _
                        ".xEMRUpdateGroup.aKeyCase", _
                        "Invalid enumeration value '" + _
                        Value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select
            ' Err.Raise exits the setter before this point, so an invalid value is written only
            ' when validation is off.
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
    '       Property - eGroupNew (e-object - xEMRGroupNew)
    '******************************************************************************
    '   Local copy
    Dim mvareGroupNew As xEMRGroupNew
    Public Property eGroupNew() As xEMRGroupNew
        Get
            '******************************************************************************
            'Used:
            'As e-Element object
            'EMR:GroupNew
            '******************************************************************************
            Call InitElement()
            ' The getter creates an empty GroupNew when none exists, and GenerateXML emits every
            ' sub-object that is not Nothing, so one read of eGroupNew is enough to put an
            ' EMR:GroupNew element into the output.
            If mvareGroupNew Is Nothing Then
                mvareGroupNew = New xEMRGroupNew
            End If
            eGroupNew = mvareGroupNew

        End Get
        Set(ByVal Value As xEMRGroupNew)
            Call InitElement()
            ' The caller's object is kept by reference, so edits made to it later appear in
            ' generated XML; assigning Nothing removes GroupNew from the output.
            mvareGroupNew = Value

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
            ' Because the getter always supplies an object, checking eInstance for Nothing can
            ' never detect a missing Instance, and doing so creates one.
            If mvareInstance Is Nothing Then
                mvareInstance = New xEMRInstance
            End If
            eInstance = mvareInstance

        End Get
        Set(ByVal Value As xEMRInstance)
            Call InitElement()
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
            ' Reading this property creates an empty ErrorStatus that GenerateXML will write out,
            ' even if no error status was set or loaded.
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
            If mvareErrorMessage Is Nothing Then
                ' Same lazy creation: after this runs, an EMR:ErrorMessage element appears the
                ' next time xmlNode is read.
                mvareErrorMessage = New xEMRErrorMessage
            End If
            eErrorMessage = mvareErrorMessage

        End Get
        Set(ByVal Value As xEMRErrorMessage)
            Call InitElement()
            ' Stores the reference as given; Nothing clears the field, so LoadNodes and
            ' GenerateXML then treat ErrorMessage as absent.
            mvareErrorMessage = Value

        End Set
    End Property
End Class
