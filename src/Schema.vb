Imports System.IO
Imports System.Xml
Imports System.Xml.Schema

''' <summary>
''' Holds one schema's namespace, local path and loaded document. Most getters recompute and store
''' into the mvar fields as they run, so reading one property can change what another returns.
''' </summary>
Friend Class Schema

    'local variable(s) to hold property value(s)
    Private mvarNamespace As String   'local copy
    Private mvarBuildingBlocksPath As String   'local copy
    Private mvarPrimarySchemaPath As String   'local copy
    Private mvarLocalPath As String   'local copy
    Private mvarLocalPathDrive As String   'local copy
    Private mvarLocalPathRoot As String   'local copy
    Private mvarLocalFileName As String   'local copy
    Private mvarNamespaceRoot As String 'local copy
    Private mvarHasVocabulary As Boolean 'local copy
    Private mvarNamespacePrefix As String 'local copy
    Private mvarNamespaceVersion As String 'local copy
    Private mvarNamespaceGeneric As String 'local copy
    Private mvartargetNamespace As String 'local copy
    Private mvarIsBuildingBlock As Boolean 'local copy
    Private mvarSchemaDescription As Boolean 'local copy
    Private mvarHasCopyright As Boolean 'local copy
    Private mvarHasUpdates As Boolean 'local copy
    Private mvarHasPrefix As Boolean 'local copy
    Private mvarHasVersion As Boolean 'local copy
    Private mvarIsSchemaW3C As Boolean 'local copy
    Private mvarIsSchemaLML As Boolean 'local copy
    Private mvarIsAttributes As Boolean 'local copy
    Private mvarIssolraTraNamespace As Boolean 'local copy

    ''' <summary>
    ''' Replaced by every SchemaLoad. The Has properties and targetNamespace load it on first use.
    ''' </summary>
    Private xmlDoc As XmlDocument
    Private m_success As Boolean

    '****************************************************************************************************

    Public ReadOnly Property xmlDOM() As XmlDocument
        Get
            ' Nothing until the first SchemaLoad reaches InitDOM.
            xmlDOM = Me.xmlDoc
        End Get
    End Property

    '****************************************************************************************************

    Public ReadOnly Property IsAttributes() As Boolean
        Get
            '************************************************************
            'Purpose:  Read-only propery.  Evaluates namespace to determine
            '          if the schema is for 'Attributes'.
            'Inputs:   none
            'Outputs:  (Boolean) TRUE=schema is for attributes
            '************************************************************

            If mvarNamespacePrefix = "Attributes" Then _
                mvarIsAttributes = True Else _
                mvarIsAttributes = False

            ' mvarNamespacePrefix is used as last computed, not recomputed. Read NamespacePrefix
            ' first if the namespace has changed.
            IsAttributes = mvarIsAttributes
        End Get
    End Property

    '****************************************************************************************************

    Public ReadOnly Property IsSchemaLML() As Boolean
        Get
            IsSchemaLML = mvarIsSchemaLML
        End Get
    End Property

    '****************************************************************************************************

    Public ReadOnly Property IsSchemaW3C() As Boolean
        Get
            ' Set True by every successful SchemaLoad. The content itself is not tested for W3C
            ' conformance.
            IsSchemaW3C = mvarIsSchemaW3C
        End Get
    End Property

    '****************************************************************************************************

    Public ReadOnly Property HasUpdates() As Boolean
        Get
            Dim blnReturnCode As Boolean
            Dim sngErrorStatus As Short
            Dim strErrorMessage As String = ""

            If mvarNamespace <> "" Then
                ' The schema is loaded from LocalPath only when no document is held yet. Later
                ' reads search the held document, even after the namespace changes. With an empty
                ' namespace, the previous result is returned.
                If xmlDoc Is Nothing Then _
                    blnReturnCode = SchemaLoad("", sngErrorStatus, strErrorMessage)

                ' The "//" search finds the element anywhere in the document.
                If SelectInSchema("//lml:Updates") IsNot Nothing Then _
                    mvarHasUpdates = True Else _
                    mvarHasUpdates = False
            End If

            HasUpdates = mvarHasUpdates
        End Get
    End Property

    '****************************************************************************************************

    Public ReadOnly Property HasSchemaDescription() As Boolean
        Get
            Dim blnReturnCode As Boolean
            Dim sngErrorStatus As Short
            Dim strErrorMessage As String = ""

            If mvarNamespace <> "" Then
                ' Same load-once and cached-result rules as HasUpdates.
                If xmlDoc Is Nothing Then _
                    blnReturnCode = SchemaLoad("", sngErrorStatus, strErrorMessage)

                If SelectInSchema("//lml:SchemaDescription") IsNot Nothing Then _
                    mvarSchemaDescription = True Else _
                    mvarSchemaDescription = False
            End If

            HasSchemaDescription = mvarSchemaDescription
        End Get
    End Property

    '****************************************************************************************************

    Public ReadOnly Property HasCopyright() As Boolean
        Get
            Dim blnReturnCode As Boolean
            Dim sngErrorStatus As Short
            Dim strErrorMessage As String = ""

            If mvarNamespace <> "" Then
                ' Same load-once and cached-result rules as HasUpdates.
                If xmlDoc Is Nothing Then _
                    blnReturnCode = SchemaLoad("", sngErrorStatus, strErrorMessage)

                If SelectInSchema("//lml:Copyright") IsNot Nothing Then
                    mvarHasCopyright = True
                Else
                    mvarHasCopyright = False
                End If
            End If

            HasCopyright = mvarHasCopyright
        End Get
    End Property

    '****************************************************************************************************

    Public ReadOnly Property HasPrefix() As Boolean
        Get
            Dim strPrefix As String

            ' Reading NamespacePrefix is what refreshes mvarHasPrefix. The string itself is not
            ' used.
            strPrefix = Me.NamespacePrefix
            HasPrefix = mvarHasPrefix
        End Get
    End Property

    '****************************************************************************************************

    Public ReadOnly Property HasVersion() As Boolean
        Get
            Dim strVersion As String
            ' Reading NamespaceVersion is what refreshes mvarHasVersion. The string itself is not
            ' used.
            strVersion = Me.NamespaceVersion
            HasVersion = mvarHasVersion
        End Get
    End Property

    '****************************************************************************************************

    Public ReadOnly Property IsBuildingBlock() As Boolean
        Get
            If mvarNamespace <> "" Then
                ' Matches "BuildingBlocks" anywhere in the namespace.
                mvarIsBuildingBlock = TextContainsKeyWord(mvarNamespace, "BuildingBlocks")
            Else
                mvarIsBuildingBlock = False
            End If
            IsBuildingBlock = mvarIsBuildingBlock
        End Get
    End Property

    '****************************************************************************************************

    Public ReadOnly Property IssolraTraNamespace() As Boolean
        Get
            If mvarNamespace = "" Then
                mvarIssolraTraNamespace = False
            Else
                ' The address may appear anywhere in the namespace, and a non-empty prefix and a
                ' trailing slash are also required. Calling HasPrefix refreshes the stored prefix
                ' as it runs.
                If TextContainsKeyWord(mvarNamespace, "http://www.solratra.org/Schema/") And HasPrefix And Right(mvarNamespace, 1) = "/" Then
                    mvarIssolraTraNamespace = True
                Else
                    mvarIssolraTraNamespace = False
                End If

            End If

            IssolraTraNamespace = mvarIssolraTraNamespace
        End Get
    End Property

    '****************************************************************************************************

    Public Property NamespaceGeneric() As String
        ' Purpose: Generates and returns the generic form (no prefix or version) of an LX namespace 
        '          or reads the namespace prefix from an lx namespace
        ' Inputs:  Dependes upon orientation
        '          If Get method is used --> None
        '          If Set method --> string containing the namespace
        ' Outputs: Dependes upon orientation
        '          If Get method is used --> the generic form of the namespace
        '          If Set method --> None

        Get
            Dim strCandidate As String
            Dim sngLen As Short

            ' IssolraTraNamespace runs first because, through HasPrefix and NamespacePrefix, it
            ' fills mvarNamespaceRoot and mvarNamespacePrefix, whose lengths are used below.
            If Me.IssolraTraNamespace Then
                strCandidate = mvarNamespace
                strCandidate = Right(strCandidate, Len(mvarNamespace) - 7 - Len(mvarNamespaceRoot))
                If Me.HasVersion Then
                    sngLen = Len(strCandidate)
                    ' HasVersion has just refreshed mvarNamespaceVersion. Removes the version and
                    ' its slash: "Legal/Actor/11/" (15) less 2 and 1 gives "Legal/Actor/".
                    strCandidate = Left(strCandidate, sngLen - Len(mvarNamespaceVersion) - 1)
                End If
                If Me.HasPrefix Then
                    sngLen = Len(strCandidate)
                    ' Removes the prefix and its slash: "Legal/Actor/" (12) less 5 and 1 gives
                    ' "Legal/". With no segments between "Schema/" and the prefix, the result is
                    ' an empty string.
                    strCandidate = Left(strCandidate, sngLen - Len(mvarNamespacePrefix) - 1)
                End If
                mvarNamespaceGeneric = strCandidate
            Else
            End If

            'uniform appearance throughout the code
            mvarNamespaceGeneric = Replace(mvarNamespaceGeneric, "\", "/")
            ' For a namespace that is not a solraTra namespace, the value last stored is returned,
            ' with backslashes turned into forward slashes.
            NamespaceGeneric = mvarNamespaceGeneric
        End Get
        Set(ByVal value As String)
            mvarNamespaceGeneric = value
        End Set
    End Property

    '****************************************************************************************************

    Public Property NamespaceVersion() As String
        ' Purpose:  Parses the version out of an LX namespace
        ' Inputs:   Standard lx namespace
        '           Format:  "http://www.solratra.org/" + schema + version
        ' Outputs:  If successful, string containing the version number (format !!, with !! an integer)
        '           If unsuccessful, empty string ("")
        Get
            Dim strVersionStub As String
            Dim sngVersionStub As Short
            Dim strVersionCandidate As String
            Dim strCandidate As String
            Dim sngLen As Short
            Dim intPosition As Integer
            Dim strArray() As String

            strVersionStub = "http://www.solratra.org/"  'validate the first part of the namespace only
            sngVersionStub = Len(strVersionStub)
            If mvarNamespace = "" Then
                mvarNamespaceVersion = ""
                mvarHasVersion = False
            Else
                ' Only the fixed address is checked here, not NamespaceRoot, and "Schema/" must
                ' follow it directly. When this test fails, mvarNamespaceVersion and
                ' mvarHasVersion keep their earlier values.
                If Left(mvarNamespace, sngVersionStub) = strVersionStub And Right(Left(mvarNamespace, sngVersionStub + 7), 7) = "Schema/" Then
                    strArray = Split(mvarNamespace, "/")
                    strCandidate = strArray(UBound(strArray) - 1)
                    sngLen = Len(strCandidate)
                    ' Accepted versions are two or three digits, or "Test" followed by two or
                    ' three digits. Any other length or form gives no version.
                    Select Case sngLen
                        Case 2
                            If IsInteger(Right(strCandidate, 1)) And IsInteger(Left(strCandidate, 1)) Then
                                mvarNamespaceVersion = strArray(UBound(strArray) - 1)
                                mvarHasVersion = True
                            Else
                                mvarNamespaceVersion = ""
                                mvarHasVersion = False
                            End If
                        Case 3
                            If IsInteger(Right(strCandidate, 1)) And IsInteger(Left(Right(strCandidate, 2), 1)) And IsInteger(Left(strCandidate, 1)) Then
                                mvarNamespaceVersion = strArray(UBound(strArray) - 1)
                                mvarHasVersion = True
                            Else
                                mvarNamespaceVersion = ""
                                mvarHasVersion = False
                            End If
                        Case 6
                            If IsInteger(Right(strCandidate, 1)) And IsInteger(Left(Right(strCandidate, 2), 1)) And Left(strCandidate, 4) = "Test" Then
                                mvarNamespaceVersion = strArray(UBound(strArray) - 1)
                                mvarHasVersion = True
                            Else
                                mvarNamespaceVersion = ""
                                mvarHasVersion = False
                            End If
                        Case 7
                            If IsInteger(Right(strCandidate, 1)) And IsInteger(Left(Right(strCandidate, 2), 1)) And IsInteger(Left(Right(strCandidate, 3), 1)) And Left(strCandidate, 4) = "Test" Then
                                mvarNamespaceVersion = strArray(UBound(strArray) - 1)
                                mvarHasVersion = True
                            Else
                                mvarNamespaceVersion = ""
                                mvarHasVersion = False
                            End If
                        Case Else
                            mvarNamespaceVersion = ""
                            mvarHasVersion = False
                    End Select
                End If
            End If

            NamespaceVersion = mvarNamespaceVersion
        End Get
        Set(ByVal value As String)
            ' The next read recomputes the version, so a value set here lasts only while the
            ' namespace is non-empty and not in the address plus "Schema/" form.
            mvarNamespaceVersion = value
        End Set
    End Property

    '****************************************************************************************************

    Public Property NamespacePrefix() As String
        Get
            Dim strAdjusted As String
            Dim sngAdjusted As Short
            Dim strCandidate As String
            Dim intPosition As Integer
            Dim sngLen As Short
            Dim strArray() As String

            strAdjusted = Me.NamespaceRoot 'validate the first part of the namespace only
            sngAdjusted = Len(strAdjusted)

            If mvarNamespace = "" Then
                mvarNamespacePrefix = ""
            Else
                ' This test compares against NamespaceRoot. When it fails, mvarNamespacePrefix
                ' keeps its earlier value, and HasPrefix below reflects that value.
                If Left(mvarNamespace, sngAdjusted) = strAdjusted And Right(Left(mvarNamespace, sngAdjusted + 7), 7) = "Schema/" Then
                    strArray = Split(mvarNamespace, "/")
                    strCandidate = strArray(UBound(strArray) - 1)
                    sngLen = Len(strCandidate)
                    ' When the last segment is a version, the prefix is the segment before it.
                    ' Otherwise the last segment itself is the prefix. Example:
                    ' ".../Schema/Actor/11/" and ".../Schema/Actor/" both give "Actor".
                    Select Case sngLen
                        Case 2
                            If IsInteger(Right(strCandidate, 1)) And IsInteger(Left(strCandidate, 1)) Then
                                mvarNamespacePrefix = strArray(UBound(strArray) - 2)
                            Else
                                mvarNamespacePrefix = strArray(UBound(strArray) - 1)
                            End If
                        Case 3
                            If IsInteger(Right(strCandidate, 1)) And IsInteger(Left(Right(strCandidate, 2), 1)) And IsInteger(Left(strCandidate, 1)) Then
                                mvarNamespacePrefix = strArray(UBound(strArray) - 2)
                            Else
                                mvarNamespacePrefix = strArray(UBound(strArray) - 1)
                            End If
                        Case 6
                            If IsInteger(Right(strCandidate, 1)) And IsInteger(Left(Right(strCandidate, 2), 1)) And Left(strCandidate, 4) = "Test" Then
                                mvarNamespacePrefix = strArray(UBound(strArray) - 2)
                            Else
                                mvarNamespacePrefix = strArray(UBound(strArray) - 1)
                            End If
                        Case 7
                            If IsInteger(Right(strCandidate, 1)) And IsInteger(Left(Right(strCandidate, 2), 1)) And IsInteger(Left(Right(strCandidate, 3), 1)) And Left(strCandidate, 4) = "Test" Then
                                mvarNamespacePrefix = strArray(UBound(strArray) - 2)
                            Else
                                mvarNamespacePrefix = strArray(UBound(strArray) - 1)
                            End If
                        Case Else
                            mvarNamespacePrefix = strArray(UBound(strArray) - 1)
                    End Select
                End If
            End If

            If mvarNamespacePrefix = "" Then
                mvarHasPrefix = False
            Else
                mvarHasPrefix = True
            End If

            NamespacePrefix = mvarNamespacePrefix
        End Get
        Set(ByVal value As String)
            ' The next read recomputes the prefix, so a value set here lasts only while the
            ' namespace is non-empty and not in the root plus "Schema/" form.
            mvarNamespacePrefix = value
        End Set
    End Property

    '****************************************************************************************************

    Public ReadOnly Property HasVocabulary() As Boolean
        ' Purpose: Determines if the schema has a Vocabulary complexType.
        ' Inputs:  None
        ' Outputs: (Boolean) True=schema has vocabulary; False=schama does not have 
        '          vocabulary

        Get
            Dim blnReturnCode As Boolean
            Dim sngErrorStatus As Short
            Dim strErrorMessage As String = ""

            ' Same load-once and cached-result rules as HasUpdates.
            If mvarNamespace <> "" Then
                If xmlDoc Is Nothing Then _
                    blnReturnCode = SchemaLoad("", sngErrorStatus, strErrorMessage)

                If SelectInSchema("//xsd:group[@name = 'Vocabulary']") IsNot Nothing Then
                    mvarHasVocabulary = True
                Else
                    mvarHasVocabulary = False
                End If
            End If
            HasVocabulary = mvarHasVocabulary
        End Get
    End Property

    '****************************************************************************************************

    Public Property NamespaceRoot() As String
        Get
            ' An empty root falls back to the default address. NamespaceVersion and
            ' ConvertPathToNamespace use that address directly, so setting a different root does
            ' not change them.
            If mvarNamespaceRoot = "" Then
                mvarNamespaceRoot = "http://www.solratra.org/"
            Else
            End If

            NamespaceRoot = mvarNamespaceRoot
        End Get
        Set(ByVal value As String)
            mvarNamespaceRoot = value
        End Set
    End Property

    '****************************************************************************************************

    Public Property LocalPathDrive() As String
        ' Purpose: Used to get or set or default the drive for the local path (user machine). 
        '          (The drive is the first three characters; i.e., drive letter, :, and \.
        ' Inputs:  None
        ' Outputs: Depends upon orientation used
        '          Get method: Returns the drive (i.e., first three characters)
        '          Set method: None
        '          
        '================================================================================================
        Get
            ' An unset drive reads as "c:\".
            If mvarLocalPathDrive = "" Then mvarLocalPathDrive = "c:\"
            LocalPathDrive = mvarLocalPathDrive
        End Get
        Set(ByVal value As String)
            '======================================================================================================
            Dim strOriginal As String = value

            ' Only the first character is read. Example: "D:\data" becomes "d:\" when d:\ exists.
            ' A letter whose drive is absent, or a non-letter, keeps the drive already held.
            If strOriginal = "" Then
                'Inbound property was not initialized, defaulting to "c:\" string
                value = "c:\"
            ElseIf IsCharacter(Left(strOriginal, 1)) Then
                'Inbound property is pointed to a valid local drive (logical or physical)
                If Directory.Exists(Left(strOriginal, 1) + ":\") Then
                    'Inbound property is pointed to a drive that will be used
                    value = LCase(Left(strOriginal, 1)) & ":\"
                Else
                    'Inbound property is pointed to a drive that will not be used
                    value = mvarLocalPathDrive
                End If
            Else
                'Property is not pointed to a valid drive
                value = mvarLocalPathDrive
            End If

            mvarLocalPathDrive = value
        End Set
    End Property

    '****************************************************************************************************

    Public Property LocalFileName() As String
        ' Purpose: Used to get or set the local filename.
        ' Inputs:  None
        ' Outputs: The local filename
        '================================================================================================

        Get
            ' Always rebuilt from the prefix, so a value stored through the setter is replaced on
            ' the next read.
            mvarLocalFileName = Me.NamespacePrefix & ".xsd"
            LocalFileName = mvarLocalFileName
        End Get
        Set(ByVal value As String)
            mvarLocalFileName = value
        End Set
    End Property

    '****************************************************************************************************

    Public Property LocalPathRoot() As String
        ' Purpose: Used to get or set the root of the local path (user machine).
        ' Inputs:  None
        ' Outputs: Depends upon orientation used
        '          Get method: Returns the Namespace Root
        '          Set method: None
        '          
        '================================================================================================
        Get
            If mvarLocalPathRoot = "" Then
                'Inbound property uninitialized, defaulting to "c:\solraTra\" string
                If IsValidDrive(Me.LocalPathDrive) Then
                    mvarLocalPathRoot = mvarLocalPathDrive & "solraTra\"
                Else
                    mvarLocalPathRoot = "c:\solraTra\"
                End If
            Else
                'Inbound property set
                If IsValidDrive(Me.LocalPathDrive) Then
                    ' Moves a stored root onto the current drive by swapping its first three
                    ' characters. Example: "e:\solraTra\" with drive "d:\" becomes "d:\solraTra\".
                    mvarLocalPathRoot = mvarLocalPathDrive & Right(mvarLocalPathRoot, Len(mvarLocalPathRoot) - 3)
                End If
            End If

            ' The fallback resets the drive as well, so LocalPathDrive and LocalPathRoot stay on
            ' the same drive.
            If Not Directory.Exists(mvarLocalPathRoot) Then
                'If the property has not been initialized or Directory does not exist, default is set to "c:\solraTra\"
                mvarLocalPathRoot = "c:\solraTra\"
                mvarLocalPathDrive = "c:\"
            End If

            LocalPathRoot = mvarLocalPathRoot
        End Get
        Set(ByVal value As String)
            '======================================================================================================
            Dim strOriginal As String = value

            If strOriginal = "" Then
                'Inbound property was not initialized, defaulting to "c:\solraTra\" string
                value = "c:\solraTra\"
            ElseIf IsValidDrive(Left(strOriginal, 3)) Then
                'Inbound property is pointed to a valid local drive (logical or physical)
                LocalPathDrive = LCase(Left(value, 1))
                ' The drive letter goes through LocalPathDrive, so a drive that does not exist is
                ' replaced by the drive already held. Example: "D:\schemas\" with d:\ present
                ' becomes "d:\schemas\".
                value = LocalPathDrive & Right(strOriginal, Len(strOriginal) - 3)
            Else
                'Property is not pointed to a valid drive
                value = "c:\" & Right(strOriginal, Len(strOriginal) - 3)
            End If

            mvarLocalPathRoot = value

            '======================================================================================================

        End Set
    End Property

    '****************************************************************************************************

    Public Property LocalPath() As String
        ' Purpose: Used to get or set the local path (user machine).  In the set method, the path is also
        '          translated into an lx namespace and saved in mvarNamespace
        ' Inputs:  Local path (set property)
        ' Outputs: Local Path (get method)
        '          
        '================================================================================================
        Get
            If mvarLocalPath <> "" Then
                ' Only the first character is lowercased; the rest keeps its case.
                mvarLocalPath = LCase(Left(mvarLocalPath, 1)) & Right(mvarLocalPath, Len(mvarLocalPath) - 1)
            End If
            LocalPath = mvarLocalPath
        End Get
        Set(ByVal value As String)
            ' The namespace comes from the value as passed, before its first letter is lowercased.
            ' Any namespace set earlier is replaced, even when the path lies outside LocalPathRoot
            ' and comes back unchanged.
            mvarNamespace = Me.ConvertPathToNamespace(value)
            If value <> "" Then
                value = LCase(Left(value, 1)) & Right(value, Len(value) - 1)
            End If
            mvarLocalPath = value
        End Set
    End Property

    '****************************************************************************************************

    Public Property BuildingBlocksPath() As String
        Get
            If mvarBuildingBlocksPath <> "" Then
                ' Stored with a trailing backslash and a lowercase first character. An empty value
                ' stays empty.
                If Right(mvarBuildingBlocksPath, 1) <> "\" Then mvarBuildingBlocksPath = mvarBuildingBlocksPath + "\"
                mvarBuildingBlocksPath = LCase(Left(mvarBuildingBlocksPath, 1)) & Right(mvarBuildingBlocksPath, Len(mvarBuildingBlocksPath) - 1)
            End If

            BuildingBlocksPath = mvarBuildingBlocksPath
        End Get
        Set(ByVal value As String)
            If value <> "" Then
                If Right(value, 1) <> "\" Then value = value + "\"
                value = LCase(Left(value, 1)) & Right(value, Len(value) - 1)
            End If
            mvarBuildingBlocksPath = value
        End Set
    End Property

    '****************************************************************************************************

    Public Property PrimarySchemaPath() As String
        Get
            If Right(mvarPrimarySchemaPath, 1) <> "\" Then mvarPrimarySchemaPath = mvarPrimarySchemaPath + "\"
            mvarPrimarySchemaPath = LCase(Left(mvarPrimarySchemaPath, 1)) & Right(mvarPrimarySchemaPath, Len(mvarPrimarySchemaPath) - 1)
            PrimarySchemaPath = mvarPrimarySchemaPath
        End Get
        Set(ByVal value As String)
            If Right(value, 1) <> "\" Then value = value + "\"
            value = LCase(Left(value, 1)) & Right(value, Len(value) - 1)
            mvarPrimarySchemaPath = value
        End Set
    End Property

    '****************************************************************************************************

    Public Property LXNamespace() As String
        ' Purpose: Used to get or set the lx namespace.  Lx namespaces are root + schema/version + tag
        '          Example: http://www.solratra.org/principle/schema/11/actor/
        ' Inputs:  None
        ' Outputs: Depends upon orientation used
        '          Get method: Returns the lx namespace (type: String)
        '          Set method: None
        '          
        '================================================================================================
        Get
            If mvarNamespace = "" Then
                ' An empty namespace is derived from the local path and kept. A non-empty one is
                ' returned as is.
                mvarNamespace = ConvertPathToNamespace(mvarLocalPath) 'small attempt at saving and using old work
            Else
                'do nothing --> the namespace in the file MUST BE FLAWLESS.  There can be no 
                'discrepencies or variations between internal and external namespaces or between
                'the namespace and local filepath. Inconsistency creates ambiguities that must 
                'not be allowed.
            End If

            LXNamespace = mvarNamespace
        End Get
        Set(ByVal value As String)
            '======================================================================================================
            mvarNamespace = value
            ' This check also refreshes mvarNamespacePrefix, which ConvertNamespaceToPath uses for
            ' the file name, so it must run before the conversion.
            If Me.IssolraTraNamespace Then
                Me.LocalPath = ConvertNamespaceToPath(value)
            End If
            '======================================================================================================
        End Set
    End Property

    '****************************************************************************************************

    Public Property targetNamespace() As String
        ' Purpose: Used to get or set the target namespace.
        ' Inputs:  None
        ' Outputs: Depends upon orientation used
        '          Get method: Returns the target namespace (type: String)
        '          Set method: None
        '          
        '================================================================================================
        Get
            Dim blnReturnCode As Boolean
            Dim sngErrorStatus As Short
            Dim strErrorMessage As String = ""

            If mvarNamespace <> "" Then
                ' Same load-once rule as HasUpdates. With an empty namespace, the earlier value is
                ' returned.
                If xmlDoc Is Nothing Then _
                    blnReturnCode = SchemaLoad("", sngErrorStatus, strErrorMessage)

                ' The attribute is read from the root element. A schema without one gives an empty
                ' string.
                If xmlDoc.DocumentElement.SelectSingleNode("@targetNamespace") IsNot Nothing Then
                    mvartargetNamespace = xmlDoc.DocumentElement.SelectSingleNode("@targetNamespace").Value
                Else
                    mvartargetNamespace = ""
                End If
            End If
            targetNamespace = mvartargetNamespace
        End Get
        Set(ByVal value As String)
            mvartargetNamespace = value
        End Set
    End Property

    '****************************************************************************************************

    Private Sub ValidationCallBack(ByVal sender As Object, ByVal args As ValidationEventArgs)
        ' Marks failure in m_success. The message goes to the console only.
        m_success = False
        Console.Write(vbCrLf & vbTab & "Validation error: " & args.Message)
    End Sub

    '****************************************************************************************************

    Public Function SchemaLoad(ByVal strSchema As String, ByRef ErrorStatus As Short, ByRef ErrorMessage As String) As Boolean
        Dim strAdjusted As String

        On Error GoTo ErrorHandler

        'Purpose: Master load function for lx resources.
        'Inputs:  ErrorStatus (Integer) 0=no error; positive integers indicate specific warning/error
        '         ErrorMessage (String) [empty on class initiation] Descriptive error message
        'Output:  True (success); False (failure)


        If Me.LXNamespace = "" Or Me.LocalPath = "" Then
            ' Reading LXNamespace fills an empty namespace from the local path, and both values
            ' must be non-empty to go on. ErrorStatus is 0 on success, 1 for missing input and 99
            ' for an unexpected error.
            mvarIsSchemaW3C = False
            SchemaLoad = False
            ErrorStatus = 1
            ErrorMessage = "Cannot find schema.  Neither Namespace nor Local Path have been specified."
            Exit Function
        End If

        'load the schema in a DOM
        If Not InitDOM(ErrorStatus, ErrorMessage) Then
            mvarIsSchemaW3C = False
            Return False
        End If

        'Load the contents of the file into an xml doc -- no validation
        If strSchema = "" Then
            ' With no schema text given, the file at LocalPath is loaded.
            If Not LoadDOM("", mvarLocalPath, ErrorStatus, ErrorMessage) Then
                mvarIsSchemaW3C = False
                Return False
            End If
        Else
            ' Schema text, when given, is loaded instead of the file.
            If Not LoadDOM(strSchema, "", ErrorStatus, ErrorMessage) Then
                mvarIsSchemaW3C = False
                Return False
            End If
        End If

        'evaluate for W3C compliance
        mvarIsSchemaW3C = True 'not evaluated for schemas, but if not a xsd schema, loading would fail.  Assume schema is W3C compliant.

        SchemaLoad = True
        ErrorStatus = 0
        Exit Function

ErrorHandler:
        ' On Error sends any runtime error here, and ErrorStatus 99 marks it.
        SchemaLoad = False
        ErrorStatus = 99
        ErrorMessage = ErrorMessage & " Error Handler Error: "
        Exit Function

    End Function

    '****************************************************************************************************

    Private Function SelectInSchema(ByVal strXPath As String) As XmlNode
        ' Returns Nothing when no document is loaded. The "xsd" prefix maps to the namespace of
        ' the root element and "lml" to the namespace the document declares for that prefix.
        If xmlDoc Is Nothing OrElse xmlDoc.DocumentElement Is Nothing Then Return Nothing
        Dim nsm As New XmlNamespaceManager(xmlDoc.NameTable)
        nsm.AddNamespace("xsd", xmlDoc.DocumentElement.NamespaceURI)
        nsm.AddNamespace("lml", xmlDoc.DocumentElement.GetNamespaceOfPrefix("lml"))
        Return xmlDoc.DocumentElement.SelectSingleNode(strXPath, nsm)
    End Function

    '****************************************************************************************************

    Private Function IsInteger(ByRef strCharacter As String) As Boolean
        '-------------------------------------------------------------------------------------------------
        'Created: Monday, 15 July 2013
        'Purpose: Function evaluates a string and determines if the value is an integer from 0 - 9
        'Inputs:  strCharacter - (String) String to be evaluated
        'Outputs: (Boolean) :True if strCharacter is 0 - 9
        '                    :False if strCharacter is not 0 - 9
        '-------------------------------------------------------------------------------------------------

        If strCharacter = "0" Or strCharacter = "1" Or strCharacter = "2" _
        Or strCharacter = "3" Or strCharacter = "4" _
        Or strCharacter = "5" Or strCharacter = "6" _
        Or strCharacter = "7" Or strCharacter = "8" Or strCharacter = "9" Then
            ' Only a single character can match. Longer or empty strings give False.
            Return True
        Else
            Return False
        End If

    End Function

    '****************************************************************************************************

    Private Function IsCharacter(ByRef strCharacter As String) As Boolean
        '-------------------------------------------------------------------------------------------------
        'Created: Monday, 15 July 2013
        'Purpose: Function evaluates a string and determines if the value is a upper or lower case 
        '         character in the English alphabet
        'Inputs:  strCharacter - (String) String to be evaluated
        'Outputs: (Boolean) :True if strCharacter is in the English alphabet
        '                   :False if strCharacter is not in the English alphabet
        ' Note:   There should be a way to do this with the character wildcard; but no solution was
        '         available at the time this function was coded.

        '-------------------------------------------------------------------------------------------------

        If strCharacter = "a" Or strCharacter = "A" _
        Or strCharacter = "b" Or strCharacter = "B" _
        Or strCharacter = "c" Or strCharacter = "C" _
        Or strCharacter = "d" Or strCharacter = "D" _
        Or strCharacter = "e" Or strCharacter = "E" _
        Or strCharacter = "f" Or strCharacter = "F" _
        Or strCharacter = "g" Or strCharacter = "G" _
        Or strCharacter = "h" Or strCharacter = "H" _
        Or strCharacter = "i" Or strCharacter = "I" _
        Or strCharacter = "j" Or strCharacter = "J" _
        Or strCharacter = "k" Or strCharacter = "K" _
        Or strCharacter = "l" Or strCharacter = "L" _
        Or strCharacter = "m" Or strCharacter = "M" _
        Or strCharacter = "n" Or strCharacter = "N" _
        Or strCharacter = "o" Or strCharacter = "O" _
        Or strCharacter = "p" Or strCharacter = "P" _
        Or strCharacter = "q" Or strCharacter = "Q" _
        Or strCharacter = "r" Or strCharacter = "R" _
        Or strCharacter = "s" Or strCharacter = "S" _
        Or strCharacter = "t" Or strCharacter = "T" _
        Or strCharacter = "u" Or strCharacter = "U" _
        Or strCharacter = "v" Or strCharacter = "V" _
        Or strCharacter = "w" Or strCharacter = "W" _
        Or strCharacter = "x" Or strCharacter = "X" _
        Or strCharacter = "y" Or strCharacter = "Y" _
        Or strCharacter = "z" Or strCharacter = "Z" Then
            ' Only single ASCII letters match.
            Return True
        Else
            Return False
        End If

    End Function

    '****************************************************************************************************

    Private Function IsValidDrive(ByRef strDrive As String) As Boolean
        '-------------------------------------------------------------------------------------------------
        'Created: Monday, 15 July 2013
        'Purpose: Function evaluates a string and determines if the value is a proper drive designation
        'Inputs:  strDrive - (String) String to be evaluated
        'Outputs: (Boolean) :True if strDrive is a letter followed by ":\"
        '                    :False otherwise
        '-------------------------------------------------------------------------------------------------

        If Len(strDrive) = 3 And IsCharacter(Left(strDrive, 1)) And Left(Right(strDrive, 2), 1) = ":" And Right(strDrive, 1) = "\" Then
            ' Only the shape is checked: letter, colon, backslash, three characters in all. The
            ' drive need not exist.
            Return True
        Else
            Return False
        End If

    End Function

    '****************************************************************************************************

    Private Function TextContainsKeyWord(ByRef strSearchString As String, ByRef strKeyWord As String) As Boolean
        'Purpose: Function determines if a string (keyword) is contained within a search string.
        'Inputs:  strSearchString - (String) String to be evaluated
        '         strKeyWord - (String) String to look for inside the search string
        'Outputs: (Boolean) :True if strSearchString contains strKeyWord
        '                   :False if strSearchString does not contain strKeyWord


        Dim sngReturn As Short

        sngReturn = InStr(1, strSearchString, strKeyWord)

        ' InStr returns 0 when the keyword is absent and its 1-based position otherwise. An empty
        ' keyword gives 1, so it counts as found.
        If sngReturn Then
            Return True
        Else
            Return False
        End If

    End Function

    '****************************************************************************************************

    Private Function ConvertPathToNamespace(ByVal strPath As String) As String
        'Created: May 2012
        'Purpose: Converts a local schema path to an lx namespace
        'Inputs:  strPath:  (String) a standard path to an schema file
        '                   Example: "c:\solratra\actor\11\actor.xsd"
        '                   Note: Drive letter, :, \, solratra, \, schema tag, \, version, \, "Schema.xsd" -- must be the format
        'Outputs: (String) returns the lx namespace of the imbound path
        '                  Example: "http://solratra.org/CourtDecision/11/Court/"
        '                  Note: http://solratra.org/, CourtsDecision, version, Court, and "/"

        Dim sngLenPathRoot As Short

        ' Reading LocalPathRoot refreshes mvarLocalPathRoot, which the comparison below uses, so
        ' this call must come first.
        sngLenPathRoot = Len(Me.LocalPathRoot)

        ' If inbound string contains the file name, remove the file name and adjust the string to a path
        If Right(strPath, 4) = ".xsd" Then
            ' InStrRev gives the position of the last backslash, so the kept text ends with it.
            ' Example: "c:\solraTra\Schema\Actor\11\Actor.xsd" becomes
            ' "c:\solraTra\Schema\Actor\11\".
            strPath = Left(strPath, InStrRev(strPath, "\"))
        End If

        ' A path outside the local root is returned unchanged, still with backslashes.
        If Left(strPath, sngLenPathRoot) = mvarLocalPathRoot Then
            'Inbound string contains the root
            strPath = "http://www.solratra.org/" & Right(strPath, Len(strPath) - sngLenPathRoot)
            strPath = Replace(strPath, "\", "/") 'replace backslashes with forward slashes
            If Right(strPath, 1) <> "/" Then strPath = strPath & "/"  'ensure the string ends with a slash
        Else
            'Inbound string does not contain the root.  We will not process it; return it "as is"
        End If
        'return the path
        Return strPath
    End Function

    '****************************************************************************************************

    Private Function ConvertNamespaceToPath(ByVal strNamespace As String) As String
        'Created: May 2012
        'Purpose: Converts lx namespace to path
        'Inputs:  strNamespace: (String) valid lx namespace
        'Outputs: An local path (String) pointing to the inbound lx schema
        'Notes:   Removes the namespace root; replaces the forward slances with backslashes; prefixes
        '         the path root; and appends .xsd to the namespace prefix

        Dim sngLenNamespaceRoot As Short

        sngLenNamespaceRoot = Len(Me.NamespaceRoot)

        ' A namespace not under NamespaceRoot is returned unchanged.
        If Left(strNamespace, sngLenNamespaceRoot) = NamespaceRoot Then
            strNamespace = Me.LocalPathRoot & Right(strNamespace, Len(strNamespace) - sngLenNamespaceRoot)
            strNamespace = Replace(strNamespace, "/", "\")
            ' The file name is the prefix plus ".xsd", the same name LocalFileName gives.
            ' mvarNamespacePrefix must already be current.
            strNamespace = strNamespace & mvarNamespacePrefix & ".xsd"
        End If

        Return strNamespace
    End Function

    '****************************************************************************************************

    Private Function InitDOM(ByRef ErrorStatus As Short, ByRef ErrorMessage As String) As Boolean

        On Error GoTo ErrorHandler

        '-------------------------------------------------------------------------------------------------
        'Created: May 2012
        'Purpose: Creates a new XMLDocument to hold the schema XML
        'Inputs:  ErrorStatus (Integer) 0=no error; positive integer indicates failure
        '         ErrorMessage (String) Error message string
        'Outputs: True (success); False (failure)
        '-------------------------------------------------------------------------------------------------

        xmlDoc = New XmlDocument
        With xmlDoc
        End With

        ' Each call replaces xmlDoc, so the schema loaded before is gone once a new load starts.
        ErrorStatus = 0
        Return True

ErrorHandler:
        'unknown error
        InitDOM = False
        ErrorStatus = 99
        ErrorMessage = ErrorMessage & "Failed to initialized DOM.  Error Handler Error (Schema.InitDOM): "
        Exit Function

    End Function

    '****************************************************************************************************

    Private Function LoadDOM(ByRef strTextXML As String, ByRef strPathXML As String, _
                              ByRef ErrorStatus As Short, ByRef ErrorMessage As String) As Boolean
        'Purpose: Loads a XMLDocument with the xml of the inbound inputs
        'Inputs:  strTextXML (String) the xml text to load
        '         strPathXML (string) a valid file path to the xml file.
        '         ErrorStatus (Integer) 0=no error; positive integer indicates failure
        '         ErrorMessage (String) [empty on call] Error message string; [message] on exit
        'Outputs: True (success); False (failure)
        '         ErrorStatus (Integer) 0=success; positive integer indicates error
        '         ErrorMessage (String) '[empty on call] Error message string; '[message] on exit

        On Error GoTo ErrorHandler

        If strTextXML <> "" Then
            'load the xml text
            xmlDoc.LoadXml(strTextXML)
        Else
            If strPathXML <> "" Then
                'paths are controlled in this application (automated production; no user input), so none of the troubleshooting here
                'check its presence before loading it
                If File.Exists(strPathXML) Then
                    ' The path is loaded only when the file exists.
                    xmlDoc.Load(strPathXML)
                Else
                    GoTo ErrorHandler
                End If
            Else
                'pass back the error code and message to the consuming application
                ErrorMessage = ErrorMessage & "Failed to load schema document. Neither xml nor path to an xml file supplied. (Schema.LoadXMLDoc)"
                ' Status 1 means neither text nor path was given.
                ErrorStatus = 1
                Exit Function
            End If
        End If

        ErrorStatus = 0
        Return True

ErrorHandler:
        'unknown error
        LoadDOM = False
        ErrorStatus = 99
        ErrorMessage = ErrorMessage + "Failed to load schema document.  Error Handler Error (Schema.LoadXMLDoc): "
        Exit Function

    End Function

    '****************************************************************************************************

End Class
