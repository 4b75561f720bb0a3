' The library used as its callers use it: compose a GetPatient response, write it in the three
' forms, read it back, validate, save and send it.
' Arguments: the repository folder, and the URL of the EMR service.
Imports System.IO
Imports System.Xml

Module Example

    Sub Main(ByVal args() As String)
        Dim objResponse As New xResponseEMR
        With objResponse.eGetPatient
            .eInstance.vString = "Example"
            .eErrorStatus.vString = "0"
            .eQuery.eRequest.eGetRecords.vPositiveInteger = 1
            Dim objSeed As New xQuerySeed
            objSeed.eExact.eName.vString = "PatientID"
            objSeed.eExact.eValue.vString = "P-001"
            .eQuery.eRequest.eSeeds.eSeedCol.AddObject(objSeed)
            .ePatient.AnyXMLString = "<EMR:Demographics xmlns:EMR=""" & .ClsNamespace & """><EMR:LastName>Smith</EMR:LastName><EMR:FirstName>Ann</EMR:FirstName></EMR:Demographics>"
        End With

        For Each enmFormat As xmlOutputFormat In [Enum].GetValues(GetType(xmlOutputFormat))
            Console.WriteLine(enmFormat.ToString() & ":")
            Console.WriteLine(objResponse.GetXML(enmFormat).OuterXml)
        Next

        Dim objLoaded As New xResponseEMR
        objLoaded.LoadXML(objResponse.GetXML(xmlOutputFormat.SimpleXML))
        Console.WriteLine("Read back from the Simple XML: seed value " & objLoaded.eGetPatient.eQuery.eRequest.eSeeds.eSeedCol(1).eExact.eValue.vString)

        Console.WriteLine("Validate: " & objResponse.Validate(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sgEMR_01_RRResponses.xsd")).Message)
        Console.WriteLine("Saved to " & objResponse.SaveToRepository(args(0), "GetPatient", "Out"))
        Console.WriteLine("Sent: " & objResponse.SendXML(args(1)))
    End Sub

End Module
