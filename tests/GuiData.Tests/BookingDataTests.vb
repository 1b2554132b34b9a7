''' <summary>
''' The data of a partner booking (the DTA virtual printer's), made through GuiData's editors: the
''' more info holding the key card, a ticket whose validity lasts some units, its price in the shipped
''' standard price group.
''' </summary>
Partial Public Class GuiDataTests

    <Fact>
    Public Sub ATextMoreInfoIsSavedThroughItsEditor()
        StartMainWindow()
        Try
            Dim Editor As New mdiMoreInfo
            Editor.Create = True
            Editor.Show()
            Application.DoEvents()
            Editor.mskCode.Text = "KC"
            Editor.mskLabel.Text = "Key card"
            ' The types offered are GMGUIData's texts of domain 25.
            Editor.GEComboType.BoundText = CStr(CInt(GData.GDeclaration.EMoreInfoType.EMITText))
            Application.DoEvents()
            Assert.True(Editor.cmdOK.Enabled, String.Join(" | ", boxes))
            Editor.cmdOK.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Dim Info As New GData.GMoreInfo
            Assert.True(UpgradeSupport.GDataGDGlobal_definst.GD.FindMoreInfo(New GBasic.GBString("1"), New GBasic.GBString("KC"), Info))
            Assert.Equal(GData.GDeclaration.EMoreInfoType.EMITText, Info.MIType)
        Finally
            Exec("DELETE FROM MoreInfo WHERE CompanyCode='1' AND Code='KC'")
        End Try
    End Sub

    <Fact>
    Public Sub ATicketSavedInItsEditorWithADurationOfThreeDaysEndsOnTheThirdDay()
        ' A ticket valid as long as its unit says, as a new ticket is.
        Assert.True(Exec("INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, Type, ProductType_CompanyCode, ProductType_Code, CustomerType_CompanyCode, CustomerType_Code, Unit_CompanyCode, Unit_Code) VALUES ('1', 'TD', 1, 1, 'Day pass', ?, '1', 'P', '1', 'A', '1', 'D')", CInt(GData.GDeclaration.ETicketType.ETTSimpleTicket)))
        Assert.True(Exec("INSERT INTO ParamTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, ValidityDateType, Printable, PriceMode, Tax_CompanyCode, TaxCode) VALUES ('1', '1', 'GESKI', '1', 'TD', 1, ?, 1, ?, '1', 'EXO')", CInt(GData.GDeclaration.EValidityDateMode.EVDMUnit), CInt(GData.GDeclaration.ETicketPriceMode.ETPMAutomaticPrice)))
        Try
            StartMainWindow()
            Dim Ticket As New GData.GTicket
            Assert.True(UpgradeSupport.GDataGDGlobal_definst.GD.FindTicket(New GBasic.GBString("1"), New GBasic.GBString("TD"), 1S, Ticket))
            ' The ticket window, as the ticket list opens it.
            Dim Editor As New mdiTicket
            Editor.Ticks.Add(Ticket, Nothing, Nothing, Nothing)
            Editor.TicketOrParamTicket = True
            Editor.Show()
            Application.DoEvents()
            ' Its validity calculated from the duration typed: 3 days (the units offered are
            ' GMGData's texts of domain 66).
            Editor.cmbCalculMode.SelectedIndex = GData.GDeclaration.EValidityDateMode.EVDMTicket
            Editor.GEComboDuration.BoundText = CStr(CInt(GData.GDeclaration.ERefUnit.ERUDay))
            Editor.mskDuration.Text = "3"
            Application.DoEvents()
            Assert.True(Editor.cmdOk.Enabled, String.Join(" | ", boxes))
            Editor.cmdOk.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Ticket = New GData.GTicket
            Assert.True(UpgradeSupport.GDataGDGlobal_definst.GD.FindTicket(New GBasic.GBString("1"), New GBasic.GBString("TD"), 1S, Ticket))
            ' Sold today, it is valid today and the two days after.
            Dim Ends As New GBasic.GBDate
            Assert.True(Ticket.CalculateStopValidityDate(New GBasic.GBDate(Today), 1S, Ends))
            Assert.Equal(Today.AddDays(2), Ends.Value)
        Finally
            Exec("DELETE FROM ParamTicket WHERE Ticket_Code='TD'")
            Exec("DELETE FROM Ticket WHERE Code='TD'")
        End Try
    End Sub

    <Fact>
    Public Sub TheShippedStandardPriceGroupOpensWithItsPeriodsPrices()
        ' A ticket of the company, priced in the group's periods.
        Assert.True(Exec("INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label) VALUES ('1', 'TS', 1, 1, 'Day pass')"))
        Try
            StartMainWindow()
            ' The price group window, as the price group list opens it.
            Dim Editor As New mdiPriceGroupDescribed
            Editor.PriceGroupCode.Value = "STAND"
            Editor.PriceGroupCompanyCode.Value = "1"
            Editor.Show()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            ' The standard period's column, its heading in bold.
            Assert.Equal("STAND", Editor.List.Columns(2).Caption)
            Assert.True(Editor.List.Splits(1).DisplayColumns(2).HeadingStyle.Font.Bold)
            Editor.Close()
        Finally
            Exec("DELETE FROM Ticket WHERE Code='TS'")
        End Try
    End Sub

End Class
