Imports System.Xml
Imports Xunit

Public Class RulesTests

    <Fact>
    Public Sub EnumerationsRaiseOnValuesOutsideTheirList()
        Dim objResponse As New xResponseEMR
        ' An allowed value is stored without error.
        objResponse.aKeyCase = "Mixed"
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() objResponse.aKeyCase = "Sideways")
        Assert.Equal("Invalid enumeration value 'Sideways' for element EMR", ex.Message)
        Assert.Equal("Mixed", objResponse.aKeyCase)

        Dim objPage As xQueryPage = objResponse.eGetUsers.eQuery.eRequest.ePage
        ' vEnumeration on a query page follows the same rule.
        objPage.vEnumeration = "Backward"
        Assert.ThrowsAny(Of Exception)(Sub() objPage.vEnumeration = "Sideways")
        Assert.Equal("Backward", objPage.vEnumeration)
    End Sub

    <Fact>
    Public Sub TypedValuesConvertBothWays()
        Dim objResponse As New xResponseEMR
        objResponse.eGetUser.eActive.vBoolean = False
        With objResponse.eGetUsers
            .eQuery.eResponse.eTotalRecords.vInteger = 120
            .eQuery.eResponse.eGetRecords.vPositiveInteger = 25
            .eQuery.eResponse.eBeginDate.vDate = "2026-12-01"
        End With

        Dim objLoaded As New xResponseEMR
        ' Round trip through the simple form, so the typed readers parse what the writers
        ' produced.
        Assert.True(objLoaded.LoadXML(objResponse.GetXML(xmlOutputFormat.SimpleXML)))
        Assert.Equal("false", objLoaded.eGetUser.eActive.xmlNode.InnerText)
        Assert.Equal(False, objLoaded.eGetUser.eActive.vBoolean)
        With objLoaded.eGetUsers
            ' Integer values come back as Long, hence the L suffixes.
            Assert.Equal(120L, .eQuery.eResponse.eTotalRecords.vInteger)
            Assert.Equal(25L, .eQuery.eResponse.eGetRecords.vPositiveInteger)
            Assert.Equal("2026-12-01", .eQuery.eResponse.eBeginDate.vDate)
        End With

        ' An element with no text reads as no value.
        Assert.Null(New xEMRActive().vBoolean)
        Assert.Null(New xQueryGetRecords().vPositiveInteger)

        ' The XML boolean form 1 reads as True, and Nothing clears a value.
        With objLoaded.eGetUser.eActive
            ' Setting the text directly shows that the reader parses it; "1" gives True.
            .xmlNode.InnerText = "1"
            Assert.Equal(True, .vBoolean)
            .vBoolean = Nothing
            Assert.Null(.vBoolean)
        End With
        ' Assigning Nothing to a positive integer empties the element's text.
        objLoaded.eGetUsers.eQuery.eResponse.eGetRecords.vPositiveInteger = Nothing
        Assert.Equal("", objLoaded.eGetUsers.eQuery.eResponse.eGetRecords.xmlNode.InnerText)
    End Sub

    <Fact>
    Public Sub CollectionsKeepOrderKeysAndCounts()
        Dim objResponse As New xResponseEMR
        Dim colUsers As xEMRUserCol = objResponse.eGetGroup.eGroupUsers.eUserCol
        For Each strName As String In {"a", "b", "c"}
            Dim objUser As New xEMRUser
            objUser.vString = strName
            ' "c" gets an empty key, so it can be reached only by position.
            colUsers.AddObject(objUser, If(strName = "c", "", "k" & strName))
        Next
        ' A duplicate key throws, and the count stays at 3.
        Assert.ThrowsAny(Of Exception)(Function() colUsers.AddObject(New xEMRUser, "ka"))
        Assert.Equal(3L, colUsers.Count)
        Assert.Equal("b", colUsers("kb").vString)
        Assert.Equal("c", colUsers(3).vString)

        ' Removing by key shifts the later items down, so "b" moves to position 1.
        colUsers.Remove("ka")
        Assert.Equal(2L, colUsers.Count)
        Assert.Equal("b", colUsers(1).vString)

        ' Collection changes show at once in the composed XML; XmlNodeList counts from 0, while
        ' the collection counts from 1.
        Dim lstUsers As XmlNodeList = objResponse.xmlNode.SelectNodes("EMR:GetGroup/EMR:GroupUsers/EMR:User", EntryTests.Nsm())
        Assert.Equal(2, lstUsers.Count)
        Assert.Equal("b", lstUsers(0).InnerText)
        Assert.Equal("c", lstUsers(1).InnerText)
    End Sub

    <Fact>
    Public Sub LoadingAnotherElementFails()
        Dim objOther As New XmlDocument
        objOther.LoadXml("<Other xmlns=""urn:other""><Child/></Other>")
        ' A root of another name, or Nothing, makes loading return False rather than throw.
        Assert.False(New xResponseEMR().LoadXML(objOther))
        Assert.False(New xResponseEMR().LoadXMLNode(Nothing))

        Dim objGroup As New xEMRDeleteGroup
        ' Assigning xmlNode throws instead, with Source and message naming the class and both
        ' element names.
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() objGroup.xmlNode = objOther.DocumentElement)
        Assert.Equal(".xEMRDeleteGroup.xmlNode", ex.Source)
        Assert.Equal("DeleteGroup.LoadNode: invalid schema cast - cannot cast node Other to DeleteGroup", ex.Message)
    End Sub

End Class
