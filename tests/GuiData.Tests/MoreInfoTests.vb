''' <summary>
''' The more infos asked at a sale, linked to a ticket and to a payment type in their editors.
''' </summary>
Partial Public Class GuiDataTests

    ''' <summary>
    ''' A ticket's more infos added in its editor (Name with an end date typed, First name without
    ''' one) are stored by OK; the ticket reopened from the ticket list shows both, and its OK
    ''' stores them unchanged.
    ''' </summary>
    <Fact>
    Public Sub ATicketsMoreInfoWithoutAnEndDateReopensAndIsStoredUnchanged()
        StartMainWindow()
        Assert.True(Exec("INSERT INTO ProductType (CompanyCode, Code, Label) VALUES ('1', 'R', 'Ride')"))
        Assert.True(Exec("INSERT INTO CustomerType (CompanyCode, Code, Label) VALUES ('1', 'T', 'Teen')"))
        Assert.True(Exec("INSERT INTO Unit (CompanyCode, Code, Label) VALUES ('1', 'M', 'Morning')"))
        Dim Stored As Func(Of List(Of String)) = Function() ReadRows("SELECT MoreInfo_Code, EndDate FROM PriceGroupTicketMoreInfo WHERE Ticket_CompanyCode='1' AND Ticket_Code='RTM' ORDER BY MIOrder",
                                                                     Function(RS) String.Format("{0} {1:yyyy-MM-dd}", RS.rdoColumns("MoreInfo_Code").Value, RS.rdoColumns("EndDate").Value))
        ' The More information tab, which loads its lists when it is first shown.
        Dim ShowMoreInfo As Action(Of mdiTicket) = Sub(Editor) Editor.SSTab1.SelectedTab = Editor.SSTab1.TabPages.Cast(Of TabPage)().First(Function(p) p.Contains(Editor.ListMoreInfo))
        Try
            NewTicket("R", "T", "M", 1)
            Dim Editor As mdiTicket = GGlobal.mdiMainForm.MDIs.OfType(Of mdiTicket)().Single()
            ShowMoreInfo(Editor)
            For Each Code As String In {"NOM", "PRENO"}
                Editor.lstMoreInfo.SelectedItem = Editor.lstMoreInfo.Items.Cast(Of GBasic.GItem)().First(Function(i) i.Code = Code)
                Editor.cmdAddMoreInfo.PerformClick()
            Next
            TypeInCell(Editor.ListMoreInfo, 8, 0, New Date(2030, 12, 31).ToShortDateString())
            Editor.cmdOk.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Dim Expected As String() = {"NOM 2030-12-31", "PRENO "}
            Assert.Equal(Expected, Stored())

            Dim List As New frmTicketList
            List.Show()
            Application.DoEvents()
            SelectRow(List.TDBGrid1, "RTM")
            List.cmdOpen.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Editor = GGlobal.mdiMainForm.MDIs.OfType(Of mdiTicket)().Single()
            ShowMoreInfo(Editor)
            Assert.Equal({"NOM", "PRENO"}, Enumerable.Range(0, Editor.ListMoreInfo.RowCount).Select(Function(r) Trim(Editor.ListMoreInfo.Columns(0).CellText(r))))
            Assert.Equal("", Editor.ListMoreInfo.Columns(8).CellText(1))
            Editor.cmdOk.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Assert.Equal(Expected, Stored())
            List.Close()
        Finally
            Exec("DELETE FROM PriceGroupTicketMoreInfo WHERE Ticket_CompanyCode='1' AND Ticket_Code='RTM'")
            Exec("DELETE FROM ParamTicket WHERE Ticket_CompanyCode='1' AND Ticket_Code='RTM'")
            Exec("DELETE FROM Ticket WHERE CompanyCode='1' AND Code='RTM'")
            Exec("DELETE FROM ProductType WHERE CompanyCode='1' AND Code='R'")
            Exec("DELETE FROM CustomerType WHERE CompanyCode='1' AND Code='T'")
            Exec("DELETE FROM Unit WHERE CompanyCode='1' AND Code='M'")
        End Try
    End Sub

End Class
