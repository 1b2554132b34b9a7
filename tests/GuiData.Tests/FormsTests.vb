''' <summary>
''' The back office's lists and editors on good input, each through the window a user opens: a list
''' at its first opening, a customer type without ages, a new print layout, an automat cash desk,
''' a bank account with its bank details, a pay-later non-linear contract, the site-profile editor,
''' the support editor's one-line label, an info list copied with its items, a desk's partial
''' accounting master.
''' </summary>
Partial Public Class GuiDataTests

    ''' <summary>
    ''' Gives company 1 the shipped services of Codes that a new company lacks (before the login that
    ''' reads its rights), runs Test and takes back those it gave.
    ''' </summary>
    Private Shared Sub WithRights(ByVal Test As Action, ByVal ParamArray Codes() As String)
        Dim Granted As New List(Of String)
        For Each Right As String In Codes
            If CountRows("SELECT Service_Code FROM CompanyService WHERE Company_Code='1' AND Service_Code='" & Right & "'") = 0 Then
                Assert.True(Exec("INSERT INTO CompanyService (Company_Code, Service_Code) VALUES ('1', ?)", Right))
                Granted.Add(Right)
            End If
        Next
        Try
            StartMainWindow()
            Test()
        Finally
            For Each Right As String In Granted
                Exec("DELETE FROM CompanyService WHERE Company_Code='1' AND Service_Code=?", Right)
            Next
        End Try
    End Sub

    ''' <summary>Ticketing, Tickets: the ticket parameter list, shown in the main window.</summary>
    Private Function ShowTicketList() As frmParamTicketList
        StartMainWindow()
        Dim List As New frmParamTicketList
        List.Show()
        Application.DoEvents()
        Return List
    End Function

    Private Shared Function Exec(ByVal SQL As String, ByVal ParamArray Values() As Object) As Boolean
        Dim MDB As New GBasic.GMDB
        Return MDB.Init(UpgradeSupport.GDataGDGlobal_definst.GD.DSN) AndAlso MDB.ExecuteQuery(SQL, Values)
    End Function

    <Fact>
    Public Sub TheTicketParameterListOpensOnItsFirstRowAtItsFirstOpening()
        Assert.True(Exec("INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label) VALUES ('1', 'TK', 1, 1, 'Day pass')"))
        Assert.True(Exec("INSERT INTO ParamTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit) VALUES ('1', '1', 'PG', '1', 'TK', 1)"))
        Try
            Dim List As frmParamTicketList = ShowTicketList()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Assert.Equal("TK", Trim(List.TDBGrid1.Columns(2).Text))
            List.Close()
        Finally
            Exec("DELETE FROM ParamTicket WHERE Ticket_Code='TK'")
            Exec("DELETE FROM Ticket WHERE Code='TK'")
        End Try
    End Sub

    <Fact>
    Public Sub ACustomerTypeWithAgesIsSavedAndOneWithoutIsTooThroughItsEditor()
        WithRights(Sub()
                       Try
                           For Each Ages As String() In {New String() {"6", "12"}, New String() {"", ""}}
                               Dim Editor As New mdiCustomerType
                               Editor.Create = True
                               Editor.Show()
                               Application.DoEvents()
                               Editor.mskCode.Text = If(Ages(0) = "", "N", "K")
                               Editor.mskLabel.Text = "Kids"
                               Editor.GmskAgeMin.Text = Ages(0)
                               Editor.gmskAgeMax.Text = Ages(1)
                               Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
                               Assert.True(Editor.cmdOK.Enabled)
                               Editor.cmdOK.PerformClick()
                               Application.DoEvents()
                           Next
                           Dim Rows As GBasic.GMDBResultSet = Nothing
                           Dim Count As Integer
                           Dim MDB As New GBasic.GMDB
                           Assert.True(MDB.Init(UpgradeSupport.GDataGDGlobal_definst.GD.DSN))
                           Assert.True(MDB.ExecuteQueryWithResult("SELECT Code, AgeMax FROM CustomerType WHERE CompanyCode='1' AND Code IN ('K', 'N') ORDER BY Code", Rows, Count))
                           Assert.Equal(2, Count)
                           Assert.Equal(12, CInt(Rows.rdoColumns("AgeMax").Value))
                           Rows.Close()
                       Finally
                           Exec("DELETE FROM CustomerType WHERE CompanyCode='1' AND Code IN ('K', 'N')")
                       End Try
                   End Sub)
    End Sub

    <Fact>
    Public Sub NewInThePrintLayoutListSavesTheLayoutAndOpensItsEditor()
        Try
            StartMainWindow()
            Dim List As New frmPrintingFormatList
            List.Show()
            Application.DoEvents()
            List.cmdNew.PerformClick()
            Application.DoEvents()
            ' The list closes and hands its dialog on to ShowFormList.
            Dim Dialog As frmNewPrintingFormat = Assert.IsType(Of frmNewPrintingFormat)(GGlobal.FormToShow)
            Dialog.Show()
            Application.DoEvents()
            Dialog.mskCode.Text = "L1"
            Dialog.mskLabel.Text = "Test layout"
            Dialog.cmdOK.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Dim Format As New GData.GPrintingFormat
            Assert.True(UpgradeSupport.GDataGDGlobal_definst.GD.FindPrintingFormat(New GBasic.GBString("1"), New GBasic.GBString("L1"), Format))
            Assert.Equal("Test layout", Format.Label.Value)
            Assert.Equal("Test layout", GGlobal.mdiMainForm.MDIs.OfType(Of mdiPrintingFormat)().Single().mskLabel.Text)
        Finally
            Exec("DELETE FROM PrintingFormat WHERE CompanyCode='1' AND Code='L1'")
        End Try
    End Sub

    <Fact>
    Public Sub ANewCashDeskMarkedAsAnAutomatIsSavedWithoutHoursTyped()
        Try
            StartMainWindow()
            Dim Editor As New mdiCashDesk
            Editor.Create = True
            Editor.Show()
            Application.DoEvents()
            Editor.mskCode.Text = "92"
            Editor.mskLabel.Text = "Test automat"
            Editor.mskLockKey.Text = "LK92"
            Editor.GComboCDType.BoundText = "1-AUX"
            Editor.chkIsAutomat.Checked = True
            Editor.cmdOK.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Dim CashDesk As New GData.GCashDesk
            Assert.True(UpgradeSupport.GDataGDGlobal_definst.GD.FindCashDesk(New GBasic.GBString("1"), New GBasic.GBString("92"), CashDesk))
            Assert.NotEqual(0, CInt(CashDesk.AutomatType.Value))
        Finally
            Exec("DELETE FROM CashDesk WHERE CompanyCode='1' AND Code='92'")
        End Try
    End Sub

    <Fact>
    Public Sub ANewBankAccountKeepsTheBankDetailsTypedInItsEditor()
        WithRights(Sub()
                       Try
                           Dim Editor As New mdiAccount
                           Editor.Create = True
                           Editor.Show()
                           Application.DoEvents()
                           Editor.mskCode.Text = "B1"
                           Editor.txtLabel.Text = "Main account"
                           Editor.Controls.Find("_GMaskK_1", True)(0).Text = "CH93"
                           Editor.mskBankName.Text = "Alpine Bank"
                           Editor.mskBankBIC.Text = "ALPBCH22"
                           Editor.mskBankTown.Text = "Sion"
                           Editor.cmdOK.PerformClick()
                           Application.DoEvents()
                           Dim Account As New GData.GAccount
                           Assert.True(UpgradeSupport.GDataGDGlobal_definst.GD.FindAccount(New GBasic.GBString("1"), New GBasic.GBString("B1"), Account), String.Join(" | ", boxes))
                           Assert.Equal("Alpine Bank", Account.BankName.Value)
                           Assert.Equal("ALPBCH22", Account.BankBIC.Value)
                           Assert.Equal("Sion", Account.BankTown.Value)
                       Finally
                           Exec("DELETE FROM Account WHERE CompanyCode='1' AND Code='B1'")
                       End Try
                   End Sub)
    End Sub

    <Fact>
    Public Sub APayLaterNonLinearContractIsCreatedFromItsListWithATicket()
        Assert.True(Exec("INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, Type) VALUES ('1', 'PT', 1, 1, 'Pay later day', 1)"))
        Assert.True(Exec("INSERT INTO ParamTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, PermissionType, PermissionNumberOfUnits) VALUES ('1', '1', 'GESKI', '1', 'PT', 1, 4, 5)"))
        WithRights(Sub()
                       Try
                           Dim List As New frmPaylaterNoLinearContractList
                           List.Show()
                           Application.DoEvents()
                           List.cmdNew.PerformClick()
                           Application.DoEvents()
                           Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
                           Dim Editor As mdiPaylaterNoLinearContract = GGlobal.mdiMainForm.MDIs.OfType(Of mdiPaylaterNoLinearContract)().Single()
                           Editor.mskCode.Text = "PL1"
                           Editor.mskLabel.Text = "Pay later test"
                           ' The ticket offered is chosen (as a click on its row does) and moved to the contract.
                           CObj(Editor.Controls.Find("GridToSelect", True)(0)).MainView.SelectRow(0)
                           Editor.cmdAdd.PerformClick()
                           Editor.cmdOk.PerformClick()
                           Application.DoEvents()
                           Dim Rows As GBasic.GMDBResultSet = Nothing
                           Dim Count As Integer
                           Dim MDB As New GBasic.GMDB
                           Assert.True(MDB.Init(UpgradeSupport.GDataGDGlobal_definst.GD.DSN))
                           Assert.True(MDB.ExecuteQueryWithResult("SELECT Ticket_Code FROM PaylaterNoLinearTicket WHERE Contract_CompanyCode='1' AND Contract_Code='PL1'", Rows, Count))
                           Assert.Equal(1, Count)
                           Assert.Equal("PT", CStr(Rows.rdoColumns("Ticket_Code").Value))
                           Rows.Close()
                       Finally
                           Exec("DELETE FROM PaylaterNoLinearTicket WHERE Contract_Code='PL1'")
                           Exec("DELETE FROM PaylaterNoLinear WHERE Code='PL1'")
                           Exec("DELETE FROM ParamTicket WHERE Ticket_Code='PT'")
                           Exec("DELETE FROM Ticket WHERE Code='PT'")
                       End Try
                   End Sub, "SGDPaylaterNoLinearUpd")
    End Sub

    <Fact>
    Public Sub TheSupportEditorOpenedFromItsListDrawsItsOneLineCodeLabel()
        StartMainWindow()
        Dim List As New frmSupportList
        List.Show()
        Application.DoEvents()
        List.cmdNew.PerformClick()
        Application.DoEvents()
        Dim Label As Label = GGlobal.mdiMainForm.MDIs.OfType(Of mdiSupport)().Single().lblCode
        Assert.Equal(16, Label.Height)
        Using Picture As New Drawing.Bitmap(Label.Width, Label.Height)
            Label.DrawToBitmap(Picture, New Drawing.Rectangle(0, 0, Label.Width, Label.Height))
            Dim Ink As Integer = 0
            For x As Integer = 0 To Picture.Width - 1
                For y As Integer = 0 To Picture.Height - 1
                    If Picture.GetPixel(x, y).ToArgb() <> Label.BackColor.ToArgb() Then Ink += 1
                Next
            Next
            Assert.True(Ink > 20, Label.Text & ": " & Ink & " pixels of text")
        End Using
    End Sub

    <Fact>
    Public Sub TheSiteProfileEditorOpenedFromItsListClosesWithoutAnError()
        WithRights(Sub()
                       Dim List As New frmSiteProfileList
                       List.Show()
                       Application.DoEvents()
                       List.cmdNew.PerformClick()
                       Application.DoEvents()
                       Dim Editor As mdiSiteProfile = GGlobal.mdiMainForm.MDIs.OfType(Of mdiSiteProfile)().Single()
                       Editor.cmdCancel.PerformClick()
                       For i As Integer = 1 To 10
                           Application.DoEvents()
                           Threading.Thread.Sleep(50)
                       Next
                       Assert.True(Editor.IsDisposed)
                       Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
                   End Sub)
    End Sub

    <Fact>
    Public Sub AListCopiedFromTheInfoListListHoldsTheItemsOfItsSource()
        Assert.True(Exec("INSERT INTO InfoList (CompanyCode, Code, Label) VALUES ('1', 'TCS', 'Colours')"))
        Assert.True(Exec("INSERT INTO InfoListItem (InfoList_Code, CompanyCode, Code, Label) VALUES ('TCS', '1', 'R', 'Red'), ('TCS', '1', 'B', 'Blue')"))
        Try
            StartMainWindow()
            ' The list's Copy on the row TCS.
            Dim Dialog As New frmNewInfoList
            Dialog.Copy = True
            Dialog.InfoListCode.Value = "TCS"
            Dialog.InfoListCompanyCode.Value = "1"
            Dialog.Show()
            Application.DoEvents()
            Dialog.mskCode.Text = "TCC"
            Dialog.mskLabel.Text = "Colours copy"
            Dialog.cmdOK.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Assert.Equal(1, CountRows("SELECT Code FROM InfoListItem WHERE CompanyCode='1' AND InfoList_Code='TCC' AND Code='R' AND Label='Red'"))
            Assert.Equal(2, CountRows("SELECT Code FROM InfoListItem WHERE CompanyCode='1' AND InfoList_Code='TCC'"))
        Finally
            Exec("DELETE FROM InfoListItem WHERE CompanyCode='1' AND InfoList_Code IN ('TCS', 'TCC')")
            Exec("DELETE FROM InfoList WHERE CompanyCode='1' AND Code IN ('TCS', 'TCC')")
        End Try
    End Sub

    <Fact>
    Public Sub ADeskSavedWithAPartialAccountingMasterIsLinkedToItForPartialAccountingOnly()
        Try
            StartMainWindow()
            For Each Code As String In {"95", "96"}
                Dim Editor As New mdiCashDesk
                Editor.Create = True
                Editor.Show()
                Application.DoEvents()
                Editor.mskCode.Text = Code
                Editor.mskLabel.Text = "Test desk " & Code
                Editor.mskLockKey.Text = "LK" & Code
                Editor.GComboCDType.BoundText = "1-AUX"
                ' The second desk sends its partial accounting and invoicing to the first.
                If Code = "96" Then Editor.GComboPartAccInv.BoundText = "95"
                Editor.cmdOK.PerformClick()
                Application.DoEvents()
            Next
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Assert.Equal(1, CountRows("SELECT Code FROM Transmission WHERE CompanyCode='1' AND Code='96' AND Master_Code='95' AND TFunction=" & CInt(GData.GDeclaration.ETransmissionDirection.ETDInternalUpload)))
            Assert.Equal(1, CountRows("SELECT Code FROM Transmission WHERE CompanyCode='1' AND Code='96'"))
        Finally
            Exec("DELETE FROM Transmission WHERE CompanyCode='1' AND Code IN ('95', '96')")
            Exec("DELETE FROM CashDesk WHERE CompanyCode='1' AND Code IN ('95', '96')")
        End Try
    End Sub
End Class
