Imports System.Xml
Imports Xunit

Public Class ResponseTests

    Private Const EMRNamespace As String = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/EMR/01/RR/01/Response/EMR/01/"

    <Fact>
    Public Sub ComposeWritesSectionWithChildValue()
        Dim objResponse As New xResponseEMR
        objResponse.eDeleteGroup.eInstance.vString = "abc"

        Dim nsm As New XmlNamespaceManager(New NameTable)
        nsm.AddNamespace("EMR", EMRNamespace)
        Dim objRoot As XmlElement = objResponse.xmlNode

        Assert.Equal("Response:EMR", objRoot.Name)
        Assert.Equal("abc", objRoot.SelectSingleNode("EMR:DeleteGroup/EMR:Instance", nsm).InnerText)
    End Sub

End Class
