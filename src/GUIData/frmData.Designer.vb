<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmData
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuConfig As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCompanies As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCompanyList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUserList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCashDeskList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCashDeskModelList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSiteProfileList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTicketing As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTicketList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProfileList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProductList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProductTypeList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPriceGroupList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrice As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGroupList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInfoListList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalendars As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalendarDayCode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalendarActivity As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalendarPrice As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalendarSale As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalendarWeather As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalendarShow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalendarDefault As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalendarList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalendarEventAllocation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrintingFormatList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPictureLoadedList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReceipt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCustomerTypeList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUnitList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMoreInfoList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSupportList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSupportTypeList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPaperList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTicketingTax As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPayment As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCurrencyList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPaymentTypeList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAccountList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuContracts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuContractCustomerList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStandardContractList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPaylaterLinearContractList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPaylaterNoLinearContractList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDisplay As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAdvertList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBackgroundList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWindow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWindowCascade As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWindowCloseAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.StatusBar1 = New System.Windows.Forms.StatusBar()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuConfig = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCompanies = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCompanyList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUserList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCashDeskList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCashDeskModelList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSiteProfileList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTicketing = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTicketList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProfileList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProductList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProductTypeList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPriceGroupList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrice = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGroupList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInfoListList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalendars = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalendarDayCode = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalendarActivity = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalendarPrice = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalendarSale = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalendarWeather = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalendarShow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalendarDefault = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalendarList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalendarEventAllocation = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintingFormatList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPictureLoadedList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuReceipt = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCustomerTypeList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUnitList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMoreInfoList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSupportList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSupportTypeList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPaperList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTicketingTax = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPayment = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCurrencyList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPaymentTypeList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAccountList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuContracts = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuContractCustomerList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStandardContractList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPaylaterLinearContractList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPaylaterNoLinearContractList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDisplay = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAdvertList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBackgroundList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWindow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWindowCascade = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWindowCloseAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuCompanies, Me.mnuTicketing, Me.mnuPayment, Me.mnuContracts, Me.mnuDisplay, Me.mnuWindow, Me.mnuHelp})
        Me.MenuStrip1.MdiWindowListItem = Me.mnuWindow
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuConfig, Me.mnuFileExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Text = "&File"
        Me.mnuConfig.Name = "mnuConfig"
        Me.mnuConfig.Text = "&Options..."
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Text = "E&xit"
        Me.mnuCompanies.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCompanyList, Me.mnuUserList, Me.mnuCashDeskList, Me.mnuCashDeskModelList, Me.mnuSiteProfileList, Me.mnuProfileList})
        Me.mnuCompanies.Name = "mnuCompanies"
        Me.mnuCompanies.Text = "&Companies"
        Me.mnuCompanyList.Name = "mnuCompanyList"
        Me.mnuCompanyList.Text = "&Companies"
        Me.mnuUserList.Name = "mnuUserList"
        Me.mnuUserList.Text = "&Users"
        Me.mnuCashDeskList.Name = "mnuCashDeskList"
        Me.mnuCashDeskList.Text = "Cash &desks"
        Me.mnuCashDeskModelList.Name = "mnuCashDeskModelList"
        Me.mnuCashDeskModelList.Text = "Cash desk &models"
        Me.mnuSiteProfileList.Name = "mnuSiteProfileList"
        Me.mnuSiteProfileList.Text = "&Site profiles"
        Me.mnuTicketing.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuProductList, Me.mnuTicketList, Me.mnuProductTypeList, Me.mnuPriceGroupList, Me.mnuPrice, Me.mnuGroupList, Me.mnuCalendars, Me.mnuInfoListList, Me.mnuCustomerTypeList, Me.mnuUnitList, Me.mnuMoreInfoList, Me.mnuSupportList, Me.mnuSupportTypeList, Me.mnuPaperList, Me.mnuTicketingTax})
        Me.mnuTicketing.Name = "mnuTicketing"
        Me.mnuTicketing.Text = "&Ticketing"
        Me.mnuProfileList.Name = "mnuProfileList"
        Me.mnuProfileList.Text = "Pro&files"
        Me.mnuProductList.Name = "mnuProductList"
        Me.mnuProductList.Text = "&Products"
        Me.mnuProductTypeList.Name = "mnuProductTypeList"
        Me.mnuProductTypeList.Text = "Product t&ypes"
        Me.mnuPriceGroupList.Name = "mnuPriceGroupList"
        Me.mnuPriceGroupList.Text = "P&rice groups"
        Me.mnuPrice.Name = "mnuPrice"
        Me.mnuPrice.Text = "Pr&ices"
        Me.mnuGroupList.Name = "mnuGroupList"
        Me.mnuGroupList.Text = "&Groups"
        Me.mnuInfoListList.Name = "mnuInfoListList"
        Me.mnuInfoListList.Text = "&Lists of values"
        Me.mnuCalendars.Name = "mnuCalendars"
        Me.mnuCalendars.Text = "C&alendars"
        Me.mnuCalendarDayCode.Name = "mnuCalendarDayCode"
        Me.mnuCalendarDayCode.Text = "&Day codes"
        Me.mnuCalendarActivity.Name = "mnuCalendarActivity"
        Me.mnuCalendarActivity.Text = "&Activity"
        Me.mnuCalendarPrice.Name = "mnuCalendarPrice"
        Me.mnuCalendarPrice.Text = "&Prices"
        Me.mnuCalendarSale.Name = "mnuCalendarSale"
        Me.mnuCalendarSale.Text = "&Sale"
        Me.mnuCalendarWeather.Name = "mnuCalendarWeather"
        Me.mnuCalendarWeather.Text = "&Weather"
        Me.mnuCalendarShow.Name = "mnuCalendarShow"
        Me.mnuCalendarShow.Text = "S&hows"
        Me.mnuCalendarDefault.Name = "mnuCalendarDefault"
        Me.mnuCalendarDefault.Text = "Compan&y"
        Me.mnuCalendarList.Name = "mnuCalendarList"
        Me.mnuCalendarList.Text = "&Lists of dates"
        Me.mnuCalendarEventAllocation.Name = "mnuCalendarEventAllocation"
        Me.mnuCalendarEventAllocation.Text = "&Event allocations"
        Me.mnuPrintingFormatList.Name = "mnuPrintingFormatList"
        Me.mnuPrintingFormatList.Text = "&Print layouts"
        Me.mnuPictureLoadedList.Name = "mnuPictureLoadedList"
        Me.mnuPictureLoadedList.Text = "Printer p&ictures"
        Me.mnuReceipt.Name = "mnuReceipt"
        Me.mnuReceipt.Text = "&Receipt layouts"
        Me.mnuCalendars.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCalendarDayCode, Me.mnuCalendarActivity, Me.mnuCalendarPrice, Me.mnuCalendarSale, Me.mnuCalendarWeather, Me.mnuCalendarShow, Me.mnuCalendarDefault, Me.mnuCalendarList, Me.mnuCalendarEventAllocation})
        Me.mnuTicketList.Name = "mnuTicketList"
        Me.mnuTicketList.Text = "&Tickets"
        Me.mnuCustomerTypeList.Name = "mnuCustomerTypeList"
        Me.mnuCustomerTypeList.Text = "C&ustomer types"
        Me.mnuUnitList.Name = "mnuUnitList"
        Me.mnuUnitList.Text = "U&nits"
        Me.mnuMoreInfoList.Name = "mnuMoreInfoList"
        Me.mnuMoreInfoList.Text = "&More info"
        Me.mnuSupportList.Name = "mnuSupportList"
        Me.mnuSupportList.Text = "&Supports"
        Me.mnuSupportTypeList.Name = "mnuSupportTypeList"
        Me.mnuSupportTypeList.Text = "Support t&ypes"
        Me.mnuPaperList.Name = "mnuPaperList"
        Me.mnuPaperList.Text = "&Papers"
        Me.mnuTicketingTax.Name = "mnuTicketingTax"
        Me.mnuTicketingTax.Text = "T&axes"
        Me.mnuPayment.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCurrencyList, Me.mnuRate, Me.mnuPaymentTypeList, Me.mnuAccountList})
        Me.mnuPayment.Name = "mnuPayment"
        Me.mnuPayment.Text = "&Payment"
        Me.mnuCurrencyList.Name = "mnuCurrencyList"
        Me.mnuCurrencyList.Text = "&Currencies"
        Me.mnuRate.Name = "mnuRate"
        Me.mnuRate.Text = "&Exchange rates"
        Me.mnuPaymentTypeList.Name = "mnuPaymentTypeList"
        Me.mnuPaymentTypeList.Text = "&Payment types"
        Me.mnuAccountList.Name = "mnuAccountList"
        Me.mnuAccountList.Text = "&Accounts"
        Me.mnuContracts.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuContractCustomerList, Me.mnuStandardContractList, Me.mnuPaylaterLinearContractList, Me.mnuPaylaterNoLinearContractList})
        Me.mnuContracts.Name = "mnuContracts"
        Me.mnuContracts.Text = "C&ontracts"
        Me.mnuContractCustomerList.Name = "mnuContractCustomerList"
        Me.mnuContractCustomerList.Text = "&Contract customers"
        Me.mnuStandardContractList.Name = "mnuStandardContractList"
        Me.mnuStandardContractList.Text = "&Standard contracts"
        Me.mnuPaylaterLinearContractList.Name = "mnuPaylaterLinearContractList"
        Me.mnuPaylaterLinearContractList.Text = "Pay later &linear contracts"
        Me.mnuPaylaterNoLinearContractList.Name = "mnuPaylaterNoLinearContractList"
        Me.mnuPaylaterNoLinearContractList.Text = "Pay later &non linear contracts"
        Me.mnuDisplay.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAdvertList, Me.mnuBackgroundList, Me.mnuPrintingFormatList, Me.mnuPictureLoadedList, Me.mnuReceipt})
        Me.mnuDisplay.Name = "mnuDisplay"
        Me.mnuDisplay.Text = "&Display"
        Me.mnuAdvertList.Name = "mnuAdvertList"
        Me.mnuAdvertList.Text = "&Adverts"
        Me.mnuBackgroundList.Name = "mnuBackgroundList"
        Me.mnuBackgroundList.Text = "&Backgrounds"
        Me.mnuWindow.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuWindowCascade, Me.mnuWindowCloseAll})
        Me.mnuWindow.Name = "mnuWindow"
        Me.mnuWindow.Text = "&Window"
        Me.mnuWindowCascade.Name = "mnuWindowCascade"
        Me.mnuWindowCascade.Text = "&Cascade"
        Me.mnuWindowCloseAll.Name = "mnuWindowCloseAll"
        Me.mnuWindowCloseAll.Text = "Close &all"
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Text = "&Help"
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Text = "&About..."
        Me.StatusBar1.Name = "StatusBar1"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(792, 566)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmData"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
