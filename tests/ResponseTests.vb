Imports System.Xml
Imports Xunit

Public Class ResponseTests

    <Fact>
    Public Sub ComposeWritesSectionWithChildValue()
        Dim objResponse As New xResponseEMR
        ' Setting one leaf value inside a section is enough for that section to appear in the
        ' composed XML.
        objResponse.eDeleteGroup.eInstance.vString = "abc"

        Dim objRoot As XmlElement = objResponse.xmlNode

        Assert.Equal("Response:EMR", objRoot.Name)
        ' The path is relative to the root, so the section is a direct child in the EMR namespace.
        Assert.Equal("abc", objRoot.SelectSingleNode("EMR:DeleteGroup/EMR:Instance", EntryTests.Nsm()).InnerText)
    End Sub

    <Fact>
    Public Sub LoadXMLNodeReadsBackValuesAttributesQueryAndCollections()
        Dim objResponse As New xResponseEMR
        objResponse.aKeyCase = "Upper"
        With objResponse.eGetGroup
            .aID = "G1"
            .eInstance.vString = "inst"
            .eErrorStatus.vString = "0"
            Dim objUser As New xEMRUser
            objUser.vString = "first"
            ' The key lets an item be fetched by name; the collection is indexed from 1, so item 2
            ' is the second one added.
            .eGroupUsers.eUserCol.AddObject(objUser, "u1")
            objUser = New xEMRUser
            objUser.vString = "second"
            .eGroupUsers.eUserCol.AddObject(objUser, "u2")
        End With
        With objResponse.eGetPatient.eQuery.eRequest
            .eGetRecords.vPositiveInteger = 10
            Dim objSeed As New xQuerySeed
            objSeed.eExact.eName.vString = "LastName"
            objSeed.eExact.eValue.vString = "Smith"
            ' Seeds are added without a key and are fetched only by position.
            .eSeeds.eSeedCol.AddObject(objSeed)
            objSeed = New xQuerySeed
            objSeed.eBeginsWith.eName.vString = "FirstName"
            .eSeeds.eSeedCol.AddObject(objSeed)
        End With
        ' These sections are filled so that the second load below has something it must clear.
        objResponse.eDeleteGroup.eErrorMessage.vString = "old"
        objResponse.eAddClause.eQuery.eRequest.eGetRecords.vPositiveInteger = 5
        objResponse.eUpdateUser.eFirstNameNew.vString = "old"
        objResponse.eDeleteUser.eErrorMessage.vString = "old"
        Dim strWritten As String = objResponse.xmlNode.OuterXml

        Dim objLoaded As New xResponseEMR
        Assert.True(objLoaded.LoadXMLNode(objResponse.xmlNode))

        Assert.Equal("Upper", objLoaded.aKeyCase)
        Assert.Equal("G1", objLoaded.eGetGroup.aID)
        Assert.Equal("inst", objLoaded.eGetGroup.eInstance.vString)
        Assert.Equal(2L, objLoaded.eGetGroup.eGroupUsers.eUserCol.Count)
        Assert.Equal("second", objLoaded.eGetGroup.eGroupUsers.eUserCol(2).vString)
        With objLoaded.eGetPatient.eQuery.eRequest
            Assert.Equal(10L, .eGetRecords.vPositiveInteger)
            Assert.Equal(2L, .eSeeds.eSeedCol.Count)
            Assert.Equal("Smith", .eSeeds.eSeedCol(1).eExact.eValue.vString)
            Assert.Equal("FirstName", .eSeeds.eSeedCol(2).eBeginsWith.eName.vString)
        End With
        ' The loaded object recomposes exactly what was written, values, attributes and collection
        ' order included.
        Assert.Equal(strWritten, objLoaded.xmlNode.OuterXml)

        ' A second load into the same object keeps nothing that its element lacks.
        Dim objNext As New xResponseEMR
        Dim objThird As New xEMRUser
        objThird.vString = "third"
        objNext.eGetGroup.eGroupUsers.eUserCol.AddObject(objThird)
        objNext.eGetPatient.eInstance.vString = "next"
        objNext.eDeleteGroup.eInstance.vString = "next"
        objNext.eAddClause.eInstance.vString = "next"
        objNext.eUpdateUser.eInstance.vString = "next"
        objNext.eDeleteUser.eInstance.vString = "next"
        ' objNext has one user, no seeds, no aKeyCase and only Instance values, so equal output
        ' shows the second user, the seeds and the "old" values were dropped.
        Assert.True(objLoaded.LoadXMLNode(objNext.xmlNode))
        Assert.Equal(objNext.xmlNode.OuterXml, objLoaded.xmlNode.OuterXml)

        ' A section's class loads its own element as well.
        Dim objSection As New xEMRGetPatient
        ' A section class accepts its own element directly, not only as part of a whole response.
        Assert.True(objSection.LoadXMLNode(objResponse.eGetPatient.xmlNode))
        Assert.Equal(objResponse.eGetPatient.xmlNode.OuterXml, objSection.xmlNode.OuterXml)

        ' Assigning a class's xmlNode loads that element too.
        Dim objSource As New xEMRCreatedDateTime
        objSource.vString = "2026-12-01T08:00:00"
        Dim objCreated As New xEMRCreatedDateTime
        ' The xmlNode setter performs a load, so vString reads the copied text.
        objCreated.xmlNode = objSource.xmlNode
        Assert.Equal("2026-12-01T08:00:00", objCreated.vString)
    End Sub

End Class
