''' <summary>
''' GuiData's editors that read a formatted number or a country, the user list's filter and the
''' ticket list's print, as their windows run them.
''' </summary>
Partial Public Class GuiDataTests

    ''' <summary>
    ''' A new user gets, in the editor that frmNewUser opens, a start cash shown in the main
    ''' currency's format and a password: both are saved.
    ''' </summary>
    <Fact>
    Public Sub AUserIsSavedThroughItsEditorWithItsStartCashAndPassword()
        Dim GD As GData.GGData = UpgradeSupport.GDataGDGlobal_definst.GD
        Try
            StartMainWindow()
            Dim NewUser As New frmNewUser
            NewUser.Show()
            Application.DoEvents()
            NewUser.mskCode.Text = "TU1"
            NewUser.mskLabel.Text = "Test user"
            NewUser.gComboProfile.BoundText = "AA"
            NewUser.cmdOK.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Dim Editor As mdiUser = GGlobal.mdiMainForm.MDIs.OfType(Of mdiUser)().Single()
            Editor.mskPassword.Text = "pw1"
            Editor.mskStartCash.Text = "12.5"
            ' Leaving the field shows the amount in the currency's format.
            Editor.mskPassword.Focus()
            Application.DoEvents()
            Assert.True(Editor.cmdOk.Enabled, String.Join(" | ", boxes))
            Editor.cmdOk.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Dim Cashier As New GData.GCashier
            Assert.True(GD.FindCashier(New GBasic.GBString("1"), New GBasic.GBString("TU1"), Cashier))
            Assert.Equal("pw1", Trim(Cashier.Password.Value))
            Assert.Equal(12.5, Cashier.StartCash.Value)
        Finally
            Exec("DELETE FROM Cashier WHERE CompanyCode='1' AND Code='TU1'")
        End Try
    End Sub

    ''' <summary>
    ''' A user's editor shows the start cash in the main currency's format; leaving that field and
    ''' saving keeps the amount.
    ''' </summary>
    <Fact>
    Public Sub AUserSavedAgainKeepsTheStartCashItsEditorShows()
        Dim GD As GData.GGData = UpgradeSupport.GDataGDGlobal_definst.GD
        Assert.True(Exec("INSERT INTO Cashier (CompanyCode, Code, Name, Password, Profile_CompanyCode, Profile_Code, StartCash, Valid) VALUES ('1', 'TU4', 'Cash user', 'pw4', '1', 'AA', 1234.5, 1)"))
        Try
            StartMainWindow()
            Dim Cashier As New GData.GCashier
            Assert.True(GD.FindCashier(New GBasic.GBString("1"), New GBasic.GBString("TU4"), Cashier))
            ' The user's window, as the user list opens it.
            Dim Editor As New mdiUser
            Editor.Cashiers.Add(Cashier, "TU4", Nothing, Nothing)
            Editor.Show()
            Application.DoEvents()
            Editor.mskStartCash.Focus()
            Editor.mskLabel.Focus()
            Editor.mskLabel.Text = "Cash user 2"
            Application.DoEvents()
            Editor.cmdOk.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Cashier = New GData.GCashier
            Assert.True(GD.FindCashier(New GBasic.GBString("1"), New GBasic.GBString("TU4"), Cashier))
            Assert.Equal("Cash user 2", Cashier.Name.Value)
            Assert.Equal(1234.5, Cashier.StartCash.Value)
        Finally
            Exec("DELETE FROM Cashier WHERE CompanyCode='1' AND Code='TU4'")
        End Try
    End Sub

    ''' <summary>
    ''' A bank account of a Belgian IBAN shows and stores Belgium, the name its country has in the
    ''' catalogue's list of countries.
    ''' </summary>
    <Fact>
    Public Sub ABankAccountShowsAndStoresTheCountryOfItsIban()
        Dim GD As GData.GGData = UpgradeSupport.GDataGDGlobal_definst.GD
        Try
            StartMainWindow()
            Dim Editor As New mdiAccount
            Editor.Create = True
            Editor.Show()
            Application.DoEvents()
            Editor.mskCode.Text = "TB1"
            Editor.txtLabel.Text = "Belgian account"
            Editor.ComboLand.SelectedIndex = New GData.GAccount().GetBelgiqueCountryCode()
            Application.DoEvents()
            Assert.Equal("Belgium", Editor.ComboLand.Text)
            Dim Blocks As String() = {"BE68", "5390", "0754", "7034"}
            For i As Integer = 0 To 3
                CType(Editor.Controls.Find("_GMaskK_" & (i + 1), True)(0), GXMask.GMask).Text = Blocks(i)
            Next
            Application.DoEvents()
            Assert.True(Editor.cmdOK.Enabled, String.Join(" | ", boxes))
            Editor.cmdOK.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Dim Account As New GData.GAccount
            Assert.True(GD.FindAccount(New GBasic.GBString("1"), New GBasic.GBString("TB1"), Account))
            Assert.Equal("BE68539007547034", Account.Num.Value)
            Assert.Equal(Account.GetBelgiqueCountryCode(), Account.Country_Renamed)
            Assert.Equal("Belgium", Account.BankCountry.Value)
            Assert.Equal("Belgium", Account.GetCountryLabel(Account.Country_Renamed))
        Finally
            Exec("DELETE FROM Account WHERE CompanyCode='1' AND Code='TB1'")
        End Try
    End Sub

    ''' <summary>
    ''' A profile made in its window, with the company's services as its rights, is deleted from
    ''' the profile list: the profile and its rights are gone.
    ''' </summary>
    <Fact>
    Public Sub AProfileDeletedFromTheProfileListIsGoneWithItsRights()
        ' GSafe's tables are in GData's database (the DSN GSafe reaches it).
        Const Profile As String = "SELECT Code FROM Profile WHERE CompanyCode='1' AND Code='TPD'"
        Const Rights As String = "SELECT Service_Code FROM ProfileService WHERE Profile_CompanyCode='1' AND Profile_Code='TPD'"
        Try
            StartMainWindow()
            Dim NewProfile As New frmNewProfile
            NewProfile.Show()
            Application.DoEvents()
            NewProfile.mskCode.Text = "TPD"
            NewProfile.mskLabel.Text = "Deleted profile"
            NewProfile.cmdOK.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Assert.Equal(1, CountRows(Profile))
            Assert.NotEqual(0, CountRows(Rights))

            Dim List As New frmProfileList
            List.Show()
            Application.DoEvents()
            SelectRow(List.TDBGrid1, "TPD")
            List.cmdDelete.PerformClick()
            Application.DoEvents()
            List.Close()
            Assert.Equal(0, CountRows(Profile))
            Assert.Equal(0, CountRows(Rights))
        Finally
            Exec("DELETE FROM ProfileService WHERE Profile_CompanyCode='1' AND Profile_Code='TPD'")
            Exec("DELETE FROM Profile WHERE CompanyCode='1' AND Code='TPD'")
        End Try
    End Sub

    ''' <summary>
    ''' The user list filtered by a user chosen in its combo lists that user, and its print holds
    ''' that user alone.
    ''' </summary>
    <Fact>
    Public Sub TheUserListFilteredByAUserListsAndPrintsThatUser()
        Assert.True(Exec("INSERT INTO Cashier (CompanyCode, Code, Name, Profile_CompanyCode, Profile_Code, Valid) VALUES ('1', 'TU2', 'Listed user', '1', 'AA', 1), ('1', 'TU3', 'Other user', '1', 'AA', 1)"))
        Try
            StartMainWindow()
            Dim List As New frmUserList
            List.Show()
            Application.DoEvents()
            List.GCombo.BoundText = "TU2"
            List.CommandList.PerformClick()
            Application.DoEvents()
            Dim Grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = CType(List.Controls.Find("TDBGrid1", True)(0), C1.Win.C1TrueDBGrid.C1TrueDBGrid)
            Assert.Equal(1, Grid.RowCount)
            Assert.Equal("TU2", Trim(Grid.Columns(0).CellText(0)))
            Assert.True(List.cmdPrint.Enabled)
            Dim Text As String = PrintedText(List.cmdPrint)
            ' The list keeps its filter for its next opening: the user clears it.
            List.GCombo.BoundText = ""
            List.Close()
            Assert.Contains("Listed user", Text)
            Assert.DoesNotContain("Other user", Text)
        Finally
            Exec("DELETE FROM Cashier WHERE CompanyCode='1' AND Code IN ('TU2', 'TU3')")
        End Try
    End Sub

    ''' <summary>
    ''' The ticket list's print holds the tickets the list keeps: a ticket valid until a date and
    ''' one valid until an end-validity reference, shown by its label.
    ''' </summary>
    <Fact>
    Public Sub TheTicketListPrintHoldsItsTicketsWithTheLabelOfTheirEndValidityReference()
        Dim Config As GData.GConfig = UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig
        Dim EndValidityList As String = Config.EndValidityList_Code.Value
        Assert.True(Exec("INSERT INTO PriceGroup (CompanyCode, Code, Label) VALUES ('1', 'PLV', 'Validity test')"))
        Assert.True(Exec("INSERT INTO InfoListItem (InfoList_Code, CompanyCode, Code, Label) VALUES ('TEV', '1', 'EOS', '30/04/2027')"))
        Assert.True(Exec("INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, Type) VALUES ('1', 'PV1', 1, 1, 'Until a date', 1), ('1', 'PV2', 1, 1, 'Until the reference', 1), ('1', 'QV3', 1, 1, 'Filtered out', 1)"))
        Assert.True(Exec("INSERT INTO ParamTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, ValidityDateType, ValidityDate, EndValidityReference_CompanyCode, EndValidityReference_Code) VALUES ('1', '1', 'PLV', '1', 'PV1', 1, ?, '2027-03-31', NULL, NULL), ('1', '1', 'PLV', '1', 'PV2', 1, ?, NULL, '1', 'EOS'), ('1', '1', 'PLV', '1', 'QV3', 1, ?, '2027-03-31', NULL, NULL)",
                         CInt(GData.GDeclaration.EValidityDateMode.EVDMFixedDate), CInt(GData.GDeclaration.EValidityDateMode.EVDMReferenceList), CInt(GData.GDeclaration.EValidityDateMode.EVDMFixedDate)))
        Try
            StartMainWindow()
            ' The end-validity list of the company's configuration.
            Config.EndValidityList_Code.Value = "TEV"
            Dim List As New frmParamTicketList
            List.Show()
            Application.DoEvents()
            List.mskCode.Text = "PV"
            ' The first report of the print dialog: the ticket list.
            Dim Text As String = PrintedText(List.cmdPrint, 0)
            List.mskCode.Text = ""
            List.Close()
            Assert.Contains("Until a date", Text)
            Assert.Contains("Until the reference", Text)
            Assert.Contains("30/04/2027", Text)
            Assert.DoesNotContain("Filtered out", Text)
        Finally
            Config.EndValidityList_Code.Value = EndValidityList
            Exec("DELETE FROM ParamTicket WHERE PriceGroup_Code='PLV'")
            Exec("DELETE FROM Ticket WHERE CompanyCode='1' AND Code IN ('PV1', 'PV2', 'QV3')")
            Exec("DELETE FROM InfoListItem WHERE InfoList_Code='TEV'")
            Exec("DELETE FROM PriceGroup WHERE CompanyCode='1' AND Code='PLV'")
        End Try
    End Sub

    ''' <summary>
    ''' The Ticketing menu's Prices opens the price editor: a price typed there for a ticket in the
    ''' shipped standard price group's period is saved.
    ''' </summary>
    <Fact>
    Public Sub APriceTypedInThePriceEditorOfTheTicketingMenuIsSaved()
        Assert.True(Exec("INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label) VALUES ('1', 'TPE', 1, 1, 'Priced pass')"))
        Try
            StartMainWindow()
            ' The editor is modal: it is filled here, not answered by the box watchdog; a box it
            ' shows is kept and closed, then the editor.
            watchdog.Stop()
            Dim Typed As Boolean
            Dim Catcher As New Timer With {.Interval = 100}
            AddHandler Catcher.Tick, Sub()
                                         Dim Editor As frmPrice = Application.OpenForms.OfType(Of frmPrice)().FirstOrDefault()
                                         If Editor Is Nothing Then Return
                                         If Typed Then
                                             For Each frm As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).Reverse().ToList()
                                                 boxes.Add(frm.Text & ": " & Texts(frm))
                                                 frm.Close()
                                             Next
                                             Return
                                         End If
                                         Typed = True
                                         Editor.GComboPG.SelectItemByCodeAndSuffix("STAND", "1")
                                         Editor.GComboTicket.SelectItemByCodeAndSuffix("TPE1", "1")
                                         Editor.GComboPeriod.SelectItemByCodeAndSuffix("STAND", "1")
                                         Editor.mskPrice.Text = "23.5"
                                         Editor.cmdOK.PerformClick()
                                     End Sub
            Catcher.Start()
            GGlobal.mdiMainForm.mnuPrice.PerformClick()
            Catcher.Dispose()
            watchdog.Start()
            Assert.True(Typed AndAlso boxes.Count = 0, String.Join(" | ", boxes))
            Dim MDB As New GBasic.GMDB
            Assert.True(MDB.Init(UpgradeSupport.GDataGDGlobal_definst.GD.DSN))
            Dim RS As GBasic.GMDBResultSet = Nothing
            Dim Rows As Integer
            Assert.True(MDB.ExecuteQueryWithResult("SELECT Price FROM Price WHERE CompanyCode='1' AND PriceGroup_Code='STAND' AND Ticket_Code='TPE' AND Ticket_MinUnit=1 AND PeriodType_Code='STAND'", RS, Rows))
            Assert.Equal(1, Rows)
            Assert.Equal(23.5, CDbl(RS.rdoColumns("Price").Value))
            RS.Close()
        Finally
            Exec("DELETE FROM Price WHERE CompanyCode='1' AND Ticket_Code='TPE'")
            Exec("DELETE FROM Ticket WHERE CompanyCode='1' AND Code='TPE'")
        End Try
    End Sub

    ''' <summary>
    ''' The price group STAND: opened and closed untouched, once its grid has reloaded its rows as the
    ''' main window's return to it reloads them, it asks nothing. A price typed for one ticket and
    ''' taken by Return leaves the ticket column in view; a click on that price, left as it shows, then
    ''' on the next ticket's price, a price, and OK store both prices once. Reopened, each price is
    ''' edited from its number (shown with the currency): a digit changed, Return, and OK store it.
    ''' </summary>
    <Fact>
    Public Sub APriceGroupClosesUntouchedWithoutQuestionAndStoresPricesTypedRowAfterRow()
        Assert.True(Exec("INSERT INTO ProductType (CompanyCode, Code, Label) VALUES ('1', 'A', 'All day')"))
        Assert.True(Exec("INSERT INTO CustomerType (CompanyCode, Code, Label) VALUES ('1', 'D', 'Adult')"))
        Assert.True(Exec("INSERT INTO Unit (CompanyCode, Code, Label) VALUES ('1', 'J', 'Day')"))
        Try
            StartMainWindow()
            ' The tickets ADJ 1..1 and 2..2, their editors closed as they opened.
            For MinUnit As Integer = 1 To 2
                NewTicket("A", "D", "J", MinUnit)
                GGlobal.mdiMainForm.MDIs.OfType(Of mdiTicket)().Single().Close()
                Application.DoEvents()
            Next
            Dim Open = Function()
                           Dim PriceGroup As New mdiPriceGroupDescribed
                           PriceGroup.PriceGroupCode.Value = "STAND"
                           PriceGroup.PriceGroupCompanyCode.Value = "1"
                           PriceGroup.Show()
                           Application.DoEvents()
                           Return PriceGroup
                       End Function
            Dim Editor As mdiPriceGroupDescribed = Open()
            Editor.List.Refresh()
            Application.DoEvents()
            Editor.Close()
            Application.DoEvents()
            Assert.True(Editor.IsDisposed AndAlso boxes.Count = 0, String.Join(" | ", boxes))

            Editor = Open()
            Dim Grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = Editor.List
            Dim Adult As Integer = Enumerable.Range(0, Grid.RowCount).First(Function(i) Grid.Columns(0).CellText(i).StartsWith("ADJ1..1"))
            Assert.StartsWith("ADJ2..2", Grid.Columns(0).CellText(Adult + 1))
            Grid.CurrentCell = Grid(2, Adult)
            Grid.BeginEdit(True)
            Grid.EditingControl.Text = "21.5"
            Grid.CurrentCell = Grid(2, Adult + 1)
            Application.DoEvents()
            Assert.True(Grid.GetCellDisplayRectangle(0, Adult + 1, False).Width > 0)
            ' The first price is clicked and left as it shows, then the second is typed.
            ClickCell(Grid, 2, Adult)
            ClickCell(Grid, 2, Adult + 1)
            Grid.BeginEdit(True)
            Grid.EditingControl.Text = "23.05"
            Editor.cmdOk.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Dim Prices = Function() ReadRows("SELECT Ticket_Code, Ticket_MinUnit, Price FROM Price WHERE CompanyCode='1' AND PriceGroup_Code='STAND' AND Ticket_Code='ADJ' ORDER BY Ticket_MinUnit",
                                             Function(RS) Trim(RS.rdoColumns("Ticket_Code").Value) & RS.rdoColumns("Ticket_MinUnit").Value & " " & CDbl(RS.rdoColumns("Price").Value))
            Assert.Equal({"ADJ1 21.5", "ADJ2 23.05"}, Prices())

            Editor = Open()
            Grid = Editor.List
            Grid.CurrentCell = Grid(2, Adult)
            For Each Price As String In {"21.5", "23.05"}
                ClickCell(Grid, 2, Grid.CurrentCellAddress.Y)
                Assert.Equal(Price, Grid.EditingControl.Text)
                Grid.EditingControl.Text = Price.Replace("5", "7")
                GetType(DataGridView).GetMethod("ProcessDialogKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Grid, {Keys.Return})
            Next
            Assert.Equal({"21.70 €", "23.07 €"}, {Grid(2, Adult).FormattedValue, Grid(2, Adult + 1).FormattedValue})
            Editor.cmdOk.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Assert.Equal({"ADJ1 21.7", "ADJ2 23.07"}, Prices())
        Finally
            Exec("DELETE FROM Price WHERE CompanyCode='1' AND Ticket_Code='ADJ'")
            Exec("DELETE FROM ParamTicket WHERE Ticket_CompanyCode='1' AND Ticket_Code='ADJ'")
            Exec("DELETE FROM Ticket WHERE CompanyCode='1' AND Code='ADJ'")
            Exec("DELETE FROM ProductType WHERE CompanyCode='1' AND Code='A'")
            Exec("DELETE FROM CustomerType WHERE CompanyCode='1' AND Code='D'")
            Exec("DELETE FROM Unit WHERE CompanyCode='1' AND Code='J'")
        End Try
    End Sub

    ''' <summary>
    ''' Cash desk models, with the stock right and an installation whose cash desk is not the new
    ''' one (GBasic.ini's NEWCASHDESK=0): in a geographic model's paper stock, whose rows show no
    ''' id column, an unknown paper is refused, a paper typed by its label is taken and shown so,
    ''' and OK stores the row with the paper's code; while the paper has no stock at all, OK
    ''' refuses the quantity in words, and the stock saved next and then the row are stored.
    ''' </summary>
    <Fact>
    Public Sub APaperTypedByItsLabelInACashDeskModelsStockIsStoredWithItsCode()
        Dim Ini As String = IO.Path.Combine(Rights.Root, "Ini", "GBasic.ini")
        Dim Shipped As String = IO.File.ReadAllText(Ini)
        IO.File.WriteAllText(Ini, Shipped.Replace("[IXNOREL]", "[IXNOREL]" & vbLf & "NEWCASHDESK=0"))
        Assert.True(UpgradeSupport.GBasicGBGlobal_definst.GB.Init(False))
        Try
            WithRights(Sub()
                           ' The paper GR, kept at the cash desk, as the paper window saves it.
                           Dim GD As GData.GGData = UpgradeSupport.GDataGDGlobal_definst.GD
                           Dim Paper As New GData.GPaper
                           Paper.CompanyCode.Value = "1"
                           Paper.Code.Value = "GR"
                           Paper.Label.Value = "GR roll"
                           Paper.CashDeskStock.Value = True
                           Paper.Price.Value = 0
                           Paper.CurrencyCode.Value = GD.MainCurrency.Code.Value
                           Paper.Currency_CompanyCode.Value = GD.MainCurrency.CompanyCode.Value
                           Assert.True(Paper.AddNew(True), GD.Error.ToString())
                           Dim NewModel As New frmNewCashDeskModel
                           NewModel.Show()
                           Application.DoEvents()
                           NewModel.mskCode.Text = "SHOP2"
                           NewModel.mskLabel.Text = "Shop"
                           NewModel.cmdOK.PerformClick()
                           Application.DoEvents()
                           Dim Editor As mdiCashDeskModel = GGlobal.mdiMainForm.MDIs.OfType(Of mdiCashDeskModel)().Single()
                           Editor.ChkGeographic.CheckState = CheckState.Checked
                           Editor.SSTab1.SelectedTab = Editor._SSTab1_TabPage2
                           Application.DoEvents()
                           Editor.CmndAddPap.PerformClick()
                           Application.DoEvents()
                           Assert.Equal(Enumerable.Range(1, 5).Select(Function(c) Editor.TDBStock.Columns(c).Caption), ShownColumns(Editor.TDBStock))
                           TypeInCell(Editor.TDBStock, 1, 0, "XX")
                           Assert.Equal("", Editor.TDBStock.Columns(1).CellText(0))
                           TypeInCell(Editor.TDBStock, 1, 0, "GR roll")
                           Assert.Equal("GR roll", Editor.TDBStock.Columns(1).CellText(0))
                           TypeInCell(Editor.TDBStock, 5, 0, "100")
                           Editor.cmdOK.PerformClick()
                           Application.DoEvents()
                           Assert.Equal({"Error: The stock is more than the paper allows (GR roll)"}, boxes)
                           boxes.Clear()
                           ' Its stock of 500, as the paper window saves it.
                           Assert.True(Paper.LinkStock(New GBasic.GBDate(Today), 0, 0, 500, True), GD.Error.ToString())
                           Assert.Equal(1, CountRows("SELECT Quantity FROM Stock WHERE CompanyCode='1' AND Paper_Code='GR' AND Quantity=500"))
                           TypeInCell(Editor.TDBStock, 5, 0, "100")
                           Editor.cmdOK.PerformClick()
                           Application.DoEvents()
                           Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
                           Assert.Equal(1, CountRows("SELECT Quantity FROM CashDeskModelPaper WHERE CompanyCode='1' AND CashDeskModel_Code='SHOP2' AND Paper_Code='GR' AND Quantity=100"))
                       End Sub, "SGDStock")
        Finally
            IO.File.WriteAllText(Ini, Shipped)
            UpgradeSupport.GBasicGBGlobal_definst.GB.Init(False)
            For Each Table As String In {"CashDeskModelCompany", "CashDeskModelContractCustomer", "CashDeskModelGroup", "CashDeskModelPaper", "CashDeskModelPriceGroup"}
                Exec("DELETE FROM " & Table & " WHERE CashDeskModel_Code='SHOP2'")
            Next
            Exec("DELETE FROM CashDeskModel WHERE CompanyCode='1' AND Code='SHOP2'")
            Exec("DELETE FROM Stock WHERE CompanyCode='1' AND Paper_Code='GR'")
            Exec("DELETE FROM Paper WHERE CompanyCode='1' AND Code='GR'")
        End Try
    End Sub

    ''' <summary>
    ''' Papers, a new numbered paper's stock: an end number below the start, taken by Return, is
    ''' refused by one box and leaves every cell of the row as it was; the right end typed next is
    ''' stored once by OK.
    ''' </summary>
    <Fact>
    Public Sub AStockEndBelowItsStartIsRefusedByOneBoxAndTheRightEndIsStored()
        Try
            WithRights(Sub()
                           Dim Paper As New mdiPaper With {.Create = True}
                           Paper.Show()
                           Application.DoEvents()
                           Paper.mskCode.Text = "GE"
                           Paper.mskLabel.Text = "GE tickets"
                           Paper.chkStock.CheckState = CheckState.Checked
                           Paper.cmdNewStk.PerformClick()
                           Application.DoEvents()
                           Dim Grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = Paper.TDBStock
                           Dim Cells = Function() String.Join("|", Enumerable.Range(0, 5).Select(Function(c) Grid.Columns(c).CellText(0)))
                           TypeInCell(Grid, 2, 0, "1001")
                           Dim Typed As String = Cells()
                           TypeInCell(Grid, 3, 0, "900")
                           Assert.Equal(1, boxes.Count)
                           Assert.Equal(Typed, Cells())
                           TypeInCell(Grid, 3, 0, "1100")
                           Paper.cmdOK.PerformClick()
                           Application.DoEvents()
                           Assert.Equal(1, boxes.Count)
                           Assert.Equal({"1001 1100 100"}, ReadRows("SELECT StartNum, EndNum, Quantity FROM Stock WHERE CompanyCode='1' AND Paper_Code='GE'",
                                                                     Function(RS) RS.rdoColumns("StartNum").Value & " " & RS.rdoColumns("EndNum").Value & " " & RS.rdoColumns("Quantity").Value))
                       End Sub, "SGDPaper", "SGDPaperUpd", "SGDStock")
        Finally
            Exec("DELETE FROM Stock WHERE CompanyCode='1' AND Paper_Code='GE'")
            Exec("DELETE FROM Paper WHERE CompanyCode='1' AND Code='GE'")
        End Try
    End Sub

    ''' <summary>
    ''' Display, Adverts, New: a new period shows its dates and message, not its id, and the message
    ''' typed there is stored by OK.
    ''' </summary>
    <Fact>
    Public Sub AnAdvertPeriodShowsNoIdColumnAndIsStoredByOk()
        Try
            StartMainWindow()
            Dim List As New frmAdvertList
            List.Show()
            Application.DoEvents()
            List.cmdNew.PerformClick()
            Application.DoEvents()
            Dim Editor As mdiAdvert = GGlobal.mdiMainForm.MDIs.OfType(Of mdiAdvert)().Single()
            Editor.mskCode.Text = "AD1"
            Editor.mskLabel.Text = "Winter"
            Editor.CmdNew.PerformClick()
            Assert.Equal(Enumerable.Range(1, 3).Select(Function(c) Editor.List.Columns(c).Caption), ShownColumns(Editor.List))
            TypeInCell(Editor.List, 3, 0, "Ski pass sale")
            Editor.cmdOK.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Assert.Equal(1, CountRows("SELECT Message FROM AdvertPeriod WHERE CompanyCode='1' AND Advert_Code='AD1' AND Message='Ski pass sale'"))
        Finally
            Exec("DELETE FROM AdvertPeriod WHERE CompanyCode='1' AND Advert_Code='AD1'")
            Exec("DELETE FROM Advert WHERE CompanyCode='1' AND Code='AD1'")
        End Try
    End Sub

    ''' <summary>The captions of the columns that the grid shows, in their order.</summary>
    Private Shared Function ShownColumns(ByVal Grid As DataGridView) As IEnumerable(Of String)
        Return Grid.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).Select(Function(c) c.HeaderText).ToList()
    End Function

    ''' <summary>The rows that SQL reads from GData, each as Row writes it.</summary>
    Private Shared Function ReadRows(ByVal SQL As String, ByVal Row As Func(Of GBasic.GMDBResultSet, String)) As List(Of String)
        Dim MDB As New GBasic.GMDB
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim Rows As Integer
        Assert.True(MDB.Init(UpgradeSupport.GDataGDGlobal_definst.GD.DSN) AndAlso MDB.ExecuteQueryWithResult(SQL, RS, Rows))
        Dim Read As New List(Of String)
        For i As Integer = 1 To Rows
            Read.Add(Row(RS))
            RS.MoveNext()
        Next
        RS.Close()
        Return Read
    End Function

    ''' <summary>A click on a cell, taken by the grid as it takes the mouse's (a key typed then starts
    ''' the edit where the click did not).</summary>
    Private Shared Sub ClickCell(ByVal Grid As DataGridView, ByVal Col As Integer, ByVal Row As Integer)
        Dim Cell As Drawing.Rectangle = Grid.GetCellDisplayRectangle(Col, Row, False)
        ClickAt(Grid, Cell.X + Cell.Width \ 2, Cell.Y + Cell.Height \ 2)
    End Sub

    ''' <summary>A click at X, Y of the control, taken as it takes the mouse's.</summary>
    Private Shared Sub ClickAt(ByVal Target As Control, ByVal X As Integer, ByVal Y As Integer)
        Dim Click As New MouseEventArgs(MouseButtons.Left, 1, X, Y, 0)
        For Each Name As String In {"OnMouseDown", "OnMouseUp"}
            GetType(Control).GetMethod(Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Target, {Click})
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Payment, Exchange rates: a rate typed into each row as a user types it (Return takes it and
    ''' goes to the next row) shows with five decimals and is stored by OK, which stays disabled
    ''' while a row has no rate; "x1" is not taken, its cell goes on editing its old rate, and a
    ''' click on another row's rate edits it from its number, a rate and Return take it there.
    ''' </summary>
    <Fact>
    Public Sub RatesTypedInTheExchangeRateWindowAreStoredByItsOk()
        Dim Rates As New Dictionary(Of String, String) From {{"Dollar", "0.92"}, {"Swiss franc", "1.05"}, {"Pound", "1.17"}}
        Dim Seen As New List(Of String)
        Try
            StartMainWindow()
            watchdog.Stop()
            Dim Catcher As New Timer With {.Interval = 100}
            AddHandler Catcher.Tick, Sub()
                                         Dim Window As frmRate = Application.OpenForms.OfType(Of frmRate)().FirstOrDefault()
                                         If Window Is Nothing Then Return
                                         Catcher.Stop()
                                         Dim Grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = Window.List
                                         Dim RowOf = Function(Currency As String) Enumerable.Range(0, Grid.RowCount).First(Function(i) Grid.Columns(0).CellText(i) = "1 " & Currency & " =")
                                         Dim Type = Sub(Currency As String, Text As String)
                                                        Dim Row As Integer = RowOf(Currency)
                                                        Grid.CurrentCell = Grid(2, Row)
                                                        Grid.BeginEdit(True)
                                                        Grid.EditingControl.Text = Text
                                                        Grid.CurrentCell = Grid(2, (Row + 1) Mod Grid.RowCount)
                                                        Application.DoEvents()
                                                        Seen.Add(Currency & " " & Grid.Columns(2).CellText(Row) & " " & Window.cmdOK.Enabled)
                                                    End Sub
                                         Try
                                             For Each Rate As KeyValuePair(Of String, String) In Rates
                                                 Type(Rate.Key, Rate.Value)
                                             Next
                                             Dim Swiss As Integer = RowOf("Swiss franc")
                                             Grid.CurrentCell = Grid(2, Swiss)
                                             Grid.BeginEdit(True)
                                             Grid.EditingControl.Text = "x1"
                                             Grid.CurrentCell = Grid(2, (Swiss + 1) Mod Grid.RowCount)
                                             Application.DoEvents()
                                             Seen.Add((Grid.CurrentCellAddress.Y = Swiss) & " " & Grid.IsCurrentCellInEditMode & " " & Grid.EditingControl?.Text & " " & Grid.EditingControl?.Focused)
                                             ClickCell(Grid, 2, RowOf("Dollar"))
                                             Grid.BeginEdit(True)
                                             Seen.Add("Dollar edits " & Grid.EditingControl.Text)
                                             Grid.EditingControl.Text = "0.93"
                                             Grid.CurrentCell = Grid(2, (RowOf("Dollar") + 1) Mod Grid.RowCount)
                                             Window.cmdOK.PerformClick()
                                         Finally
                                             watchdog.Start()
                                             If Not Window.IsDisposed Then Window.Close()
                                         End Try
                                     End Sub
            Catcher.Start()
            GGlobal.mdiMainForm.mnuRate.PerformClick()
            Catcher.Dispose()
            Assert.Equal({"Dollar 0.92000 False", "Swiss franc 1.05000 False", "Pound 1.17000 True", "True True 1.05 True", "Dollar edits 0.92"}, Seen)
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Assert.Equal({"756>978 1.05", "826>978 1.17", "840>978 0.93"}, ReadRows("SELECT TCurrency_Code1, TCurrency_Code2, Rate1In2 FROM ExchangeRate WHERE CompanyCode='1' ORDER BY TCurrency_Code1",
                                                                                 Function(RS) Trim(RS.rdoColumns("TCurrency_Code1").Value) & ">" & Trim(RS.rdoColumns("TCurrency_Code2").Value) & " " & CDbl(RS.rdoColumns("Rate1In2").Value)))
        Finally
            Exec("DELETE FROM ExchangeRate WHERE CompanyCode='1' AND TCurrency_Code1 IN ('756', '826', '840') AND TCurrency_Code2='978'")
        End Try
    End Sub

    ''' <summary>
    ''' A copy made in the new-entry windows as the lists' Copy opens them: a contract customer
    ''' keeps the source's data under its new code and name, and a user gets the profile chosen in
    ''' the window, not the source's.
    ''' </summary>
    <Fact>
    Public Sub ACopiedContractCustomerKeepsItsDataAndACopiedUserTakesTheChosenProfile()
        Dim GD As GData.GGData = UpgradeSupport.GDataGDGlobal_definst.GD
        Dim Company As New GBasic.GBString("1")
        Assert.True(Exec("INSERT INTO ContractCustomer (CompanyCode, Code, Name, PostCode, Town, Valid) VALUES ('1', 'TCS', 'Source customer', '74400', 'Chamonix', 1)"))
        Assert.True(Exec("INSERT INTO Profile (CompanyCode, Code, Label) VALUES ('1', 'TPC', 'Copy profile')"))
        Assert.True(Exec("INSERT INTO Cashier (CompanyCode, Code, Name, Password, Profile_CompanyCode, Profile_Code, Valid) VALUES ('1', 'TU5', 'Source user', 'pw5', '1', 'AA', 1)"))
        Try
            StartMainWindow()
            Dim NewCustomer As New frmNewContractCustomer
            NewCustomer.Copy = True
            NewCustomer.ContractCustomerCode.Value = "TCS"
            NewCustomer.ContractCustomerCompanyCode.Value = "1"
            NewCustomer.Show()
            Application.DoEvents()
            NewCustomer.mskCode.Text = "TCC"
            NewCustomer.mskLabel.Text = "Copied customer"
            NewCustomer.cmdOK.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Dim Customer As New GData.GContractCustomer
            Assert.True(GD.FindContractCustomer(Company, New GBasic.GBString("TCC"), Customer))
            Assert.Equal("Copied customer", Trim(Customer.Name.Value))
            Assert.Equal("Chamonix", Trim(Customer.Town.Value))

            Dim NewUser As New frmNewUser
            NewUser.Copy = True
            NewUser.UserCode.Value = "TU5"
            NewUser.Show()
            Application.DoEvents()
            NewUser.mskCode.Text = "TU6"
            NewUser.mskLabel.Text = "Copied user"
            NewUser.gComboProfile.BoundText = "TPC"
            NewUser.cmdOK.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Dim Cashier As New GData.GCashier
            Assert.True(GD.FindCashier(Company, New GBasic.GBString("TU6"), Cashier))
            Assert.Equal("TPC", Trim(Cashier.Profile_Code.Value))
            Assert.Equal("pw5", Trim(Cashier.Password.Value))
        Finally
            Exec("DELETE FROM ContractCustomer WHERE CompanyCode='1' AND Code IN ('TCS', 'TCC')")
            Exec("DELETE FROM Cashier WHERE CompanyCode='1' AND Code IN ('TU5', 'TU6')")
            Exec("DELETE FROM Profile WHERE CompanyCode='1' AND Code='TPC'")
        End Try
    End Sub

End Class
