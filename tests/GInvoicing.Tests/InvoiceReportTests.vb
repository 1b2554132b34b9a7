Imports System.IO
Imports System.Windows.Forms
Imports CrystalDecisions.CrystalReports.Engine

Partial Public Class GInvoicingTests

    ''' <summary>
    ''' An invoice shown as GInvoice.Edition shows it (the layout Ini\GInvoicing.ini names, through
    ''' the viewer): the invoice's lines read from its report file, with the customer.
    ''' </summary>
    <Fact>
    Public Sub TheInvoiceLayoutListsTheInvoiceLinesAndTheCustomer()
        Assert.True(ReservationPlugin.Init(Company01), GBGlobal.GB.Error.ToString())
        Insert("GData", "TaxPeriod", "Tax_Code,CompanyCode,InternalRef,StartDate,Rate", "TGITX", "1", 990001, New Date(2000, 1, 1), 20.0)
        Insert("GData", "Contract", "Code,CompanyCode,Label,CType,Price,Duration,DurationUnit,TaxCode", "TGIRS", "1", "Groups", 0, 25.0, 1, CInt(GDCReservation.GDeclaration.ERefUnit.ERefUnitHour), "TGITX")
        Insert("GData", "ContractCustomer", "Code,CompanyCode,Name,Contract_CompanyCode,Contract_Code,InvoicingWithGroup", "TGIC6", "1", "College", "1", "TGIRS", 0)
        Insert("GResource", "Reservation", "InternalRef,CompanyCode,Customer_Code,StartDate,EndDate,GroupNumber", "TGIR6", "1", "TGIC6", New Date(2024, 7, 1, 10, 0, 0), New Date(2024, 7, 1, 12, 0, 0), 3)
        Dim CF As New GICReservation.GContractFollowup
        Assert.True(ReservationPlugin.FindContractFollowup(Company01, New GBString("TGIC6"), CF), GBGlobal.GB.Error.ToString())
        Assert.True(CF.Generate(), GBGlobal.GB.Error.ToString())
        Dim NbInvoice As Short = 0
        Dim Day As New GBDate(New Date(2024, 7, 1))
        Dim NoStart As New GBDate
        NoStart.SetDateNull()
        Assert.True(CF.AddNewInvoice(NoStart, Day, Day, Nothing, New GCollectionGBString, GInvoicing.GDeclaration.EIDateMode.EIDMFixedDate, NbInvoice), GBGlobal.GB.Error.ToString())
        Dim Invoice As New GInvoicing.GInvoice
        Assert.True(GInvoicing.GIGlobal.GI.FindInvoiceWithContractCustomer(Company01, New GBString("TGIC6"), Nothing, GInvoicing.GDeclaration.EInvoiceType.EITReservation, Invoice))

        Dim Listing As String() = Nothing
        Dim Ticker As New Timer With {.Interval = 200}
        AddHandler Ticker.Tick, Sub()
                                    Dim f As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(o) o.Name = "frmReportViewer")
                                    If f Is Nothing Then Return
                                    Ticker.Stop()
                                    Dim Viewer As CrystalDecisions.Windows.Forms.CrystalReportViewer = CType(f.Controls.Find("CrystalViewer", True)(0), CrystalDecisions.Windows.Forms.CrystalReportViewer)
                                    Dim Text As String = Path.GetTempFileName()
                                    CType(Viewer.ReportSource, ReportDocument).ExportToDisk(CrystalDecisions.Shared.ExportFormatType.Text, Text)
                                    Listing = File.ReadAllLines(Text)
                                    File.Delete(Text)
                                    f.Close()
                                End Sub
        Ticker.Start()
        Invoice.Edition(GUI.GReportViewer.DestinationEnum.ToWindow, False)
        Ticker.Dispose()
        Assert.NotNull(Listing)
        ' The line: the invoice, its customer, ..., its amount (150, tax included).
        Dim Lines = Listing.Select(Function(l) l.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)).Where(Function(t) t.Length > 2 AndAlso t(0) = Invoice.Code.Value AndAlso t(1) = "TGIC6").ToList()
        Assert.Single(Lines)
        Assert.Equal("150", Lines(0).Last())
        Assert.Contains("  FCCName = 'College'", Listing)
    End Sub

End Class
