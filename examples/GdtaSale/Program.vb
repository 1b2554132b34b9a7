''' <summary>
''' The caller's part of the sale integration: starts the libraries, then posts the unposted
''' partner orders of a company (or of one partner contract of it) into cash-desk shifts on an
''' accounting date.
''' Usage: GdtaSaleExample [company [yyyy-MM-dd [partner contract]]] (company 1, today by default).
''' </summary>
Module Program

    Function Main(ByVal args As String()) As Integer
        Dim company As String = If(args.Length > 0, args(0), "1")
        Dim day As Date = If(args.Length > 1, Date.Parse(args(1)), Date.Today)

        If Not GGDtaSale.Init() Then
            Console.WriteLine("Init failed: " & New GBGlobal().GB.Error.message.Message)
            Return 1
        End If

        Dim generator As New GSaleGenerator(New GBString(company), False)
        AddHandler generator.MessageEvent, Sub(m) Console.WriteLine(m)
        AddHandler generator.ProgressEvent, Sub(total, current) Console.WriteLine("Order " & current & "/" & total)
        AddHandler generator.ErrorEvent, Sub(e) Console.WriteLine("Error: " & e.message.Message & " (" & e.Info & ")")

        Dim contract As GDta.GPartnerContract = Nothing
        If args.Length > 3 Then
            contract = New GDta.GPartnerContract
            If Not contract.Find(New GBString(company), New GBString(args(2)), New GBString(company), New GBString(args(3))) Then
                Console.WriteLine("Unknown partner contract " & args(2) & " " & args(3))
                Return 1
            End If
        End If
        Dim ok As Boolean = generator.Generate(New GBDate(day), contract)
        Console.WriteLine(If(ok, "Done", "Done with errors") & "; log: " & generator.GetLogFilePath())
        Return If(ok, 0, 2)
    End Function

End Module
