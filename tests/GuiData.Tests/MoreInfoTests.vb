''' <summary>
''' The more infos asked at a sale, linked to a ticket and to a payment type in their editors.
''' </summary>
Partial Public Class GuiDataTests

    ''' <summary>
    ''' A ticket's more infos added in its editor (Name with an end date typed, First name without
    ''' one, its Store check box clicked off and its Obligatory one on) are stored by OK; the ticket
    ''' reopened from the ticket list shows both as ticked and no cell editor, and its OK stores them
    ''' unchanged. Reopened again, Name's Obligatory box is ticked at once by a click on it, or by Space
    ''' with the box focused, and OK stores it.
    ''' </summary>
    <Theory, InlineData(False), InlineData(True)>
    Public Sub ATicketsMoreInfosTickedAndWithoutAnEndDateReopenAndAreStoredUnchangedOrTicked(ByVal BySpace As Boolean)
        StartMainWindow()
        Assert.True(Exec("INSERT INTO ProductType (CompanyCode, Code, Label) VALUES ('1', 'R', 'Ride')"))
        Assert.True(Exec("INSERT INTO CustomerType (CompanyCode, Code, Label) VALUES ('1', 'T', 'Teen')"))
        Assert.True(Exec("INSERT INTO Unit (CompanyCode, Code, Label) VALUES ('1', 'M', 'Morning')"))
        Dim Stored As Func(Of List(Of String)) = Function() ReadRows("SELECT MoreInfo_Code, Store, Obligatory, EndDate FROM PriceGroupTicketMoreInfo WHERE Ticket_CompanyCode='1' AND Ticket_Code='RTM' ORDER BY MIOrder",
                                                                     Function(RS) String.Format("{0} {1} {2} {3:yyyy-MM-dd}", RS.rdoColumns("MoreInfo_Code").Value, RS.rdoColumns("Store").Value, RS.rdoColumns("Obligatory").Value, RS.rdoColumns("EndDate").Value))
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
            ClickContent(Editor.ListMoreInfo, 4, 1)
            ClickContent(Editor.ListMoreInfo, 5, 1)
            Editor.cmdOk.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Dim Expected As String() = {"NOM 1 0 2030-12-31", "PRENO 0 1 "}
            Assert.Equal(Expected, Stored())

            ' The ticket opened from the ticket list, which closes.
            Dim Reopen As Func(Of mdiTicket) = Function()
                                                   Dim List As New frmTicketList
                                                   List.Show()
                                                   Application.DoEvents()
                                                   SelectRow(List.TDBGrid1, "RTM")
                                                   List.cmdOpen.PerformClick()
                                                   Application.DoEvents()
                                                   Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
                                                   Dim Opened As mdiTicket = GGlobal.mdiMainForm.MDIs.OfType(Of mdiTicket)().Single()
                                                   ShowMoreInfo(Opened)
                                                   Assert.Null(Opened.ListMoreInfo.EditingControl)
                                                   Return Opened
                                               End Function
            Editor = Reopen()
            Assert.Equal({"NOM", "PRENO"}, Enumerable.Range(0, Editor.ListMoreInfo.RowCount).Select(Function(r) Trim(Editor.ListMoreInfo.Columns(0).CellText(r))))
            Assert.Equal("", Editor.ListMoreInfo.Columns(8).CellText(1))
            Assert.Equal({True, False, False, True}, {4, 5}.SelectMany(Function(c) {0, 1}.Select(Function(r) CBool(Editor.ListMoreInfo(c, r).FormattedValue))))
            Editor.cmdOk.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Assert.Equal(Expected, Stored())

            Editor = Reopen()
            Dim Grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = Editor.ListMoreInfo
            Dim Updates As Integer
            AddHandler Grid.AfterColUpdate, Sub() Updates += 1
            If BySpace Then
                Grid.CurrentCell = Grid(5, 0)
                Grid.Focus()
                PressSpace(Grid)
            Else
                ClickContent(Grid, 5, 0)
            End If
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Assert.True(CBool(Grid(5, 0).Value))
            Assert.Equal(1, Updates)
            Editor.cmdOk.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Assert.Equal({"NOM 1 1 2030-12-31", "PRENO 0 1 "}, Stored())
        Finally
            Exec("DELETE FROM PriceGroupTicketMoreInfo WHERE Ticket_CompanyCode='1' AND Ticket_Code='RTM'")
            Exec("DELETE FROM ParamTicket WHERE Ticket_CompanyCode='1' AND Ticket_Code='RTM'")
            Exec("DELETE FROM Ticket WHERE CompanyCode='1' AND Code='RTM'")
            Exec("DELETE FROM ProductType WHERE CompanyCode='1' AND Code='R'")
            Exec("DELETE FROM CustomerType WHERE CompanyCode='1' AND Code='T'")
            Exec("DELETE FROM Unit WHERE CompanyCode='1' AND Code='M'")
        End Try
    End Sub

    ''' <summary>
    ''' Payment, Payment types: Name added to the shipped Cheque's more infos in its editor, its
    ''' Mandatory check box clicked, is stored obligatory by OK, and the payment type reopened from
    ''' its list shows it ticked.
    ''' </summary>
    <Fact>
    Public Sub APaymentTypesMoreInfoTickedMandatoryIsStoredAndReopensTicked()
        StartMainWindow()
        ' Cheque, opened from the payment type list (the code is its third column).
        Dim OpenCheque As Func(Of mdiPaymentType) = Function()
                                                        Dim List As New frmPaymentTypeList
                                                        List.Show()
                                                        Application.DoEvents()
                                                        List.TDBGrid1.Bookmark = Enumerable.Range(0, List.TDBGrid1.RowCount).First(Function(r) Trim(List.TDBGrid1.Columns(2).CellText(r)) = "CHQ")
                                                        List.cmdOpen.PerformClick()
                                                        Application.DoEvents()
                                                        Dim Editor As mdiPaymentType = GGlobal.mdiMainForm.MDIs.OfType(Of mdiPaymentType)().Single()
                                                        Editor.SSTab1.SelectedTab = Editor.SSTab1.TabPages.Cast(Of TabPage)().First(Function(p) p.Contains(Editor.ListMoreInfo))
                                                        Application.DoEvents()
                                                        Return Editor
                                                    End Function
        Try
            Dim Editor As mdiPaymentType = OpenCheque()
            Editor.lstMoreInfo.SelectedItem = Editor.lstMoreInfo.Items.Cast(Of GBasic.GItem)().First(Function(i) i.Code = "NOM")
            Editor.cmdAddMoreInfo.PerformClick()
            Application.DoEvents()
            ClickContent(Editor.ListMoreInfo, 2, 0)
            Editor.cmdOK.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Assert.Equal({"NOM 1"}, ReadRows("SELECT MoreInfo_Code, Obligatory FROM PaymentTypeMoreInfo WHERE PaymentType_CompanyCode='1' AND PaymentType_Code='CHQ'",
                                             Function(RS) RS.rdoColumns("MoreInfo_Code").Value & " " & RS.rdoColumns("Obligatory").Value))

            Editor = OpenCheque()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Assert.True(CBool(Editor.ListMoreInfo(2, 0).FormattedValue))
            Editor.Close()
        Finally
            Exec("DELETE FROM PaymentTypeMoreInfo WHERE PaymentType_CompanyCode='1' AND PaymentType_Code='CHQ' AND MoreInfo_Code='NOM'")
        End Try
    End Sub

    ''' <summary>Space pressed on the control that has the focus, as the keyboard sends it: key down, its
    ''' character and key up, each through the message loop's preprocessing.</summary>
    Private Shared Sub PressSpace(ByVal Focused As Control)
        Assert.True(Focused.Focused)
        Dim Dispatch As Reflection.MethodInfo = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        For Each Msg As Integer In {&H100, &H102, &H101}
            Dim m As Message = Message.Create(Focused.Handle, Msg, New IntPtr(Keys.Space), IntPtr.Zero)
            If Focused.PreProcessControlMessage(m) <> PreProcessControlState.MessageProcessed Then Dispatch.Invoke(Focused, New Object() {m})
        Next
        Application.DoEvents()
    End Sub

End Class
