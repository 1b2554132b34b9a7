' The publishing program's part, the README example: the catalogue of each contract of a partner
' is published for the partner's cash desk (GPublisher), logged per partner, and written as a
' readable report (GGDTAPublish.PrintDetailledCatalogue):
'   mono bin/GDTAPublishExample.exe <company> <partner>
Module Program

    Private ReadOnly Publisher As New GDTAPublish.GDTAPublisher

    Function Main(ByVal args As String()) As Integer
        If args.Length < 2 Then
            Console.WriteLine("usage: GDTAPublishExample <company> <partner>")
            Return 2
        End If
        Dim Partner As New GPartner
        Dim Connection As GMDB = Nothing
        If Not Publisher.Init() OrElse Not GGDta.ConnectDB(Connection) Then Return Failed("Init")
        If Not Partner.Find(New GBString(args(0)), New GBString(args(1))) Then Return Failed("partner " & args(1))

        Publisher.LogMakerInit(Partner.Code.Value)
        Publisher.AddTableHead(Partner)
        Dim AllOK As Boolean = True
        For Each pc As GPartnerContract In Partner.GetContracts()
            Console.WriteLine("Contract " & pc.Contract_Code.Value & ": publishing for cash desk " & Partner.CashDeskCode.Value)
            Publisher.AddContractLine(pc)
            Dim Publishing As New GDTAPublish.GPublisher
            AddHandler Publishing.BeforePublishing, Sub(n) Console.WriteLine("  " & n & " steps")
            AddHandler Publishing.PublishingStep, Sub() Console.Write(".")
            AddHandler Publishing.ErrorEvent, Sub(e)
                                                  Console.WriteLine("  " & e.ToString())
                                                  Publisher.AddErrorLine(e)
                                              End Sub
            Dim OK As Boolean = GGDta.GetConfig(pc.Contract_CompanyCode, Publishing.Config) AndAlso Publishing.Publish(Partner.CashDeskCode.Value, pc)
            Publisher.AddLineResult(OK)
            Console.WriteLine()
            Console.WriteLine("  " & If(OK, "published", "not published") & " (" & pc.LastPublishState.ToString() & ")")
            AllOK = AllOK AndAlso OK
            If Not OK Then Continue For

            Dim Catalogue As New GTicketCatalogue
            Dim Contractor As New GContractor
            If pc.GetTicketCatalogue(Connection, Catalogue) AndAlso pc.GetContractor(Connection, Contractor) AndAlso Publisher.PrintDetailledCatalogue(Catalogue, Contractor) Then
                Dim Report As String = New GBGlobal().GB.GLocalPath & "\Log\DTA\catalogue.txt"
                Console.WriteLine("  report " & Report & ":")
                Console.WriteLine(IO.File.ReadAllText(Report))
            Else
                AllOK = Failed("PrintDetailledCatalogue") = 0
            End If
        Next
        Publisher.LogMakerDispose()
        Console.WriteLine("Log: " & Publisher.GetFilePath(Partner.Code.Value))
        Return If(AllOK, 0, 1)
    End Function

    Private Function Failed(ByVal StepName As String) As Integer
        Console.WriteLine(StepName & " failed: " & New GBGlobal().GB.Error.ToString())
        Return 1
    End Function

End Module
