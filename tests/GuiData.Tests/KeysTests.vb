''' <summary>
''' GuiData's new rows under a code that exists, and the group editor's links to tickets.
''' </summary>
Partial Public Class GuiDataTests

    Private Shared Function CountRows(ByVal SQL As String) As Integer
        Dim MDB As New GBasic.GMDB
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim Rows As Integer
        Assert.True(MDB.Init(UpgradeSupport.GDataGDGlobal_definst.GD.DSN) AndAlso MDB.ExecuteQueryWithResult(SQL, RS, Rows))
        RS.Close()
        Return Rows
    End Function

    ''' <summary>
    ''' A customer type made twice under one code in its editor: the second is refused in the
    ''' error window, in words, and the code is stored once, with the first one's label.
    ''' </summary>
    <Fact>
    Public Sub ACustomerTypeAddedTwiceUnderOneCodeIsRefusedAndStoredOnce()
        Try
            StartMainWindow()
            For Each Label As String In {"Test customers", "Other customers"}
                Dim Editor As New mdiCustomerType
                Editor.Create = True
                Editor.Show()
                Application.DoEvents()
                Editor.mskCode.Text = "W"
                Editor.mskLabel.Text = Label
                Editor.cmdOK.PerformClick()
                Application.DoEvents()
            Next
            Assert.True(boxes.Count = 1 AndAlso boxes(0).StartsWith("Error: "), String.Join(" | ", boxes))
            Assert.DoesNotContain("GMGUI", boxes(0))
            Assert.Equal(1, CountRows("SELECT Label FROM CustomerType WHERE CompanyCode='1' AND Code='W' AND Label='Test customers'"))
            Assert.Equal(1, CountRows("SELECT Label FROM CustomerType WHERE CompanyCode='1' AND Code='W'"))
        Finally
            Exec("DELETE FROM CustomerType WHERE CompanyCode='1' AND Code='W'")
        End Try
    End Sub

    ''' <summary>
    ''' A group made by Groups > New opens in the group editor, where a ticket added from the
    ''' tickets out of the group and saved is linked to the group.
    ''' </summary>
    <Fact>
    Public Sub ATicketAddedToAGroupInTheGroupEditorIsLinked()
        Assert.True(Exec("INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label) VALUES ('1', 'TGL', 1, 1, 'Grouped pass')"))
        Assert.True(Exec("INSERT INTO ParamTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, Tax_CompanyCode, TaxCode) VALUES ('1', '1', 'GESKI', '1', 'TGL', 1, '1', 'EXO')"))
        Try
            StartMainWindow()
            Dim NewGroup As New frmNewGroup
            NewGroup.Show()
            Application.DoEvents()
            NewGroup.mskCode.Text = "TG1"
            NewGroup.mskLabel.Text = "Test group"
            NewGroup.GComboType.BoundText = "STAT"
            NewGroup.cmdOK.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Dim Editor As mdiGroup = GGlobal.mdiMainForm.MDIs.OfType(Of mdiGroup)().Single()
            Dim Item As Integer = Enumerable.Range(0, Editor.lstOut.Items.Count).Single(Function(i) CType(Editor.lstOut.Items(i), GBasic.GItem).Label.Contains("Grouped pass"))
            Editor.lstOut.SetSelected(Item, True)
            Application.DoEvents()
            Editor.cmdAdd.PerformClick()
            Application.DoEvents()
            Editor.cmdOk.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Assert.Equal(1, CountRows("SELECT * FROM GroupTicket WHERE CompanyCode='1' AND Group_CompanyCode='1' AND Group_Type='STAT' AND Group_Code='TG1' AND Ticket_CompanyCode='1' AND Ticket_Code='TGL' AND Ticket_MinUnit=1"))
        Finally
            Exec("DELETE FROM GroupTicket WHERE Group_Code='TG1'")
            Exec("DELETE FROM TGroup WHERE CompanyCode='1' AND Code='TG1'")
            Exec("DELETE FROM ParamTicket WHERE Ticket_CompanyCode='1' AND Ticket_Code='TGL'")
            Exec("DELETE FROM Ticket WHERE CompanyCode='1' AND Code='TGL'")
        End Try
    End Sub

End Class
