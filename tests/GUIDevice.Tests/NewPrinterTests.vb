' The new-printer dialog, on the device program of GUIDeviceTests' fixture.
Partial Public Class GUIDeviceTests

    <Fact>
    Public Sub TheNewPrinterDialogOffersTheTicketReaderByItsNameAndOpensItsPrinterWindow()
        ' The printer list's New: the dialog lists the printer types of GDevice's catalogue by
        ' their names; the ticket reader chosen there opens a new printer window of type 57.
        Dim box As New frmNewPrinter
        box.Show()
        Application.DoEvents()
        Dim types As ListBox = Nothing
        For Each shown As Control In box.Controls
            If TypeOf shown Is ListBox Then types = CType(shown, ListBox)
        Next
        Assert.True(types.Items.Count > 3)
        types.SelectedIndex = types.Items.IndexOf("TICKETREADER")
        Assert.True(types.SelectedIndex >= 0)
        CType(box.AcceptButton, Button).PerformClick()

        Dim printerBox As mdiPrinter = Assert.IsType(Of mdiPrinter)(GGlobal.FormToShow)
        Assert.Equal(GDevice.GDeclaration.EPrinterType.TICKETREADER, printerBox.PrinterType.Code)
        Assert.True(printerBox.Create)
        printerBox.Dispose()
        box.Dispose()
    End Sub

End Class
