Imports System.IO

''' <summary>
''' A report set up as the list forms do, then exported to PDF as a mailed report is.
''' </summary>
Public Class ReportDocTests

    <Fact>
    Public Sub FormulasSelectionAndParametersReachTheDocumentAndItsPdf()
        Dim rpt As String = Path.GetTempFileName()
        Dim pdf As String = Path.ChangeExtension(rpt, ".pdf")
        Try
            Dim doc As New GUI.GReportDoc
            doc.ReportFileName = rpt
            doc.ReportTitle = "Customer types"
            doc.Formulas(0) = "FRHNow='Printed on'"
            doc.FFormulas(3) = "FPFCopyRight = 'C'"
            doc.ParameterFields(0) = "PIsOtherConfigSuppliers;False;TRUE"
            doc.SelectionFormula = "{CustomerType.CompanyCode} = 'A'"
            ' Settings for a subreport stay out of the main report.
            doc.SubreportToChange = "Profile"
            doc.Formulas(0) = "FSub='x'"
            doc.SelectionFormula = "{Profile.Code} = 'B'"
            doc.SubreportToChange = ""

            Dim report As CrystalDecisions.CrystalReports.Engine.ReportDocument = doc.MakeDocument()
            Assert.Equal("'Printed on'", report.DataDefinition.FormulaFields("FRHNow").Text)
            Assert.Equal("'C'", report.DataDefinition.FormulaFields("FPFCopyRight").Text)
            Assert.Null(report.DataDefinition.FormulaFields("FSub").Text)
            Assert.Equal("{CustomerType.CompanyCode} = 'A'", report.RecordSelectionFormula)
            Assert.Equal("False", report.ParameterFields("PIsOtherConfigSuppliers").CurrentValues(0).ToString())

            GUI.GGUI.SaveReportToPdf(report, pdf)
            Dim text As String = File.ReadAllText(pdf)
            Assert.StartsWith("%PDF", text)
            Assert.Contains("Customer types", text)
            Assert.Contains("FRHNow = 'Printed on'", text)
        Finally
            File.Delete(rpt)
            File.Delete(pdf)
        End Try
    End Sub

    <Fact>
    Public Sub ResetForgetsTheFormulasOfTheLastRun()
        Dim rpt As String = Path.GetTempFileName()
        Try
            Dim doc As New GUI.GReportDoc
            doc.ReportFileName = rpt
            doc.Formulas(1) = "FHRCode='Code'"
            doc.Reset()
            doc.Formulas(2) = "FHRLabel='Label'"
            Dim report As CrystalDecisions.CrystalReports.Engine.ReportDocument = doc.MakeDocument()
            Assert.Equal(1, report.DataDefinition.FormulaFields.Count)
            Assert.Equal("'Label'", report.DataDefinition.FormulaFields("FHRLabel").Text)
        Finally
            File.Delete(rpt)
        End Try
    End Sub

End Class
