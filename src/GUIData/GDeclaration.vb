' Declares the enumerations the forms use to choose report kinds, message domains and message
' numbers, plus one shared report selector. EUIDataDomain is the base numbering: several small
' enums alias its members so a domain can be passed under a form-specific name, and
' EGTicketCalculMode aliases EGTicket's mode labels in the same way. A member without a value
' takes the previous value plus one, so inserting or removing a member renumbers everything after
' it up to the next explicit value, and every alias that points into that run moves with it.
Option Explicit On
Option Strict On
Friend Module GDeclaration
    ''' <summary>
    ''' Members without a value count up from 0, so EPRTicketList through EPRPackageList are 0 to 9;
    ''' the explicit values that follow leave 10 and 12 unused.
    ''' </summary>
    Enum EPrintReport
        EPRTicketList
        EPRParamTicketList
        EPRPriceGroupList
        EPRGroupTicketList
        EPRCalendarList
        EPRPrintingFormatList
        EPRDayCalendarList
        EPRActCalendarList
        EPRSaleCalendarList
        EPRPackageList
        EPRBedContractList = 11
        EPRBedDayContractList = 13
        EPRInfoListList = 14
        EPRContractCustomerList = 15
        EPRReservationContractList = 16
        EPRCashDeskModelList = 17
        EPRShowCalendarList = 18
    End Enum
    ''' <summary>
    ''' This is a module-level field, so one value is shared across the whole assembly; until it is
    ''' assigned it holds 0, which is EPRTicketList.
    ''' </summary>
    Public PrintList As EPrintReport

    Public Enum EPriceGroupReservedCriteria
        EPGRCContractCustomer
        EPGRCLoyalty
    End Enum

    ''' <summary>
    ''' ECTNone is 0, which is the default value of any field of this type.
    ''' </summary>
    Enum EContractType
        ECTNone
        ECTResourceNumber
        ECTGroupNumber
    End Enum

    Enum EDurationLabel
        ''' <summary>
        ''' Members are numbered from 0 in order: the months take 0 to 11, Year to Second take 12 to
        ''' 19, the weekdays 20 to 26, the s-prefixed weekdays 27 to 33 and the s-prefixed months 34
        ''' to 45, so month m (1 to 12) is m - 1 and its s-prefixed form is m + 33.
        ''' </summary>
        EDLJanuary
        EDLFebruary
        EDLMarch
        EDLApril
        EDLMay
        EDLJune
        EDLJuly
        EDLAugust
        EDLSeptember
        EDLOctober
        EDLNovember
        EDLDecember
        EDLYear
        EDLQuarter
        EDLMonth
        EDLWeek
        EDLDay
        EDLHour
        EDLMinute
        EDLSecond
        EDLMonday
        EDLTuesday
        EDLWednesday
        EDLThursday
        EDLFriday
        EDLSaturday
        EDLSunday
        EDLsMonday
        EDLsTuesday
        EDLsWednesday
        EDLsThursday
        EDLsFriday
        EDLsSaturday
        EDLsSunday
        EDLsJanuary
        EDLsFebruary
        EDLsMarch
        EDLsApril
        EDLsMay
        EDLsJune
        EDLsJuly
        EDLsAugust
        EDLsSeptember
        EDLsOctober
        EDLsNovember
        EDLsDecember

    End Enum

    ''' <summary>
    ''' Message domains of the paper list and its report, as in EUIDataDomain.
    ''' </summary>
    Enum EGGUIDypeMessageFiles
        ''' <summary>
        ''' EMFPaperList is 152 and EMFPaperReport is 154: the explicit EUIDDPaperList and the
        ''' member two after it.
        ''' </summary>
        EMFPaperList = EUIDataDomain.EUIDDPaperList
        EMFPaperReport = EUIDataDomain.EUIDDReportPaper
    End Enum

    ''' <summary>
    ''' Keys of the saved current rows (GGlobal.CurRows) and message domains of single forms, as in EUIDataDomain.
    ''' </summary>
    Enum EGGUIDypeForm
        ''' <summary>
        ''' This also resolves to 152, so it equals EMFPaperList once both are converted to Integer.
        ''' </summary>
        ETFPaperList = EUIDataDomain.EUIDDPaperList
    End Enum

    Enum EGGlobalGrid
        ''' <summary>
        ''' EUIDDAccount is implicitly numbered, so this alias is 64 only while the count from
        ''' EUIDDUIData (0) up to it stays unchanged.
        ''' </summary>
        EGAlias = EUIDataDomain.EUIDDAccount
    End Enum

    Enum EGDFixedCash
        ''' <summary>
        ''' This resolves to 99.
        ''' </summary>
        EGDStandardContract = EUIDataDomain.EUIDDStandardContract
    End Enum

    Enum EModelCode
        ''' <summary>
        ''' This resolves to 87, counting on from EUIDDCashdeskList = 78.
        ''' </summary>
        EMCompany = EUIDataDomain.EUIDDCompanyList
    End Enum

    Enum EModule
        ''' <summary>
        ''' This resolves to 32.
        ''' </summary>
        EGroup = EUIDataDomain.EUIDDNewGroup
    End Enum

    ''' <summary>
    ''' Message domains of the more-info and info-list editors, as in EUIDataDomain.
    ''' </summary>
    Enum EMessage
        ''' <summary>
        ''' EMoreInfo is 28, EMoreInfoRegExpr is 71 and EMInfoList is 105. The first two lie in
        ''' EUIDataDomain's run counted from 0, so adding a member early in that enum shifts them.
        ''' </summary>
        EMoreInfo = EUIDataDomain.EUIDDMoreInfo
        EMoreInfoRegExpr = EUIDataDomain.EUIDDMoreInfoRegExprLabels
        EMInfoList = EUIDataDomain.EUIDDNewInfoList
    End Enum

    ''' <summary>
    ''' The message domain of each form, as in EUIDataDomain.
    ''' </summary>
    Enum EGFormName
        ''' <summary>
        ''' This resolves to 5, EUIDDTicket's place when counting from EUIDDUIData = 0.
        ''' </summary>
        _Ticket = EUIDataDomain.EUIDDTicket
    End Enum

    ''' <summary>
    ''' Message numbers of the ticket editor (domain EGFormName._Ticket): the tabs' titles (below) are
    ''' those of mdiTicket's ELabel, whose numbers the editor also reads as such (70 the undefined
    ''' support); the others follow ELabel's last number.
    ''' </summary>
    Enum EGTicket
        ''' <summary>
        ''' Only TicketLabel has an explicit value, so the members below count up one by one from
        ''' 106 to NamesManager at 185. Inserting one here shifts the calculation mode labels and,
        ''' through them, EGTicketCalculMode.
        ''' </summary>
        TicketLabel = 106
        LinkTypeLabel
        NoPrintLabel
        FreeLabel
        QuantityDeductedLabel
        QuantityLabel
        MoreInfoLabel
        MinUnitLabel
        InfoCodeLabel
        InfoLinkTypeLabel
        TicketOneLabel
        OptionalLabel
        BlockingLabel
        ExtendedCodeLabel
        FreeDeductedLabel
        InfoNoPrintLabel
        TicketPrintLabel
        PrintSupportLabel
        PrintCodeLabel
        PrintLabel
        PrinterLabel
        ActionFormTitle1
        TicketMinUnitLabel
        ActionFormTitle2
        ParamTicketMinUnitLabel
        PrintableLabel
        TariffingGroupLabel
        DiscountLabel
        DefaultPriceLabel
        UsedForStockLabel
        PriceModeLabel
        AutoPriceLabel
        ManualUnitLabel
        ManualPriceLabel
        ProrataPriceLabel
        ValidGroupLabel
        ValidLabel
        TomorrowSaleAllowedLabel
        DuplicateLabel
        RetrainingNeededLabel
        CalendarLabel
        CalculModeGroupLabel
        WithoutUsageLabel
        EndSeasonLabel
        LinkTicketLabel
        TicketCustomerTabInfoLabel
        TicketsLabel
        PTicketsLabel
        TicketPrintinFormatLabel
        PrintingFormatLabel
        CTicketPrintinFormatLabel
        CPrintingFormatLabel
        MaxUnitLabel
        IdGroupLabel
        CodesLabel
        CodeLabel
        TaxLabel
        SaleValidityRuleLabel
        SameOrder
        SameOrderTitle
        SupportAllLabel
        SupportInLabel
        RefundTicketLabel
        RefundTicketGroupLabel
        ReloadingGroupLabel
        ReloadTicketGroupTypeLabel
        PermissionTypeGroupLabel
        PermissionDeposit
        PermissionDepositAmount
        PermissionTypeLabel
        UnitsOnCard
        PaylaterContractOverLabel
        PaylaterContractRefundLabel
        DuplicatePrintFormatLabel
        ValidityDurationLabel
        CalculModeLabel
        Deposit
        B2CRequired
        LinkedCancelable
        NamesManager
        ''' <summary>
        ''' Labels of the validity calculation modes, in cmbCalculMode's order.
        ''' </summary>
        CalculModeCorrecting
        CalculModeHebdo
        CalculModeEvent
        CalculModeInfinite
        CalculModeByDateRange
        ''' <summary>
        ''' The tabs, in their order (ELabel's ELTabCar, ELTabImp, ELTabCImp, ELTabLin, ELTabInf,
        ''' ELTabAccessControl); the multiple edit's questions read the print, cancellation, linked
        ''' tickets and more information tabs' titles as well.
        ''' </summary>
        FrameTariff1Label = 17
        ''' <summary>
        ''' Each tab title has its own explicit value, so these do not continue the run above. A
        ''' member added after FrameTariff7Label without a value would take 86.
        ''' </summary>
        FrameTariff2Label = 18
        CustomerTabInfoLabel = 71
        FrameTariff3Label = 19
        FrameTariff4Label = 20
        FrameTariff7Label = 85
    End Enum

    Enum EGTicketCalculMode
        ''' <summary>
        ''' Each mode's value is its label's message number, Correcting being 186 and ByDateRange
        ''' 190, so a mode converts straight to the EGTicket label number without a lookup.
        ''' </summary>
        Correcting = EGTicket.CalculModeCorrecting
        Hebdo = EGTicket.CalculModeHebdo
        [Event] = EGTicket.CalculModeEvent
        Infinite = EGTicket.CalculModeInfinite
        ByDateRange = EGTicket.CalculModeByDateRange
    End Enum

    ''' <summary>
    ''' mdiTicket's tab pages by index (0 is the identification tab).
    ''' </summary>
    Enum EGGUIDmdiTicketTab
        ''' <summary>
        ''' Starts at 1 and counts up, so TLCancel is 2, TLLinkTicket 3, MoreInfo 4 and
        ''' TLAccessControl 5.
        ''' </summary>
        GGUIDmdiTicketTabTLPrint = 1
        GGUIDmdiTicketTabTLCancel
        GGUIDmdiTicketTabTLLinkTicket
        GGUIDmdiTicketTabMoreInfo
        GGUIDmdiTicketTabTLAccessControl
    End Enum

    ''' <summary>
    ''' Implicit members run from EUIDDUIData = 0 to EUIDDMoreInfoRegExprLabels = 71. Each explicit
    ''' value restarts the count, and the gaps it leaves (72 to 77, for instance) belong to no
    ''' member.
    ''' </summary>
    Enum EUIDataDomain
        EUIDDUIData
        EUIDDData
        EUIDDconnect
        EUIDDCustomerTypeList
        EUIDDTicketList
        EUIDDTicket
        EUIDDfrmContractList
        EUIDDSupportList
        EUIDDProductTypeList
        EUIDDSupport
        EUIDDUnitList
        EUIDDUnit
        EUIDDPriceGroupList
        EUIDDNewPriceGroup
        EUIDDPriceGroupDescribed
        EUIDDNewPriceGroupDescribed
        EUIDDNewPriceGroupDiscount
        EUIDDPriceGroupDiscount
        EUIDDProductType
        EUIDDCustomerType
        EUIDDBackgroundList
        EUIDDBackground
        EUIDDPrintingFormatList
        EUIDDPrintingFormat
        EUIDDGroupList
        EUIDDEMoreInfoType
        EUIDDEMoreInfoProcess
        EUIDDMoreInfoList
        EUIDDMoreInfo
        EUIDDPrice
        EUIDDInfoListlist
        EUIDDGroup
        EUIDDNewGroup
        EUIDDNewTicket
        EUIDDECalendarType
        EUIDDCalendarList
        EUIDDNewCalendar
        EUIDDCalendar
        EUIDDNewPrintingFormat
        EUIDDDurationLabel
        EUIDDPrintingFormatStyle
        EUIDDEFieldDisplayFormat
        EUIDDEFieldWritingDirection
        EUIDDEFieldULCase
        EUIDDCalendarDays
        EUIDDParamTicketList
        EUIDDNewParamTicket
        EUIDDParamTicket
        EUIDDCalendarAuto
        EUIDDCalendarAutoDays
        EUIDDCalendarDayCode
        EUIDDCalendarDayCodes
        EUIDDPackageList
        EUIDDPackage
        EUIDDNewPackage

        EUIDDCurrencyList
        EUIDDCurrency
        EUIDDERoundRule

        EUIDDPaymentTypeList
        EUIDDPaymentType
        EUIDDTaxList
        EUIDDTax
        EUIDDPaymentTypeTape
        EUIDDCompany
        EUIDDAccount
        EUIDDPeriodType
        EUIDDRate

        EUIDDReceipt
        EUIDDContractCustomerList
        EUIDDContractCustomer
        EUIDDNewContractCustomer

        EUIDDMoreInfoRegExprLabels

        ''' <summary>
        ''' The implicit run above ends at 71, so adding seven or more members before this one would
        ''' make values collide with 78. Visual Basic accepts duplicate enum values without
        ''' complaint.
        ''' </summary>
        EUIDDCashdeskList = 78
        EUIDDCashDesk
        EUIDDCashDeskModelList
        EUIDDCashDeskModel
        EUIDDNewCashDeskModel

        EUIDDCalendarDayList
        EUIDDCalendarActList
        EUIDDCalendarWeaList
        EUIDDCalendarSaleList

        EUIDDCompanyList
        EUIDDNewCompany

        EUIDDUserList
        EUIDDNewUser
        EUIDDUser

        EUIDDPrintTicketList
        EUIDDReportTicketDetail
        EUIDDReportLinkTicketDetail
        EUIDDReportLinkMoreInfoDetail

        EUIDDPrintPriceGroupList
        EUIDDReportPriceGroup
        EUIDDTitleList
        EUIDDStandardContract

        EUIDDStandardContractList

        EUIDDNewStandardContract
        EUIDDNewBlockContract

        EUIDDPermissionType
        EUIDDInfoList
        EUIDDNewInfoList
        EUIDDInfoListItem
        EUIDDReportPriceGroupList

        EUIDDConfig

        EUIDDETicketInfoType
        EUIDDReportProductType
        EUIDDReportCustomerType
        EUIDDReportUnit
        EUIDDReportPaymentType
        EUIDDReportCashDesk
        EUIDDReportCashDeskModel
        EUIDDReportSupport
        EUIDDReportBackground
        EUIDDReportTax
        EUIDDPrintGroupTicketList
        EUIDDReportGroupTicketList
        EUIDDReportTicketGroupTicketList
        EUIDDReportGroupTicketDetail
        EUIDDReportCalendar
        EUIDDPrintCalendarList
        EUIDDReportCalendarPeriod
        EUIDDPrintGroupTicketHideList
        EUIDDReportPrintingFormatList
        EUIDDPrintPrintingFormatList
        EUIDDReportPrintingFormatBackgroundList
        EUIDDReportPrintingFormatTextFieldList
        EUIDDPrintParamTicketList
        EUIDDReportTCurrency
        EUIDDReportExchangeRate
        EUIDDReportInfoListList
        EUIDDReportMoreInfo
        EUIDDPrintDayCalendarList
        EUIDDReportDayCalendar
        EUIDDReportCompany
        EUIDDPrintActCalendarList
        EUIDDPrintSaleCalendarList
        EUIDDPrintPackageList
        EUIDDReportPackageList
        EUIDDReportContractCustomer
        EUIDDReportStandardConttractList

        ''' <summary>
        ''' The run above ends at EUIDDReportStandardConttractList = 144, leaving 145 and 146
        ''' unused.
        ''' </summary>
        EUIDDReportUserList = 147

        EUIDDAdvertList
        EUIDDAdvert
        EUIDDReportAdvert

        ''' <summary>
        ''' 151 is unused; EUIDDPaper is 153, EUIDDReportPaper 154 and EUIDDBedContractList 155.
        ''' </summary>
        EUIDDPaperList = 152
        EUIDDPaper
        EUIDDReportPaper

        EUIDDBedContractList

        EUIDDLanguage = 157

        EUIDDfrmNewUnit
        EUIDDfrmValidity

        ''' <summary>
        ''' This jumps from EUIDDfrmValidity = 159; the members below run from 173 to
        ''' EUIDDEIRollUpCompany = 176.
        ''' </summary>
        EUIDDEFieldPictureFormat = 172

        EUIDDPictureLoadedList
        EUIDDPictureLoaded
        EUIDDReportPictureLoaded

        EUIDDEIRollUpCompany

        EUIDDPrintBedContractList = 182

        ''' <summary>
        ''' The members below run from here to EUIDDEBarStyle = 198 before the jump to 203.
        ''' </summary>
        EUIDDReportInfoList = 192
        EUIDDPrintInfoListList
        EUIDDPrintContractCustomerList
        EUIDDReportContractCustomerList

        EUIDDPrintList
        EUIDDEBarFormat
        EUIDDEBarStyle

        EUIDDReportPrintingFormatTicketList = 203
        EUIDDReportReservationContractList
        EUIDDReportReservationContract

        EUIDDPrintCashDeskModelList = 209

        EUIDDIban = 221

        EUIDDNamesManager

        EUIDDCalendarShowList = 224
        EUIDDPrintShowCalendarList
        EUIDDReportShowCalendar

        EUIDDEAutomatType
        EUIDDReservedCriteria
        ''' <summary>
        ''' EUIDDReservedCriteria above is 228, so 229 is skipped; the members below count up from
        ''' 231 to EUIDDDeliveryNoteMode = 253.
        ''' </summary>
        EUIDDOPOSUsage = 230

        EUIDDEAutomatDisplayMode
        EUIDDSupportTypeList
        EUIDDSupportType

        EUIDDCoderHeating
        EUIDDPaylaterLinearContract
        EUIDDPaylaterLinearContractList
        EUIDDReportPaylaterLinearContractList
        EUIDDPaylaterNoLinearContract
        EUIDDPaylaterNoLinearContractList
        EUIDDReportPaylaterNoLinearContractList
        EUIDDNewProfile
        EUIDDProfile
        EUIDDProfileList
        EUIDDReportProfileList

        EUIDDSortedList
        EUIDDDeliveryNoteFormat

        EUIDDfrmNewCoderHeating

        EUIDDSupportTypeReport

        EUIDDSiteProfileList

        EUIDDSiteProfile

        EUIDDValidOrNot
        EUIDDfrmMailList
        EUIDDDeliveryNoteMode
    End Enum

End Module
