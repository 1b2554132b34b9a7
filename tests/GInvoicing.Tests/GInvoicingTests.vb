''' <summary>
''' Contract-customer invoicing (042) driven as its caller does: a contract type's plug-in
''' (039/040/041) is initialised, finds the customer's follow-up, generates it and adds the invoices.
''' The data are inserted into GData, GAccount1, GResource and GInvoicing1 here and deleted
''' afterwards; the rides come from the access control (Gates below). The contract
''' modules are enabled in a copy of g7 whose Ini\GData.ini names their DSN (tests/GData.Tests
''' expects them off in g7 itself).
''' </summary>
Public Class GInvoicingTests
    Implements IDisposable

    Private Shared ReadOnly Company01 As New GBString("1")
    Private Shared ReadOnly SeasonStart As New Date(2024, 1, 1)
    Private Shared Season As Date()
    ' One plug-in object, as its host holds.
    Private Shared ReadOnly Plugin As New GICBedDay.GGICBedDay
    Private Shared ReadOnly ReservationPlugin As New GICReservation.GGICReservation
    Private Shared ReadOnly RidePlugin As New GICRide.GGICRide
    Private ReadOnly Inserted As New List(Of String())

    Shared Sub New()
        Dim G7 As String = Environment.GetEnvironmentVariable("G7PATH")
        Dim Root As String = IO.Path.Combine(IO.Path.GetTempPath(), "g7invoicing")
        For Each Folder As String In {"Ini", "LocalIni", "Picture", "DesignReport"}
            For Each f As String In IO.Directory.GetFiles(IO.Path.Combine(G7, Folder), "*", IO.SearchOption.AllDirectories)
                Dim Target As String = IO.Path.Combine(Root, f.Substring(G7.Length).TrimStart("/"c))
                IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(Target))
                IO.File.Copy(f, Target, True)
            Next
        Next
        IO.File.AppendAllText(IO.Path.Combine(Root, "Ini", "GData.ini"), "GDCBedDay=GData" & vbLf & "GDCReservation=GData" & vbLf & "GDCRide=GData" & vbLf)
        Environment.SetEnvironmentVariable("G7PATH", Root)
        ' The season of GData's Config row (invoicing starts there), read by GGData.Init, is moved to
        ' SeasonStart; Dispose gives the row its own season back.
        Using cn As New OdbcConnection("DSN=GData"), cmd As New OdbcCommand("SELECT StartDate, EndDate FROM Config", cn)
            cn.Open()
            Using r As OdbcDataReader = cmd.ExecuteReader()
                r.Read()
                Season = {r.GetDateTime(0), r.GetDateTime(1)}
            End Using
        End Using
        SetSeason(SeasonStart, New Date(2099, 12, 31))
        GBGlobal.GB.SetNoMsgBoxForError()
    End Sub

    ''' <summary>
    ''' Runs an INSERT on a DSN and remembers the row for Dispose (DSN, table, key column, key).
    ''' </summary>
    Private Sub Insert(ByVal DSN As String, ByVal Table As String, ByVal Columns As String, ByVal ParamArray Values() As Object)
        Using cn As New OdbcConnection("DSN=" & DSN), cmd As New OdbcCommand("", cn)
            cmd.CommandText = "INSERT INTO " & Table & " (" & Columns & ") VALUES (" & String.Join(",", Enumerable.Repeat("?", Values.Length)) & ")"
            For Each v As Object In Values
                cmd.Parameters.AddWithValue("", v)
            Next
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
        Inserted.Add({DSN, Table, Columns.Split(","c)(0).Trim(), CStr(Values(0))})
    End Sub

    Private Shared Sub SetSeason(ByVal StartDate As Date, ByVal EndDate As Date)
        Using cn As New OdbcConnection("DSN=GData"), cmd As New OdbcCommand("UPDATE Config SET StartDate=?, EndDate=?", cn)
            cmd.Parameters.AddWithValue("", StartDate)
            cmd.Parameters.AddWithValue("", EndDate)
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Shared Sub Delete(ByVal DSN As String, ByVal Query As String, ByVal Key As Object)
        Using cn As New OdbcConnection("DSN=" & DSN), cmd As New OdbcCommand(Query, cn)
            cmd.Parameters.AddWithValue("", Key)
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each Row As String() In Inserted
            Delete(Row(0), "DELETE FROM " & Row(1) & " WHERE " & Row(2) & "=?", Row(3))
        Next
        ' What the invoicing wrote for the test customers.
        For Each Table As String In {"InvoiceDetail", "SalePaymentDetail", "InformationDetail", "InvoiceRide"}
            Delete("GInvoicing1", "DELETE FROM " & Table & " WHERE Invoice_Code IN (SELECT Code FROM Invoice WHERE ContractCustomer_Code LIKE ?)", "TGI%")
        Next
        Delete("GInvoicing1", "DELETE FROM Invoice WHERE ContractCustomer_Code LIKE ?", "TGI%")
        SetSeason(Season(0), Season(1))
        ' The company's shipped price group back (STAND, db/GData.data).
        Delete("GData", "UPDATE Company SET PriceGroup_CompanyCode='1', PriceGroup_Code='STAND' WHERE PriceGroup_Code=?", "TGIPG")
        Delete("GInvoicing1", "DELETE FROM ContractCustomerFollowUp WHERE ContractCustomer_Code LIKE ?", "TGI%")
        Delete("GInvoicing1", "DELETE FROM LetterDetail WHERE ItemCode LIKE ?", "TGIL%")
    End Sub

    ''' <summary>
    ''' A ticket TGIT (one day per unit) priced 30 from 2000 to 2099 in the price group TGIPG, made
    ''' the company's price group.
    ''' </summary>
    Private Sub AddPricedTicket()
        Insert("GData", "Unit", "Code,CompanyCode,Label,RefUnit,NumberOfRefUnit", "TGIU", "1", "Day", CInt(GData.GDeclaration.ERefUnit.ERUDay), 1)
        Insert("GData", "Ticket", "Code,CompanyCode,MinUnit,MaxUnit,Label,Unit_CompanyCode,Unit_Code", "TGIT", "1", 1, 1, "Bed-day", "1", "TGIU")
        Insert("GData", "ParamTicket", "Ticket_Code,CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,Ticket_MinUnit,Tax_CompanyCode,TaxCode", "TGIT", "1", "1", "GESKI", "1", 1, "1", "TGITX")
        Insert("GData", "TaxPeriod", "Tax_Code,CompanyCode,InternalRef,StartDate,Rate", "TGITX", "1", 990001, New Date(2000, 1, 1), 20.0)
        ' The calendar, price group and price through GData, as its back office writes them.
        Dim Calendar As New GData.GCalendar
        Calendar.CompanyCode.Value = "1"
        Calendar.Code.Value = "TGICAL"
        Calendar.Label.Value = "Prices"
        Calendar.CType = GData.GDeclaration.ECalendarType.ECATPrice
        Assert.True(Calendar.AddNew(False), GBGlobal.GB.Error.ToString())
        Dim PeriodType As New GData.GPeriodType
        PeriodType.CompanyCode.Value = "1"
        PeriodType.Calendar_Code.Value = "TGICAL"
        PeriodType.Calendar_Type = GData.GDeclaration.ECalendarType.ECATPrice
        PeriodType.Code.Value = "TGIHIGH"
        PeriodType.Label.Value = "High"
        Assert.True(PeriodType.AddNew(False), GBGlobal.GB.Error.ToString())
        Dim Period As New GData.GPeriod
        Period.CompanyCode.Value = "1"
        Period.Calendar_Code.Value = "TGICAL"
        Period.Calendar_Type = GData.GDeclaration.ECalendarType.ECATPrice
        Period.PeriodType_Code.Value = "TGIHIGH"
        Period.StartDate.Value = New Date(2000, 1, 1)
        Period.EndDate.Value = New Date(2099, 12, 31)
        Assert.True(Period.AddNew(False), GBGlobal.GB.Error.ToString())
        Dim PriceGroup As New GData.GPriceGroup
        PriceGroup.CompanyCode.Value = "1"
        PriceGroup.Code.Value = "TGIPG"
        PriceGroup.Label.Value = "Contracts"
        PriceGroup.PGType = GData.GDeclaration.EPriceGroupType.EPGDescribed
        PriceGroup.Calendar_CompanyCode.Value = "1"
        PriceGroup.Calendar_Code.Value = "TGICAL"
        PriceGroup.Calendar_Type = GData.GDeclaration.ECalendarType.ECATPrice
        Assert.True(PriceGroup.AddNew(False), GBGlobal.GB.Error.ToString())
        Dim Price As New GData.GPrice
        Price.CompanyCode.Value = "1"
        Price.PriceGroup_CompanyCode.Value = "1"
        Price.PriceGroup_Code.Value = "TGIPG"
        Price.Ticket_CompanyCode.Value = "1"
        Price.Ticket_Code.Value = "TGIT"
        Price.Ticket_MinUnit = 1
        Price.PeriodType_CompanyCode.Value = "1"
        Price.PeriodType_cal.Value = "TGICAL"
        Price.PeriodType_CalType = GData.GDeclaration.ECalendarType.ECATPrice
        Price.PeriodType_Code.Value = "TGIHIGH"
        Price.TCurrency_CompanyCode.Value = GData.GDGlobal.GD.MainCurrency.CompanyCode.Value
        Price.TCurrency_Code.Value = GData.GDGlobal.GD.MainCurrency.Code.Value
        Price.Price.Value = 30
        Assert.True(Price.AddNew(False), GBGlobal.GB.Error.ToString())
        For Each Row As String() In New String()() {New String() {"Calendar", "Code"}, New String() {"PeriodType", "Calendar_Code"}, New String() {"Period", "Calendar_Code"}, New String() {"PriceGroup", "Calendar_Code"}, New String() {"Price", "PeriodType_Cal"}}
            Inserted.Add({"GData", Row(0), Row(1), "TGICAL"})
        Next
        Using cn As New OdbcConnection("DSN=GData"), cmd As New OdbcCommand("UPDATE Company SET PriceGroup_CompanyCode='1', PriceGroup_Code='TGIPG' WHERE Code='1'", cn)
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Five bed-days sold on Monday 1 July 2024 to a customer whose contract includes two a day:
    ''' the exceeding invoice bills 3 at 30. The standard invoice has nothing to bill (the bed-days
    ''' were sold at 0) and is not made.
    ''' </summary>
    <Fact>
    Public Sub BedDayContractBillsTheBedDaysBeyondTheIncludedOnes()
        Assert.True(Plugin.Init(Company01), GBGlobal.GB.Error.ToString())
        AddPricedTicket()
        Insert("GData", "Contract", "Code,CompanyCode,Label,Ticket_Code,Ticket_MinUnit,SixDays,NumberOfDay", "TGIBD", "1", "Bed-days", "TGIT", 1, 0, 2)
        Insert("GData", "ContractCustomer", "Code,CompanyCode,Name,Contract_CompanyCode,Contract_Code,InvoicingWithGroup", "TGIC1", "1", "Hotel", "1", "TGIBD", 0)
        Insert("GAccount1", "SaleOperation", "InternalRef,CompanyCode,CashState_InternalRef,OperationType,OperationDate,StartValidityDate,TicketCompanyCode,TicketCode,TicketMinUnit,TicketUsage,TicketQuantity,Amount,ContractCustomerCode", 990001, "1", 990001, 0, New Date(2024, 7, 1), New Date(2024, 7, 1), "1", "TGIT", 1, 1, 5, 0, "TGIC1")

        Dim CF As New GICBedDay.GContractFollowup
        Assert.True(Plugin.FindContractFollowup(Company01, New GBString("TGIC1"), CF), GBGlobal.GB.Error.ToString())
        Assert.True(CF.Generate(), GBGlobal.GB.Error.ToString())
        Assert.Equal(90.0, CF.DTurnOver.Value)

        Dim NbInvoice As Short = 0
        Dim Day As New GBDate(New Date(2024, 7, 1))
        ' No start date of the caller's own (a new GBDate is the present moment): the period starts at the season's start.
        Dim NoStart As New GBDate
        NoStart.SetDateNull()
        Assert.True(CF.AddNewInvoice(NoStart, Day, Day, Nothing, New GCollectionGBString, GInvoicing.GDeclaration.EIDateMode.EIDMFixedDate, NbInvoice), GBGlobal.GB.Error.ToString())
        Assert.Equal(1, NbInvoice)
        Dim Invoice As New GInvoicing.GInvoice
        Assert.True(GInvoicing.GIGlobal.GI.FindInvoiceWithContractCustomer(Company01, New GBString("TGIC1"), Nothing, GInvoicing.GDeclaration.EInvoiceType.EITExceeding, Invoice))
        Assert.Equal(90.0, Invoice.InvoiceAmount.Value)
        Assert.False(GInvoicing.GIGlobal.GI.FindInvoiceWithContractCustomer(Company01, New GBString("TGIC1"), Nothing, GInvoicing.GDeclaration.EInvoiceType.EITStandard, New GInvoicing.GInvoice))
    End Sub

    ''' <summary>
    ''' Two bed-days, no more than the contract includes: the exceeding invoice is null and is not
    ''' made, and the customer's standard invoicing still goes on (AddNewInvoice succeeds).
    ''' </summary>
    <Fact>
    Public Sub BedDaysWithinTheContractMakeNoInvoiceAndNoError()
        Assert.True(Plugin.Init(Company01), GBGlobal.GB.Error.ToString())
        AddPricedTicket()
        Insert("GData", "Contract", "Code,CompanyCode,Label,Ticket_Code,Ticket_MinUnit,SixDays,NumberOfDay", "TGIBD", "1", "Bed-days", "TGIT", 1, 0, 2)
        Insert("GData", "ContractCustomer", "Code,CompanyCode,Name,Contract_CompanyCode,Contract_Code,InvoicingWithGroup", "TGIC2", "1", "Guest house", "1", "TGIBD", 0)
        Insert("GAccount1", "SaleOperation", "InternalRef,CompanyCode,CashState_InternalRef,OperationType,OperationDate,StartValidityDate,TicketCompanyCode,TicketCode,TicketMinUnit,TicketUsage,TicketQuantity,Amount,ContractCustomerCode", 990002, "1", 990002, 0, New Date(2024, 7, 1), New Date(2024, 7, 1), "1", "TGIT", 1, 1, 2, 0, "TGIC2")

        Dim CF As New GICBedDay.GContractFollowup
        Assert.True(Plugin.FindContractFollowup(Company01, New GBString("TGIC2"), CF), GBGlobal.GB.Error.ToString())
        Assert.True(CF.Generate(), GBGlobal.GB.Error.ToString())
        Assert.Equal(0.0, CF.DTurnOver.Value)

        Dim NbInvoice As Short = 0
        Dim Day As New GBDate(New Date(2024, 7, 1))
        Dim NoStart As New GBDate
        NoStart.SetDateNull()
        Assert.True(CF.AddNewInvoice(NoStart, Day, Day, Nothing, New GCollectionGBString, GInvoicing.GDeclaration.EIDateMode.EIDMFixedDate, NbInvoice), GBGlobal.GB.Error.ToString())
        Assert.Equal(0, NbInvoice)
        Assert.False(GInvoicing.GIGlobal.GI.FindInvoiceWithContractCustomer(Company01, New GBString("TGIC2"), Nothing, GInvoicing.GDeclaration.EInvoiceType.EITExceeding, New GInvoicing.GInvoice))
    End Sub

    ''' <summary>
    ''' A group-reservation contract at 25 per group and hour: three groups booked for two hours on
    ''' 1 July 2024 make a reservation invoice of 150, tax included at 20 %.
    ''' </summary>
    <Fact>
    Public Sub ReservationContractBillsGroupsPerHourBooked()
        Assert.True(ReservationPlugin.Init(Company01), GBGlobal.GB.Error.ToString())
        Insert("GData", "TaxPeriod", "Tax_Code,CompanyCode,InternalRef,StartDate,Rate", "TGITX", "1", 990001, New Date(2000, 1, 1), 20.0)
        Insert("GData", "Contract", "Code,CompanyCode,Label,CType,Price,Duration,DurationUnit,TaxCode", "TGIRS", "1", "Groups", 0, 25.0, 1, CInt(GDCReservation.GDeclaration.ERefUnit.ERefUnitHour), "TGITX")
        Insert("GData", "ContractCustomer", "Code,CompanyCode,Name,Contract_CompanyCode,Contract_Code,InvoicingWithGroup", "TGIC3", "1", "School", "1", "TGIRS", 0)
        Insert("GResource", "Reservation", "InternalRef,CompanyCode,Customer_Code,StartDate,EndDate,GroupNumber", "TGIR1", "1", "TGIC3", New Date(2024, 7, 1, 10, 0, 0), New Date(2024, 7, 1, 12, 0, 0), 3)

        Dim CF As New GICReservation.GContractFollowup
        Assert.True(ReservationPlugin.FindContractFollowup(Company01, New GBString("TGIC3"), CF), GBGlobal.GB.Error.ToString())
        Assert.True(CF.Generate(), GBGlobal.GB.Error.ToString())
        Assert.Equal(150.0, CF.DTurnOver.Value)

        Dim NbInvoice As Short = 0
        Dim Day As New GBDate(New Date(2024, 7, 1))
        Dim NoStart As New GBDate
        NoStart.SetDateNull()
        Assert.True(CF.AddNewInvoice(NoStart, Day, Day, Nothing, New GCollectionGBString, GInvoicing.GDeclaration.EIDateMode.EIDMFixedDate, NbInvoice), GBGlobal.GB.Error.ToString())
        Assert.Equal(1, NbInvoice)
        Dim Invoice As New GInvoicing.GInvoice
        Assert.True(GInvoicing.GIGlobal.GI.FindInvoiceWithContractCustomer(Company01, New GBString("TGIC3"), Nothing, GInvoicing.GDeclaration.EInvoiceType.EITReservation, Invoice))
        Assert.Equal(150.0, Invoice.InvoiceAmount.Value)
        Assert.Equal(25.0, Invoice.TaxAmount.Value)
    End Sub

    ''' <summary>
    ''' The access control's gates: each card of the ride filters that GICRide asks about entered
    ''' on the given days (first entry of the day).
    ''' </summary>
    Private Class Gates
        Inherits GSDControl.GAccessControl

        Private ReadOnly Days() As Date

        Public Sub New(ByVal ParamArray Days() As Date)
            Me.Days = Days
        End Sub

        Public Overrides Function GetRideForInvoicing(ByVal CompanyCode As String, ByVal StartDate As Date, ByVal EndDate As Date, ByVal Mode As GSDControl.IRide.RideForInvoicingModeEnum, ByVal RideFilters As GSDControl.GCollectionGRideFilter) As GSDControl.GCollectionGRideView
            Dim Rides As New GSDControl.GCollectionGRideView
            For Each Filter As GSDControl.GRideFilter In RideFilters
                For Each Day As Date In Days
                    If Day < StartDate OrElse Day > EndDate Then Continue For
                    Rides.Add(New GSDControl.GRideView With {.CompanyCode = CompanyCode, .CardSerialNumber = Filter.CardSerialNumber, .PermissionId = Filter.PermissionId,
                        .PriceGroupCompanyCode = Filter.PriceGroupCompanyCode, .PriceGroupCode = Filter.PriceGroupCode, .TicketCompanyCode = Filter.TicketCompanyCode,
                        .TicketCode = Filter.TicketCode, .Usage = Filter.Usage, .Voucher = Filter.Voucher, .RideDate = Day})
                Next
            Next
            Return Rides
        End Function
    End Class

    ''' <summary>
    ''' A ride contract whose sale price group TGISALE is valued at the prices of TGIPG (30 a ride):
    ''' a card sold to the customer enters on 1 and 2 July 2024, so the ride invoice bills two
    ''' rides, 60 with 10 of tax at 20 %, and records both rides as billed.
    ''' </summary>
    <Fact>
    Public Sub RideContractBillsEachDayEntryAtTheValuationPrice()
        Assert.True(RidePlugin.Init(Company01), GBGlobal.GB.Error.ToString())
        AddPricedTicket()
        ' The valuation price group's tickets: TGIT, in its ticket group TGIG.
        Dim GroupType As String = GData.GDGlobal.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCTARIF).Value
        Insert("GData", "GroupTicket", "CompanyCode,Group_Code,Group_CompanyCode,Group_Type,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit", "1", "TGIG", "1", GroupType, "1", "TGIT", 1)
        Using cn As New OdbcConnection("DSN=GData"), cmd As New OdbcCommand("UPDATE PriceGroup SET Group_CompanyCode='1', Group_Type=?, Group_Code='TGIG' WHERE Code='TGIPG'", cn)
            cmd.Parameters.AddWithValue("", GroupType)
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
        Insert("GData", "Contract", "Code,CompanyCode,Label,InvoiceMode", "TGIRD", "1", "Rides", CInt(GSDControl.IRide.RideForInvoicingModeEnum.DayEntry))
        Insert("GData", "ContractPriceGroup", "Contract_Code,CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code", "TGIRD", "1", "1", "TGISALE")
        Insert("GData", "ContractPriceGroupLink", "Contract_Code,CompanyCode,IPriceGroup_CompanyCode,IPriceGroup_Code,RPriceGroup_CompanyCode,RPriceGroup_Code", "TGIRD", "1", "1", "TGIPG", "1", "TGISALE")
        Insert("GData", "ContractCustomer", "Code,CompanyCode,Name,Contract_CompanyCode,Contract_Code,InvoicingWithGroup", "TGIC4", "1", "Ski club", "1", "TGIRD", 0)
        Insert("GAccount1", "SaleOperation", "InternalRef,CompanyCode,CashState_InternalRef,OperationType,OperationDate,TicketCompanyCode,TicketCode,TicketMinUnit,TicketUsage,TicketQuantity,Amount,ContractCustomerCode,PriceGroupCompanyCode,PriceGroupCode", 990004, "1", 990004, 0, New Date(2024, 7, 1), "1", "TGIT", 1, 1, 1, 0, "TGIC4", "1", "TGISALE")
        Insert("GAccount1", "SalePermission", "SaleOperation_InternalRef,CompanyCode,CashState_InternalRef,SerialNumber,PermissionId", 990004, "1", "990004", "1-2345678-4", "TGIP1")
        Dim Driver As GSDControl.GAccessControl = GSDControl.GAccessControl.CurrentAccessControl
        GSDControl.GAccessControl.CurrentAccessControl = New Gates(New Date(2024, 7, 1, 10, 0, 0), New Date(2024, 7, 2, 9, 30, 0))
        Dim CF As New GICRide.GContractFollowup
        Try
            Assert.True(RidePlugin.FindContractFollowup(Company01, New GBString("TGIC4"), CF), GBGlobal.GB.Error.ToString())
            Dim NbInvoice As Short = 0
            Dim Day As New GBDate(New Date(2024, 7, 2))
            Dim NoStart As New GBDate
            NoStart.SetDateNull()
            Assert.True(CF.AddNewInvoice(NoStart, Day, Day, Nothing, New GCollectionGBString, GInvoicing.GDeclaration.EIDateMode.EIDMFixedDate, NbInvoice), GBGlobal.GB.Error.ToString())
            Assert.Equal(1, NbInvoice)
        Finally
            GSDControl.GAccessControl.CurrentAccessControl = Driver
        End Try
        Dim Invoice As New GInvoicing.GInvoice
        Assert.True(GInvoicing.GIGlobal.GI.FindInvoiceWithContractCustomer(Company01, New GBString("TGIC4"), Nothing, GInvoicing.GDeclaration.EInvoiceType.EITRide, Invoice))
        Assert.Equal(60.0, Invoice.InvoiceAmount.Value)
        Assert.Equal(10.0, Invoice.TaxAmount.Value)
        Assert.Equal(2, GInvoicing.GGInvoicing.GetAllInvoiceRides(CF.ContractCustomer).Count)
    End Sub

    ''' <summary>
    ''' An adjustment of 24 (tax 20 %) booked on 1 July 2024 for a bed-day customer who has no
    ''' sale: the standard invoice carries it as an adjustment line, and validating the invoice
    ''' marks the adjustment as invoiced by it, so the next invoice does not take it again.
    ''' </summary>
    <Fact>
    Public Sub AdjustmentIsBilledOnTheStandardInvoiceAndMarkedAtValidation()
        Assert.True(Plugin.Init(Company01), GBGlobal.GB.Error.ToString())
        AddPricedTicket()
        Insert("GData", "Contract", "Code,CompanyCode,Label,Ticket_Code,Ticket_MinUnit,SixDays,NumberOfDay", "TGIBD", "1", "Bed-days", "TGIT", 1, 0, 2)
        Insert("GData", "ContractCustomer", "Code,CompanyCode,Name,Contract_CompanyCode,Contract_Code,InvoicingWithGroup", "TGIC5", "1", "Campsite", "1", "TGIBD", 0)
        Insert("GInvoicing1", "AdjustmentOperation", "InternalRef,CompanyCode,ContractCustomerCode,AccountingDate,Reference,Label,TaxRate,Amount", 990005, "1", "TGIC5", New Date(2024, 7, 1), "ADJ", "Late check-out", 20.0, 24.0)

        Dim CF As New GICBedDay.GContractFollowup
        Assert.True(Plugin.FindContractFollowup(Company01, New GBString("TGIC5"), CF), GBGlobal.GB.Error.ToString())
        Assert.True(CF.Generate(), GBGlobal.GB.Error.ToString())
        Dim NbInvoice As Short = 0
        Dim Day As New GBDate(New Date(2024, 7, 1))
        Dim NoStart As New GBDate
        NoStart.SetDateNull()
        Assert.True(CF.AddNewInvoice(NoStart, Day, Day, Nothing, New GCollectionGBString, GInvoicing.GDeclaration.EIDateMode.EIDMFixedDate, NbInvoice), GBGlobal.GB.Error.ToString())
        Assert.Equal(1, NbInvoice)
        Dim Invoice As New GInvoicing.GInvoice
        Assert.True(GInvoicing.GIGlobal.GI.FindInvoiceWithContractCustomer(Company01, New GBString("TGIC5"), Nothing, GInvoicing.GDeclaration.EInvoiceType.EITStandard, Invoice))
        Assert.Equal(24.0, Invoice.AdjustmentAmount.Value)
        Assert.Equal(24.0, Invoice.InvoiceAmount.Value)
        Assert.Equal(4.0, Invoice.TaxAmount.Value)

        Assert.True(CF.ValidateInvoice(Invoice, True), GBGlobal.GB.Error.ToString())
        Dim Adjustment As New GInvoicing.GAdjustmentOperation
        Assert.True(GInvoicing.GIGlobal.GI.FindAdjustmentOperation(Company01, 990005, Adjustment), GBGlobal.GB.Error.ToString())
        Assert.Equal(Invoice.Code.Value, Adjustment.Invoice_Code.Value)
    End Sub

    ''' <summary>
    ''' A bed-day customer's invoicing day before the season's start makes no invoice and counts
    ''' none. Two adjustments of 1 July 2024 (24 and 12) make a standard invoice of two lines of the
    ''' same day at two prices: once validated, the invoice keeps its lines, and the next
    ''' follow-up takes both lines as invoiced.
    ''' </summary>
    <Fact>
    Public Sub ValidatedBedDayInvoiceKeepsItsLinesAndIsFollowedUp()
        Assert.True(Plugin.Init(Company01), GBGlobal.GB.Error.ToString())
        AddPricedTicket()
        Insert("GData", "Contract", "Code,CompanyCode,Label,Ticket_Code,Ticket_MinUnit,SixDays,NumberOfDay", "TGIBD", "1", "Bed-days", "TGIT", 1, 0, 2)
        Insert("GData", "ContractCustomer", "Code,CompanyCode,Name,Contract_CompanyCode,Contract_Code,InvoicingWithGroup", "TGIC7", "1", "Inn", "1", "TGIBD", 0)
        Insert("GInvoicing1", "AdjustmentOperation", "InternalRef,CompanyCode,ContractCustomerCode,AccountingDate,Reference,Label,TaxRate,Amount", 990007, "1", "TGIC7", New Date(2024, 7, 1), "ADJ", "Late check-out", 20.0, 24.0)
        Insert("GInvoicing1", "AdjustmentOperation", "InternalRef,CompanyCode,ContractCustomerCode,AccountingDate,Reference,Label,TaxRate,Amount", 990008, "1", "TGIC7", New Date(2024, 7, 1), "ADJ", "Minibar", 20.0, 12.0)

        Dim CF As New GICBedDay.GContractFollowup
        Assert.True(Plugin.FindContractFollowup(Company01, New GBString("TGIC7"), CF), GBGlobal.GB.Error.ToString())
        Assert.True(CF.Generate(), GBGlobal.GB.Error.ToString())
        Dim NbInvoice As Short = 0
        Dim NoStart As New GBDate
        NoStart.SetDateNull()
        Dim Before As New GBDate(New Date(2023, 12, 31))
        Assert.True(CF.AddNewInvoice(NoStart, Before, Before, Nothing, New GCollectionGBString, GInvoicing.GDeclaration.EIDateMode.EIDMFixedDate, NbInvoice), GBGlobal.GB.Error.ToString())
        Assert.Equal(0, NbInvoice)
        Dim Day As New GBDate(New Date(2024, 7, 1))
        Assert.True(CF.AddNewInvoice(NoStart, Day, Day, Nothing, New GCollectionGBString, GInvoicing.GDeclaration.EIDateMode.EIDMFixedDate, NbInvoice), GBGlobal.GB.Error.ToString())
        Assert.Equal(1, NbInvoice)
        Dim Invoice As New GInvoicing.GInvoice
        Assert.True(GInvoicing.GIGlobal.GI.FindInvoiceWithContractCustomer(Company01, New GBString("TGIC7"), Nothing, GInvoicing.GDeclaration.EInvoiceType.EITStandard, Invoice))
        Assert.True(CF.ValidateInvoice(Invoice, True), GBGlobal.GB.Error.ToString())

        Assert.False(Invoice.DeleteAllDetail(True))
        Using cn As New OdbcConnection("DSN=GInvoicing1"), cmd As New OdbcCommand("SELECT COUNT(*) FROM InvoiceDetail WHERE Invoice_Code=?", cn)
            cmd.Parameters.AddWithValue("", Invoice.Code.Value)
            cn.Open()
            Assert.Equal(2, CInt(cmd.ExecuteScalar()))
        End Using
        Dim Followup As New GICBedDay.GContractFollowup
        Assert.True(Plugin.FindContractFollowup(Company01, New GBString("TGIC7"), Followup), GBGlobal.GB.Error.ToString())
        Assert.True(Followup.Generate(), GBGlobal.GB.Error.ToString())
    End Sub

    ''' <summary>
    ''' A company's adjustment accounts, one per tax code: updating the ticket of one leaves the
    ''' other as it was.
    ''' </summary>
    <Fact>
    Public Sub UpdatingAnAdjustmentAccountLeavesTheOtherAccounts()
        Assert.True(Plugin.Init(Company01), GBGlobal.GB.Error.ToString())
        Insert("GInvoicing1", "AdjAccount", "CompanyCode,CType,TaxCode,TicketCode,TicketMinUnit", "TGIA", CInt(GInvoicing.GDeclaration.ECommissionType.ECTComm), "TGITX1", "TGIT1", 1)
        Insert("GInvoicing1", "AdjAccount", "CompanyCode,CType,TaxCode,TicketCode,TicketMinUnit", "TGIA", CInt(GInvoicing.GDeclaration.ECommissionType.ECTComm), "TGITX2", "TGIT2", 1)
        Dim Account As New GInvoicing.GAdjAccount
        Account.CompanyCode.Value = "TGIA"
        Account.CType_Renamed = GInvoicing.GDeclaration.ECommissionType.ECTComm
        Account.TaxCode.Value = "TGITX1"
        Account.TicketCode.Value = "TGIT9"
        Assert.True(GInvoicing.GIGlobal.GI.IConfig.UpdateAdjAccount(Account, True), GBGlobal.GB.Error.ToString())
        Using cn As New OdbcConnection("DSN=GInvoicing1"), cmd As New OdbcCommand("SELECT TaxCode, TicketCode FROM AdjAccount WHERE CompanyCode='TGIA' ORDER BY TaxCode", cn)
            cn.Open()
            Using r As OdbcDataReader = cmd.ExecuteReader()
                Assert.True(r.Read())
                Assert.Equal({"TGITX1", "TGIT9"}, {r.GetString(0), r.GetString(1)})
                Assert.True(r.Read())
                Assert.Equal({"TGITX2", "TGIT2"}, {r.GetString(0), r.GetString(1)})
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' A reminder letter's late invoices are its items dated up to the letter, not the later ones.
    ''' </summary>
    <Fact>
    Public Sub LateInvoicesOfALetterAreTheItemsDatedUpToTheLetter()
        Assert.True(Plugin.Init(Company01), GBGlobal.GB.Error.ToString())
        Dim Letter As New GInvoicing.GLetter
        Letter.InternalRef.Value = 990001
        Letter.InsertDate.Value = New Date(2024, 7, 1, 10, 0, 0)
        For Each Item As Object() In {New Object() {"TGIL1", New Date(2024, 6, 30)}, New Object() {"TGIL2", New Date(2024, 7, 2)}}
            Dim Detail As New GInvoicing.GLetterDetail With {.ItemType = GInvoicing.GDeclaration.ELetterDetailType.ELDInvoiceMustBePaid}
            Detail.LetterInternalRef.Value = 990001
            Detail.ItemCode.Value = Item(0)
            Detail.ItemDate.Value = Item(1)
            Assert.True(Detail.AddNew(True), GBGlobal.GB.Error.ToString())
        Next
        Assert.Equal({"TGIL1"}, Letter.GetLateInvoice().Select(Function(d) d.ItemCode.Value))
    End Sub
End Class
