''' <summary>
''' Contract-customer invoicing (042) driven as its caller does: a contract type's plug-in (039/040)
''' is initialised, finds the customer's follow-up, generates it and adds the invoices. The data are
''' inserted into GData, GAccount01 and GInvoicing01 here and deleted afterwards. The contract
''' modules are enabled in a copy of g7 whose Ini\GData.ini names their DSN (tests/GData.Tests
''' expects them off in g7 itself).
''' </summary>
Public Class GInvoicingTests
    Implements IDisposable

    Private Shared ReadOnly Company01 As New GBString("01")
    Private Shared ReadOnly SeasonStart As New Date(2024, 1, 1)
    ' One plug-in object, as its host holds: a second one starts with an empty company.
    Private Shared ReadOnly Plugin As New GICBedDay.GGICBedDay
    Private ReadOnly Inserted As New List(Of String())

    Shared Sub New()
        Dim G7 As String = Environment.GetEnvironmentVariable("G7PATH")
        Dim Root As String = IO.Path.Combine(IO.Path.GetTempPath(), "g7invoicing")
        For Each Folder As String In {"Ini", "LocalIni", "Picture"}
            For Each f As String In IO.Directory.GetFiles(IO.Path.Combine(G7, Folder), "*", IO.SearchOption.AllDirectories)
                Dim Target As String = IO.Path.Combine(Root, f.Substring(G7.Length).TrimStart("/"c))
                IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(Target))
                IO.File.Copy(f, Target, True)
            Next
        Next
        IO.File.AppendAllText(IO.Path.Combine(Root, "Ini", "GData.ini"), "GDCBedDay=GData" & vbLf & "GDCReservation=GData" & vbLf)
        Environment.SetEnvironmentVariable("G7PATH", Root)
        ' The season that GData's Config row starts (invoicing starts there), read by GGData.Init.
        Using cn As New OdbcConnection("DSN=GData"), cmd As New OdbcCommand("INSERT INTO Config (StartDate, EndDate) VALUES (?, ?)", cn)
            cmd.Parameters.AddWithValue("", SeasonStart)
            cmd.Parameters.AddWithValue("", New Date(2099, 12, 31))
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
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
        For Each Table As String In {"InvoiceDetail", "SalePaymentDetail", "InformationDetail"}
            Delete("GInvoicing01", "DELETE FROM " & Table & " WHERE Invoice_Code IN (SELECT Code FROM Invoice WHERE ContractCustomer_Code LIKE ?)", "TGI%")
        Next
        Delete("GInvoicing01", "DELETE FROM Invoice WHERE ContractCustomer_Code LIKE ?", "TGI%")
        Delete("GData", "DELETE FROM Config WHERE StartDate=?", SeasonStart)
        Delete("GData", "UPDATE Company SET PriceGroup_CompanyCode=NULL, PriceGroup_Code=NULL WHERE PriceGroup_Code=?", "TGIPG")
        Delete("GInvoicing01", "DELETE FROM ContractCustomerFollowUp WHERE ContractCustomer_Code LIKE ?", "TGI%")
    End Sub

    ''' <summary>
    ''' A ticket TGIT (one day per unit) priced 30 from 2000 to 2099 in the price group TGIPG, made
    ''' the company's price group.
    ''' </summary>
    Private Sub AddPricedTicket()
        Insert("GData", "Unit", "Code,CompanyCode,Label,RefUnit,NumberOfRefUnit", "TGIU", "01", "Day", CInt(GData.GDeclaration.ERefUnit.ERUDay), 1)
        Insert("GData", "Ticket", "Code,CompanyCode,MinUnit,MaxUnit,Label,Unit_CompanyCode,Unit_Code", "TGIT", "01", 1, 1, "Bed-day", "01", "TGIU")
        Insert("GData", "ParamTicket", "Ticket_Code,CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,Ticket_MinUnit,TaxCode", "TGIT", "01", "01", "GESKI", "01", 1, "TGITX")
        Insert("GData", "TaxPeriod", "Tax_Code,CompanyCode,InternalRef,StartDate,Rate", "TGITX", "01", 990001, New Date(2000, 1, 1), 20.0)
        ' The calendar, price group and price through GData, as its back office writes them.
        Dim Calendar As New GData.GCalendar
        Calendar.CompanyCode.Value = "01"
        Calendar.Code.Value = "TGICAL"
        Calendar.Label.Value = "Prices"
        Calendar.CType = GData.GDeclaration.ECalendarType.ECATPrice
        Assert.True(Calendar.AddNew(False), GBGlobal.GB.Error.ToString())
        Dim PeriodType As New GData.GPeriodType
        PeriodType.CompanyCode.Value = "01"
        PeriodType.Calendar_Code.Value = "TGICAL"
        PeriodType.Calendar_Type = GData.GDeclaration.ECalendarType.ECATPrice
        PeriodType.Code.Value = "TGIHIGH"
        PeriodType.Label.Value = "High"
        Assert.True(PeriodType.AddNew(False), GBGlobal.GB.Error.ToString())
        Dim Period As New GData.GPeriod
        Period.CompanyCode.Value = "01"
        Period.Calendar_Code.Value = "TGICAL"
        Period.Calendar_Type = GData.GDeclaration.ECalendarType.ECATPrice
        Period.PeriodType_Code.Value = "TGIHIGH"
        Period.StartDate.Value = New Date(2000, 1, 1)
        Period.EndDate.Value = New Date(2099, 12, 31)
        Assert.True(Period.AddNew(False), GBGlobal.GB.Error.ToString())
        Dim PriceGroup As New GData.GPriceGroup
        PriceGroup.CompanyCode.Value = "01"
        PriceGroup.Code.Value = "TGIPG"
        PriceGroup.Label.Value = "Contracts"
        PriceGroup.PGType = GData.GDeclaration.EPriceGroupType.EPGDescribed
        PriceGroup.Calendar_CompanyCode.Value = "01"
        PriceGroup.Calendar_Code.Value = "TGICAL"
        PriceGroup.Calendar_Type = GData.GDeclaration.ECalendarType.ECATPrice
        Assert.True(PriceGroup.AddNew(False), GBGlobal.GB.Error.ToString())
        Dim Price As New GData.GPrice
        Price.CompanyCode.Value = "01"
        Price.PriceGroup_CompanyCode.Value = "01"
        Price.PriceGroup_Code.Value = "TGIPG"
        Price.Ticket_CompanyCode.Value = "01"
        Price.Ticket_Code.Value = "TGIT"
        Price.Ticket_MinUnit = 1
        Price.PeriodType_CompanyCode.Value = "01"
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
        Using cn As New OdbcConnection("DSN=GData"), cmd As New OdbcCommand("UPDATE Company SET PriceGroup_CompanyCode='01', PriceGroup_Code='TGIPG' WHERE Code='01'", cn)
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
        Insert("GData", "Contract", "Code,CompanyCode,Label,Ticket_Code,Ticket_MinUnit,SixDays,NumberOfDay", "TGIBD", "01", "Bed-days", "TGIT", 1, 0, 2)
        Insert("GData", "ContractCustomer", "Code,CompanyCode,Name,Contract_CompanyCode,Contract_Code,InvoicingWithGroup", "TGIC1", "01", "Hotel", "01", "TGIBD", 0)
        Insert("GAccount01", "SaleOperation", "InternalRef,CompanyCode,CashState_InternalRef,OperationType,OperationDate,StartValidityDate,TicketCompanyCode,TicketCode,TicketMinUnit,TicketUsage,TicketQuantity,Amount,ContractCustomerCode", 990001, "01", 990001, 0, New Date(2024, 7, 1), New Date(2024, 7, 1), "01", "TGIT", 1, 1, 5, 0, "TGIC1")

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
        Insert("GData", "Contract", "Code,CompanyCode,Label,Ticket_Code,Ticket_MinUnit,SixDays,NumberOfDay", "TGIBD", "01", "Bed-days", "TGIT", 1, 0, 2)
        Insert("GData", "ContractCustomer", "Code,CompanyCode,Name,Contract_CompanyCode,Contract_Code,InvoicingWithGroup", "TGIC2", "01", "Guest house", "01", "TGIBD", 0)
        Insert("GAccount01", "SaleOperation", "InternalRef,CompanyCode,CashState_InternalRef,OperationType,OperationDate,StartValidityDate,TicketCompanyCode,TicketCode,TicketMinUnit,TicketUsage,TicketQuantity,Amount,ContractCustomerCode", 990002, "01", 990002, 0, New Date(2024, 7, 1), New Date(2024, 7, 1), "01", "TGIT", 1, 1, 2, 0, "TGIC2")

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
End Class
