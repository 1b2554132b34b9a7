''' <summary>
''' A list's print as its window sends it to the report viewer: the report reads its rows itself,
''' through the list's connection, from the command of the report file GUIData.ini names.
''' </summary>
Partial Public Class GuiDataTests

    ''' <summary>
    ''' Clicks Print, takes Choice in the print dialog (Show) when the list asks, and gives the
    ''' listing of the report the viewer shows.
    ''' </summary>
    Private Function PrintedText(ByVal Print As Button, Optional ByVal Choice As Integer = 0) As String
        Dim Listing As String = IO.Path.GetTempFileName()
        Dim Catcher As New Timer With {.Interval = 100}
        AddHandler Catcher.Tick, Sub()
                                     Dim Dialog As frmPrintList = Application.OpenForms.OfType(Of frmPrintList)().FirstOrDefault()
                                     If Dialog IsNot Nothing Then Dialog.lstChoices.SelectedIndex = Choice : Dialog.cmdShow.PerformClick() : Return
                                     Dim Viewer As Object = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "frmReportViewer")
                                     If Viewer Is Nothing Then CloseBoxes(Nothing, Nothing) : Return
                                     Catcher.Stop()
                                     CType(Viewer.reportDocument, CrystalDecisions.CrystalReports.Engine.ReportDocument).ExportToDisk(CrystalDecisions.Shared.ExportFormatType.Text, Listing)
                                     Viewer.Close()
                                 End Sub
        Try
            watchdog.Stop()
            Catcher.Start()
            Print.PerformClick()
            Catcher.Dispose()
            watchdog.Start()
            Return IO.File.ReadAllText(Listing) & String.Join(" | ", boxes)
        Finally
            IO.File.Delete(Listing)
        End Try
    End Function

    <Fact>
    Public Sub TheCustomerTypeListPrintHoldsTheRowsOfItsTableThatItsSelectionKeeps()
        Assert.True(Exec("INSERT INTO CustomerType (CompanyCode, Code, Label) VALUES ('1', 'Z', 'Printed last'), ('1', 'B', 'Printed first'), ('9', 'X', 'Another company')"))
        Try
            StartMainWindow()
            Dim List As New frmCustomerTypeList
            List.Show()
            Application.DoEvents()
            Dim Text As String = PrintedText(List.cmdPrint)
            List.Close()
            ' The list's company only, in the order of its code column.
            Assert.Contains("Printed first", Text)
            Assert.DoesNotContain("Another company", Text)
            Assert.True(Text.IndexOf("Printed first") < Text.IndexOf("Printed last"), Text)
        Finally
            Exec("DELETE FROM CustomerType WHERE Code IN ('Z', 'B', 'X') AND CompanyCode IN ('1', '9')")
        End Try
    End Sub

    <Fact>
    Public Sub TheTicketListFilteredByCodePrintsTheLinksOfTheTicketsItKeeps()
        Assert.True(Exec("INSERT INTO PriceGroup (CompanyCode, Code, Label) VALUES ('1', 'PLT', 'Print test')"))
        Assert.True(Exec("INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, Type) VALUES ('1', 'PA1', 1, 1, 'Kept', 1), ('1', 'PA2', 1, 1, 'Linked to kept', 1), ('1', 'PB1', 1, 1, 'Filtered out', 1), ('1', 'PB2', 1, 1, 'Linked to filtered', 1)"))
        Assert.True(Exec("INSERT INTO ParamTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit) VALUES ('1', '1', 'PLT', '1', 'PA1', 1), ('1', '1', 'PLT', '1', 'PB1', 1)"))
        Assert.True(Exec("INSERT INTO PriceGroupLinkTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, MTicket_CompanyCode, MTicket_Code, MTicket_MinUnit, LTicket_CompanyCode, LTicket_Code, LTicket_MinUnit) VALUES ('1', '1', 'PLT', '1', 'PA1', 1, '1', 'PA2', 1), ('1', '1', 'PLT', '1', 'PB1', 1, '1', 'PB2', 1)"))
        Try
            Dim List As frmParamTicketList = ShowTicketList()
            List.mskCode.Text = "PA"
            ' The second report of the print dialog: the linked tickets.
            Dim Text As String = PrintedText(List.cmdPrint, 1)
            ' The list keeps its filter for its next opening: the user clears it.
            List.mskCode.Text = ""
            List.Close()
            Assert.Contains("Linked to kept", Text)
            Assert.DoesNotContain("Linked to filtered", Text)
        Finally
            Exec("DELETE FROM PriceGroupLinkTicket WHERE PriceGroup_Code='PLT'")
            Exec("DELETE FROM ParamTicket WHERE PriceGroup_Code='PLT'")
            Exec("DELETE FROM Ticket WHERE Code IN ('PA1', 'PA2', 'PB1', 'PB2')")
            Exec("DELETE FROM PriceGroup WHERE Code='PLT'")
        End Try
    End Sub

End Class
