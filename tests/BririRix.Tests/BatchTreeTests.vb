Imports System.IO
Imports System.Windows.Forms
Imports BririRix.GDeclaration
Imports CrystalDecisions.CrystalReports.Engine

Partial Public Class BatchRunTests

    ''' <summary>
    ''' The batch list's Print of a batch (GMBatch.PrintBatchTree) opens the viewer on the shipped
    ''' batch-tree report, which lists the batch's exports with their table exports, lines and limits.
    ''' </summary>
    <Fact>
    Public Sub TheBatchTreeListsTheExportsTableExportsLinesAndLimits()
        Assert.True(Ready)
        Dim Limit As New BririRix.GLimit
        Limit.CompanyCode = S(Company)
        Limit.Code = S("TRL")
        Limit.Label = S("TRL")
        Assert.True(Limit.AddNew(True))
        DefineLine("LTREE", EExportType.EETContractCustomer, ERefInfoCode.ERI_CC_Code, "", "")
        DefineBatch("TREE", EExportType.EETContractCustomer, "LTREE", "TRL")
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
        BririRix.GGlobal.MBatch.PrintBatchTree("TREE")
        Ticker.Dispose()
        Assert.NotNull(Listing)
        ' Batch, export, its label, grouping, table export, its label, type, working date, offset, line, its label, limit, its label.
        Dim Rows = Listing.Select(Function(l) l.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)).Where(Function(t) t.Length = 13 AndAlso t(0) = "TREE").ToList()
        Assert.Single(Rows)
        Assert.Equal({"TREE", "TREE", "TREE", "0", "TREE", "TREE", CStr(CInt(EExportType.EETContractCustomer)), "0", "0", "LTREE", "LTREE", "TRL", "TRL"}, Rows(0))
    End Sub

End Class
