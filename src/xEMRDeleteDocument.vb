' Wraps one XML root element for a delete-document message and keeps it in step with up to four
' part objects: mvareInstance, mvareRunMode, mvareErrorStatus and mvareErrorMessage. The attribute
' properties read and write directly on the root element. The part objects are held in fields and
' only become child elements when xmlNode is read and GenerateXML rebuilds them. LoadXMLNode works
' the other way: it swaps the DOM's root for an imported copy, then LoadNodes rebuilds the part
' objects from that root's children. Every public accessor first calls InitElement, so the root
' exists before anything touches it.
Imports System.Xml

Public Class xEMRDeleteDocument
    
    ''' <summary>
    ''' Joined to the schema name to form the root's qualified name; an empty prefix gives an
    ''' unprefixed root.
    ''' </summary>
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    ''' <summary>
    ''' Namespace URI given to the root element when InitElement creates it.
    ''' </summary>
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    
    ''' <summary>
    ''' Nothing until InitElement or LoadNodes sets it; all attribute properties and GenerateXML
    ''' work on this element.
    ''' </summary>
    Private mvarXMLElement As XmlElement
    ''' <summary>
    ''' Every node appended under the root has to be created by or imported into this document.
    ''' </summary>
    Private mvarXMLDOM As XmlDocument
    
    Private mvarIsEmpty As Boolean
    
    Public ReadOnly Property ClsNamespace() As String
        Get
            Return mvarClsNamespace
        End Get
    End Property
    
    Public ReadOnly Property NamespacePrefix() As String
        Get
            Return mvarNamespacePrefix
        End Get
    End Property

    Private Sub InitElement()
        ' The root is built only once, because XmlDocument accepts a single document element and a
        ' second append would throw.
        If mvarXMLElement Is Nothing Then
            'Create root element
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                ' With the constructor's values this yields the qualified name
                ' "EMR:DeleteDocument".
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
                        
            'Add root element to DOM
            mvarXMLDOM.AppendChild(mvarXMLElement)
            
        End If
        
    End Sub
    
    ''' <summary>
    ''' Each read rebuilds the child elements from the current part objects, so the returned element
    ''' reflects them at that moment; attributes on the root are left as they are.
    ''' </summary>
    Public ReadOnly Property xmlNode() As XmlElement
        Get
            'Generate XML
            
            GenerateXML()
            
            Return mvarXMLElement
            
        End Get
    End Property

    ''' <summary>
    ''' Replaces the DOM's content with a deep import of the given node and reloads the part objects
    ''' from it, returning True when that finishes and False on any exception.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
                
        Try
        
            With mvarXMLDOM
            
                'Remove current document element if exists
                If Not .DocumentElement Is Nothing Then
                    ' The old root has to go first so the imported node can become the new
                    ' document element.
                    .RemoveChild(.DocumentElement)
                End If
                
                'Add node
                If Not objXMLNode Is Nothing Then
                    'Re-initialize DOM
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If
                
                'Load nodes
                LoadNodes()
                
            End With
                    
            LoadXMLNode = True
            
        Catch e As Exception
            
            ' If objXMLNode is Nothing, the DOM stays empty and LoadNodes has no root to search;
            ' the resulting exception lands here and gives False.
            LoadXMLNode = False
            
        End Try
        
    End Function

    ''' <summary>
    ''' The DOM is created first because InitElement appends the root to it.
    ''' </summary>
    Public Sub New()
        Call InitDOM()
        mvarNamespacePrefix = "EMR"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"
        mvarClsSchemaName = "DeleteDocument"
        
    End Sub

    Private Sub InitDOM()
    
        mvarXMLDOM = New XmlDocument
    
    End Sub

    Private Sub GenerateXML()
        Dim oNodes As XmlNodeList
        Dim oNode As XmlNode
        Dim oChild As XmlNode
        Dim oAttr As XmlAttribute
        
        Call InitElement()
        
        'Remove existing nodes
        oNodes = mvarXMLElement.SelectNodes("./*")
        
        ' Earlier child elements are removed so that repeated reads of xmlNode don't pile up
        ' duplicates; only elements are matched, so root attributes survive.
        For Each oNode In oNodes
            mvarXMLElement.RemoveChild(oNode)
        Next
        oNodes = Nothing
        
        ' A part is written only when its field is set, and the children always come out in the
        ' fixed order Instance, RunMode, ErrorStatus, ErrorMessage, whatever order the parts were
        ' assigned in.
        If Not mvareInstance Is Nothing Then
            ' The wrapper always uses the EMR prefix, with its namespace taken from the part's
            ' ClsNamespace. The part's attributes and children are copied in rather than its node
            ' being moved.
            oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:Instance", mvareInstance.ClsNamespace))
            
            'Add attributes
            For Each oAttr In mvareInstance.xmlNode.Attributes
                ' Cloning leaves the attribute on the part's own element; SetNamedItem replaces
                ' any attribute of the same name.
                oNode.Attributes.SetNamedItem(oAttr.Clone)
            Next
            
            'Add child elements here
            For Each oChild In mvareInstance.xmlNode.ChildNodes
                'Recursively add children
                oNode.AppendChild(mvarXMLDOM.ImportNode(oChild.CloneNode(True), True))
            Next
            oNode = Nothing
            
        End If
        
        ' Same copy pattern as the Instance block, under an EMR:RunMode wrapper.
        If Not mvareRunMode Is Nothing Then
            oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:RunMode", mvareRunMode.ClsNamespace))
            
            'Add attributes
            For Each oAttr In mvareRunMode.xmlNode.Attributes
                oNode.Attributes.SetNamedItem(oAttr.Clone)
            Next
            
            'Add child elements here
            For Each oChild In mvareRunMode.xmlNode.ChildNodes
                'Recursively add children
                oNode.AppendChild(mvarXMLDOM.ImportNode(oChild.CloneNode(True), True))
            Next
            oNode = Nothing
            
        End If
        
        ' Same copy pattern, under an EMR:ErrorStatus wrapper.
        If Not mvareErrorStatus Is Nothing Then
            oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorStatus", mvareErrorStatus.ClsNamespace))
            
            'Add attributes
            For Each oAttr In mvareErrorStatus.xmlNode.Attributes
                oNode.Attributes.SetNamedItem(oAttr.Clone)
            Next
            
            'Add child elements here
            For Each oChild In mvareErrorStatus.xmlNode.ChildNodes
                'Recursively add children
                oNode.AppendChild(mvarXMLDOM.ImportNode(oChild.CloneNode(True), True))
            Next
            oNode = Nothing
            
        End If
        
        ' Same copy pattern, under an EMR:ErrorMessage wrapper.
        If Not mvareErrorMessage Is Nothing Then
            oNode = mvarXMLElement.AppendChild(mvarXMLDOM.CreateNode(XmlNodeType.Element, "EMR:ErrorMessage", mvareErrorMessage.ClsNamespace))
            
            'Add attributes
            For Each oAttr In mvareErrorMessage.xmlNode.Attributes
                oNode.Attributes.SetNamedItem(oAttr.Clone)
            Next
            
            'Add child elements here
            For Each oChild In mvareErrorMessage.xmlNode.ChildNodes
                'Recursively add children
                oNode.AppendChild(mvarXMLDOM.ImportNode(oChild.CloneNode(True), True))
            Next
            oNode = Nothing
            
        End If
        oChild = Nothing
        oAttr = Nothing
        
    End Sub

    Private Sub LoadNodes()

        Dim oNode As XmlNode
        Dim oNodes As XmlNodeList
        Dim oParent As XmlElement
        
        'Set parent node
        With mvarXMLDOM
            ' The root is re-pointed at the imported document element, so later accessors and
            ' GenerateXML work on the loaded content and not on the discarded root.
            mvarXMLElement = .DocumentElement
        End With
        
        oParent = mvarXMLElement
        
        'Instance element
        oNode = oParent.SelectSingleNode("EMR:Instance", NSManager)
        If Not oNode Is Nothing Then
            ' An existing part object is reused and reloaded rather than replaced. A part missing
            ' from the loaded XML drops whatever object was already held, so GenerateXML does not
            ' write it out.
            If mvareInstance Is Nothing Then
                mvareInstance = New xEMRInstance
            End If
            ' The part reads its own attributes and children from the node that sits inside this
            ' DOM.
            mvareInstance.LoadXMLNode(oNode)
                        
            oNode = Nothing
        Else
            mvareInstance = Nothing
        End If
        
        'RunMode element
        oNode = oParent.SelectSingleNode("EMR:RunMode", NSManager)
        ' Same reuse-or-drop rule as the Instance block.
        If Not oNode Is Nothing Then
            If mvareRunMode Is Nothing Then
                mvareRunMode = New xEMRRunMode
            End If
            mvareRunMode.LoadXMLNode(oNode)
                        
            oNode = Nothing
        Else
            mvareRunMode = Nothing
        End If
        
        'ErrorStatus element
        oNode = oParent.SelectSingleNode("EMR:ErrorStatus", NSManager)
        ' Same reuse-or-drop rule as the Instance block.
        If Not oNode Is Nothing Then
            If mvareErrorStatus Is Nothing Then
                mvareErrorStatus = New xEMRErrorStatus
            End If
            mvareErrorStatus.LoadXMLNode(oNode)
                        
            oNode = Nothing
        Else
            mvareErrorStatus = Nothing
        End If
        
        'ErrorMessage element
        oNode = oParent.SelectSingleNode("EMR:ErrorMessage", NSManager)
        ' Same reuse-or-drop rule as the Instance block.
        If Not oNode Is Nothing Then
            If mvareErrorMessage Is Nothing Then
                mvareErrorMessage = New xEMRErrorMessage
            End If
            mvareErrorMessage.LoadXMLNode(oNode)
                        
            oNode = Nothing
        Else
            mvareErrorMessage = Nothing
        End If
        oParent = Nothing
        oNodes = Nothing
        oNode = Nothing
        
    End Sub
    Private iStatus As Integer
    
    Private mvareInstance As xEMRInstance
   
    Private mvareRunMode As xEMRRunMode
   
    Private mvareErrorStatus As xEMRErrorStatus
   
    Private mvareErrorMessage As xEMRErrorMessage
    
    ''' <summary>
    ''' Untyped property: the getter returns an empty string when the attribute is absent, as
    ''' GetAttribute does, and the setter creates or overwrites the attribute on the root.
    ''' </summary>
    Public Property aID()
    
        Get
        
            Call InitElement()
            
            Return mvarXMLElement.GetAttribute("ID")
        
        End Get
        Set(ByVal Value)
        
            Call InitElement()
            
            mvarXMLElement.SetAttribute("ID", Value)
            
        End Set
    
    End Property

    
    ''' <summary>
    ''' Same pattern as aID, for the Class attribute.
    ''' </summary>
    Public Property aClass()
    
        Get
        
            Call InitElement()
            
            Return mvarXMLElement.GetAttribute("Class")
        
        End Get
        Set(ByVal Value)
        
            Call InitElement()
            
            mvarXMLElement.SetAttribute("Class", Value)
            
        End Set
    
    End Property

    
    ''' <summary>
    ''' Same pattern as aID, for the Alias attribute.
    ''' </summary>
    Public Property aAlias()
    
        Get
        
            Call InitElement()
            
            Return mvarXMLElement.GetAttribute("Alias")
        
        End Get
        Set(ByVal Value)
        
            Call InitElement()
            
            mvarXMLElement.SetAttribute("Alias", Value)
            
        End Set
    
    End Property

    
    ''' <summary>
    ''' Same pattern as aID, for the Key attribute.
    ''' </summary>
    Public Property aKey()
    
        Get
        
            Call InitElement()
            
            Return mvarXMLElement.GetAttribute("Key")
        
        End Get
        Set(ByVal Value)
        
            Call InitElement()
            
            mvarXMLElement.SetAttribute("Key", Value)
            
        End Set
    
    End Property

    
    Public Property aKeyCase()
    
        Get
        
            Call InitElement()
            
            Return mvarXMLElement.GetAttribute("KeyCase")
        
        End Get
        Set(ByVal Value)
        
            Call InitElement()
            
            ' Only Title, Lower, Upper and Mixed pass without checks. For example, "Upper" goes
            ' straight to SetAttribute, while "Camel" raises only when mvarSTValidations is True
            ' and is otherwise still written.
            Select Case Value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    If mvarSTValidations Then
                        Err.Raise(vbObjectError + INVALIDENUMVALUE, ".xEMRDeleteDocument.aKeyCase", "Invalid enumeration value " + "'" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select
            mvarXMLElement.SetAttribute("KeyCase", Value)
            
        End Set
    
    End Property

    
    ''' <summary>
    ''' Same pattern as aID, for the Type attribute.
    ''' </summary>
    Public Property aType()
    
        Get
        
            Call InitElement()
            
            Return mvarXMLElement.GetAttribute("Type")
        
        End Get
        Set(ByVal Value)
        
            Call InitElement()
            
            mvarXMLElement.SetAttribute("Type", Value)
            
        End Set
    
    End Property

    
    ''' <summary>
    ''' Same pattern as aID, for the Subtype attribute.
    ''' </summary>
    Public Property aSubtype()
    
        Get
        
            Call InitElement()
            
            Return mvarXMLElement.GetAttribute("Subtype")
        
        End Get
        Set(ByVal Value)
        
            Call InitElement()
            
            mvarXMLElement.SetAttribute("Subtype", Value)
            
        End Set
    
    End Property

    
    ''' <summary>
    ''' Same pattern as aID, for the href attribute.
    ''' </summary>
    Public Property ahref()
    
        Get
        
            Call InitElement()
            
            Return mvarXMLElement.GetAttribute("href")
        
        End Get
        Set(ByVal Value)
        
            Call InitElement()
            
            mvarXMLElement.SetAttribute("href", Value)
            
        End Set
    
    End Property

    
    ''' <summary>
    ''' The getter creates an empty part on first read, so just reading eInstance makes the next
    ''' xmlNode output include an EMR:Instance element. Setting Nothing removes it from the output.
    ''' </summary>
    Public Property eInstance() As xEMRInstance
        
        Get
            
            Call InitElement()
            
            If mvareInstance Is Nothing Then
                mvareInstance = New xEMRInstance
            End If
            
            eInstance = mvareInstance
            
        End Get
        
        Set(ByVal Value As xEMRInstance)
        
            Call InitElement()
            
            ' The object is held by reference, and its state is copied only when xmlNode is next
            ' read, so later changes to it still appear.
            mvareInstance = Value
        
        End Set

    End Property
   
    
    ''' <summary>
    ''' Same lazy-creation rule as eInstance: a read alone makes EMR:RunMode appear in the next
    ''' output.
    ''' </summary>
    Public Property eRunMode() As xEMRRunMode
        
        Get
            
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
   
    
    ''' <summary>
    ''' Same lazy-creation rule as eInstance, for EMR:ErrorStatus.
    ''' </summary>
    Public Property eErrorStatus() As xEMRErrorStatus
        
        Get
            
            Call InitElement()
            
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
   
    
    ''' <summary>
    ''' Same lazy-creation rule as eInstance, for EMR:ErrorMessage.
    ''' </summary>
    Public Property eErrorMessage() As xEMRErrorMessage
        
        Get
            
            Call InitElement()
            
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
