' The kiosk front end's part of one sale through GAut (029_GAutomat), the README example:
'   mono bin/GAutomatExample.exe <kiosk cash desk code> <ticket code>
' and the kiosk configuration's part of a catalogue import from the DTA services (GDTAConfigurator,
' through 034): mono bin/GAutomatExample.exe import <DTA services base URL> <user> <password>
' Each step prints where it ended; the first step that fails ends the program with its error.
Module Program

    Private ReadOnly Aut As New GAut

    Function Main(ByVal args As String()) As Integer
        If args.Length > 3 AndAlso args(0) = "import" Then Return Import(args(1), args(2), args(3))
        If args.Length < 2 Then
            Console.WriteLine("usage: GAutomatExample <kiosk cash desk code> <ticket code>")
            Console.WriteLine("       GAutomatExample import <DTA services base URL> <user> <password>")
            Return 2
        End If

        ' The kiosk's cash desk is named here; without it the dongle's lock key finds it.
        Aut.SetSpecialFlags(args(0), False, False, False)
        If Not Aut.Init(False, True, New GConfigAutomat) Then Return Failed("Init")
        If Not Aut.InitSale() Then Return Failed("InitSale")
        If Not Aut.OpenCashDesk() Then Return Failed("OpenCashDesk")
        Console.WriteLine("Shift open on cash desk " & Aut.GetCashDeskCode())

        Dim card As ReadKCView = Aut.ReadKC(GDeclaration.ELanguageAutomat.en)
        Console.WriteLine("Card: " & card.ReadStatus.Status.ToString() & ", reload: " & card.ReloadStatus.ToString())

        Dim ticket As GTicketInfo = FindTicket(args(1))
        If ticket Is Nothing Then Return Failed("ticket " & args(1))
        Dim price As Decimal
        Dim ticketPrice As Decimal
        If Not ticket.GetPriceWithLinkTickets(Today, 1, price, ticketPrice) Then Return Failed("GetPriceWithLinkTickets")
        Dim sale As GSaleInfo = ticket.PrepareSale()
        If sale Is Nothing Then Return Failed("PrepareSale")
        If Not sale.ValidateSale(1, "") Then Return Failed("ValidateSale")
        Console.WriteLine("Sale: " & ticket.Label & " " & Aut.FormatCurr(price))

        ' The tickets go to the print queue (PRINT\WAIT of the install root) until the printing
        ' task reports them done.
        Dim state As GDeclaration.EStatePrintTicket = sale.StartIssuing()
        Do While state = GDeclaration.EStatePrintTicket.EPrintingInProgress
            Threading.Thread.Sleep(500)
            state = sale.UpdateIssuing()
        Loop
        Console.WriteLine("Issuing: " & state.ToString())

        Dim transactionCode As Integer
        If Not Aut.WriteTransactionEx(GDeclaration.EWriteTransactionMode.EWTM_Cash, "", transactionCode) Then Return Failed("WriteTransactionEx")
        Console.WriteLine("Transaction " & transactionCode & " written to the GSale database")
        If Not Aut.CreateOrder(transactionCode) Then Return Failed("CreateOrder")

        If Not Aut.StopCashDesk() Then Return Failed("StopCashDesk")
        Console.WriteLine("Shift closed")
        Aut.EndSale()
        Return 0
    End Function

    ''' <summary>
    ''' The catalogues the DTA services offer this sales channel, imported into the installation's
    ''' company when they are newer than the ones it holds (no reset of the inventory, a virtual
    ''' printer, no deposit).
    ''' </summary>
    Private Function Import(ByVal BaseURL As String, ByVal User As String, ByVal Password As String) As Integer
        Dim Channel As New SaleChannelConfig("G7", User, Password, BaseURL, False, "G7", "", False)
        AddHandler GDTAConfigurator.ImportEvent, Sub(m) Console.WriteLine("  " & m)
        Dim Offered As Catalog() = Nothing
        If GDTAConfigurator.GetCatalogInfos(Channel, Offered) <> GDTAConfigurator.GetCatalogInfosStatusEnum.Success Then Return ImportFailed("GetCatalogInfos")
        For Each c As Catalog In Offered
            Console.WriteLine("Offered: " & c.Id & " " & c.Name)
        Next
        Dim Needed As GDTAConfigurator.CheckImportNeededEnum = GDTAConfigurator.CheckImportNeeded()
        Console.WriteLine("Check: " & Needed.ToString())
        Select Case Needed
            Case GDTAConfigurator.CheckImportNeededEnum.ImportNeeded
                If Not GDTAConfigurator.Import(False, New DeviceConfig(GDeclaration.EAutPrinterType.EPTVirtualPrinter, 0, False), Channel, False) Then Return ImportFailed("Import")
            Case GDTAConfigurator.CheckImportNeededEnum.UpToDate
            Case Else
                Return ImportFailed("CheckImportNeeded")
        End Select
        For Each c As Catalog In GDTAConfigurator.GetCatalogs()
            Console.WriteLine("Imported: " & c.Id & " " & c.Name & If(c.SaleEnabled, " (on sale)", ""))
        Next
        Return 0
    End Function

    Private Function ImportFailed(ByVal stepName As String) As Integer
        Console.WriteLine(stepName & " failed: " & GDTAConfigurator.GetLastError())
        Return 1
    End Function

    ''' <summary>The ticket of that code among those the kiosk sells for cash or card.</summary>
    Private Function FindTicket(ByVal code As String) As GTicketInfo
        Dim categories As GPriceCategory() = Aut.GetPriceCategoriesFromContext(GDeclaration.EContext.EContextCB)
        If categories Is Nothing Then Return Nothing
        For Each category As GPriceCategory In categories
            For i As Integer = 0 To category.GetProductsCount() - 1
                If category.GetProduct(i).TicketCode = code Then Return category.GetProduct(i)
            Next
        Next
        Return Nothing
    End Function

    Private Function Failed(ByVal stepName As String) As Integer
        Console.WriteLine(stepName & " failed: " & Aut.GetLastError())
        Return 1
    End Function

End Module
