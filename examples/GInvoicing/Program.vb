' The invoicing program's part, the README example: each contract customer of a company whose
' contract is a bed-day, reservation or ride contract is invoiced up to a date by the plug-in of
' that contract type (039/040/041 on 042), and each invoice made is printed or mailed:
'   mono bin/GInvoicingExample.exe <company> <yyyy-MM-dd> [print|mail]
Imports GData.GDeclaration
Imports GInvoicing.GDeclaration
Imports Destination = GUI.GReportViewer.DestinationEnum

Module Program

    ' One object per plug-in, as its host holds them; each starts for the company at its first Init.
    Private ReadOnly BedDay As New GICBedDay.GGICBedDay
    Private ReadOnly Reservation As New GICReservation.GGICReservation
    Private ReadOnly Ride As New GICRide.GGICRide

    Function Main(ByVal args As String()) As Integer
        If args.Length < 2 Then
            Console.WriteLine("usage: GInvoicingExample <company> <yyyy-MM-dd> [print|mail]")
            Return 2
        End If
        Dim Company As New GBString(args(0))
        Dim Day As New GBDate(Date.Parse(args(1)))
        Dim Output As Destination = If(args.Length > 2 AndAlso args(2) = "mail", Destination.ToMail, Destination.ToPrinter)
        ' No start date: each customer's period starts where its last invoice ended (the season's start).
        Dim NoStart As New GBDate
        NoStart.SetDateNull()

        Dim GD As GData.GGData = New GData.GDGlobal().GD
        Dim Customers As New List(Of GData.GContractCustomer)
        ' The company's mail address is the sender of mailed invoices.
        Dim Sender As New GData.GCompany
        If Not GD.Init() OrElse Not GD.FindCompany(Company, Sender) OrElse Not GD.FindAllContractCustomer(Company, Customers) Then Return Failed("GData")

        For Each Customer As GData.GContractCustomer In Customers
            Dim CF As GInvoicing.GAbstractContractFollowup = FindContractFollowup(Company, Customer)
            If CF Is Nothing Then Continue For
            Console.WriteLine(Customer.Code.Value & " " & Customer.Name.Value & " (" & Customer.ContractType.ToString() & ")")
            If Not CF.Generate() Then Return Failed("Generate")
            Console.WriteLine("  to invoice: " & CF.InvoiceRest.Value)

            Dim Before As New List(Of String)
            For Each Invoice As GInvoicing.GInvoice In GInvoicing.GIGlobal.GI.GetAllInvoices(Customer)
                Before.Add(Invoice.Code.Value)
            Next
            Dim NbInvoice As Short = 0
            If Not CF.AddNewInvoice(NoStart, Day, Day, Nothing, New GCollectionGBString, EIDateMode.EIDMFixedDate, NbInvoice) Then Return Failed("AddNewInvoice")
            Console.WriteLine("  invoices made: " & NbInvoice)

            For Each Invoice As GInvoicing.GInvoice In GInvoicing.GIGlobal.GI.GetAllInvoices(Customer)
                If Before.Contains(Invoice.Code.Value) Then Continue For
                Console.WriteLine("  invoice " & Invoice.Code.Value & " " & Invoice.IType.ToString() & ": " & Invoice.InvoiceAmount.Value & " (tax " & Invoice.TaxAmount.Value & ")")
                If Output = Destination.ToMail Then Invoice.SetSubjectAndBody("Invoice " & Invoice.Code.Value, "Please find your invoice attached.", "", "", Sender.Mail.Value)
                ' A print or mail that fails is reported, and the next invoices and customers are still made.
                Try
                    Invoice.Edition(Output, False)
                    Console.WriteLine("  " & Output.ToString() & " " & If(Output = Destination.ToMail, If(Customer.BMail.Value <> "", Customer.BMail.Value, Customer.Mail.Value), ""))
                Catch ex As Exception
                    Console.WriteLine("  " & Output.ToString() & " failed: " & ex.Message)
                End Try
            Next
        Next
        Return 0
    End Function

    ''' <summary>
    ''' The follow-up of the customer from the plug-in of its contract type; Nothing for a type
    ''' that no plug-in invoices, or when the plug-in can't find it.
    ''' </summary>
    Private Function FindContractFollowup(ByVal Company As GBString, ByVal Customer As GData.GContractCustomer) As GInvoicing.GAbstractContractFollowup
        Dim OK As Boolean
        Dim CF As GInvoicing.GAbstractContractFollowup
        Select Case Customer.ContractType
            Case EContractCUType.ECCUTBedDayContract
                CF = New GICBedDay.GContractFollowup
                OK = BedDay.Init(Company) AndAlso BedDay.FindContractFollowup(Company, Customer.Code, CF)
            Case EContractCUType.ECCUTReservationContract
                CF = New GICReservation.GContractFollowup
                OK = Reservation.Init(Company) AndAlso Reservation.FindContractFollowup(Company, Customer.Code, CF)
            Case EContractCUType.ECCUTRideContract
                CF = New GICRide.GContractFollowup
                OK = Ride.Init(Company) AndAlso Ride.FindContractFollowup(Company, Customer.Code, CF)
            Case Else
                Return Nothing
        End Select
        If OK Then Return CF
        Failed(Customer.Code.Value)
        Return Nothing
    End Function

    Private Function Failed(ByVal StepName As String) As Integer
        Console.WriteLine(StepName & " failed: " & New GBGlobal().GB.Error.ToString())
        Return 1
    End Function

End Module
