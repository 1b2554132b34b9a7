''' <summary>
''' Defines the program's shared enumerated codes, plus one public field, as members of a module.
''' Because Visual Basic promotes a module's members to its containing namespace, other code can use
''' them without the `GDeclaration` prefix. Many enums pin explicit numbers and the rest count up
''' from 0, so each member's stored integer is fixed by its position or its assignment.
''' </summary>
Public Module GDeclaration

    ''' <summary>
    ''' The numbering has gaps: 2, 4 and 6 through 10 are unused, so 3 jumps straight to 5 and then
    ''' to 11.
    ''' </summary>
    Public Enum EGGCDomain
        EGGCGMClient = 0
        EGGCGDallaBex = 1
        EGGCSexe = 3
        EUIDDTitleList = 5
        EGGCGClient = 11
        EGGCDSaleHistoGrpCriteria = 12
        EGGCDPaymentHistoGrpCriteria = 13
        EGGCClientSaleOperation = 14
        EGGCClientPaymentOperation = 15
        EGGCValidateGCConfig = 16
        EGGCDOrderHistoGrpCriteria = 17
        EGGCDPaymentOrderHistoGrpCriteria = 18
        EGGCGMOrder = 19
        EGGCGMoreInfoAutorised = 20
        EGGCGMSaleClient = 21
        EGGCGFamily = 22
        EGGCGMFamily = 23
        EGGCGMember = 24
        EGGCGCConfig = 25
        EGGCGRefCriteriaAdvanced = 26
        EGGCGComparison = 27
        EGGCGMLimit = 28
        EGGCGDataType = 29
        EGGCGBooleanValue = 30
        EGGCGKindValue = 31
        EGGCGLimit = 32
        EGGCDMilesHistoGrpCriteria = 33
        EGGCGBadgeHisto = 34
    End Enum

    ''' <summary>
    ''' The members carry no explicit values, so they run 0 through 12, with ECMSale as 0 and
    ''' ECMMilesAccountOwnerSelection as 12.
    ''' </summary>
    Public Enum ECallMode
        ECMSale
        ECMSearch
        ECMClient
        ECMOrder
        ECMFollowup
        ECMFamily
        ECMMailing
        ECMPaymentOrder
        ECMOrderArchive
        ECMMilesCredit
        ECMMilesDebit
        ECMMilesReset
        ECMMilesAccountOwnerSelection
    End Enum

    ''' <summary>
    ''' EICNone is 0, so an unassigned EInfoClient variable reads as EICNone.
    ''' </summary>
    Public Enum EInfoClient
        EICNone
        EICCode
        EICName
        EICSurname
        EICBirthdayDate
        EICNationality
        EICSex
        EICAddress1
        EICAddress2
        EICAddress3
        EICAddress4
        EICPostCode
        EICTown
        EICCountry
        EICPhoto
        EICCardNumber
        EICValidCardNumber
        EICMail
    End Enum

    ''' <summary>
    ''' There is no member for 0, so an unassigned variable of this type holds 0 rather than a named
    ''' value.
    ''' </summary>
    Public Enum ECardQuantity
        ECQOneCard = 1
        ECQMoreCard = 2
    End Enum

    Public Enum EInfoLabelType
        EILTList
        EILTCashDeskModel
        EILTB2BCustomer
    End Enum

    ''' <summary>
    ''' EIDCBadge takes the next value after the explicit 1, which is 2.
    ''' </summary>
    Public Enum EIDClient
        EIDCCashDesk = 1
        EIDCBadge
    End Enum

    Public Enum EBooleanValue
        EBVNo = 0
        EBVYes = 1
    End Enum

    Public Enum EMileOperationType
        EMOTAuto = 1
        EMOTManual = 2
    End Enum

    Public Enum EOrderInvoice
        EOIAlways
        EOINever
        EOIAskFor
    End Enum

    ''' <summary>
    ''' This is shared, program-wide state. Declaring it above its enum is legal, and it starts at
    ''' 0, which is EPRClientList, that enum's only member.
    ''' </summary>
    Public PrintList As EPrintReport

    Public Enum EPrintReport
        EPRClientList
    End Enum

    Public Enum EDataType
        EDTText
        EDTNum
        EDTDate
        EDTSign
        EDTAmount
        EDTBoolean
        EDTKind
    End Enum

    ''' <summary>
    ''' Each member is a distinct power of two, so Or-combinations stay distinguishable. For
    ''' example, ECGreater Or ECEgal is 6, which differs from ECGreaterEgal at 16.
    ''' </summary>
    Public Enum EComparison
        ECDiff = 1
        ECEgal = 2
        ECGreater = 4
        ECLower = 8
        ECGreaterEgal = 16
        ECLowerEgal = 32
    End Enum

    Public Enum EKindValue
        EKVMan
        EKVWomen
    End Enum

    Public Enum ELimitCriteriaType
        ELCTDate
        ELCTYear
        ELCTMonth
        ELCTDay
        ELCTMonthYear
        ELCTDayMonth
        ELCTDayYear
    End Enum

    ''' <summary>
    ''' The values start at 1, so 0 names no criteria type.
    ''' </summary>
    Public Enum ERefCriteriaType
        ERCTClient = 1
        ERCTOrder = 2
        ERCTPaymentOrder = 3
    End Enum

    ''' <summary>
    ''' Because ERCANone is -1, ERCAClientCode becomes 0 and the rest count up from there.
    ''' ERCAOrderCode is 30, ERCAPayOrderCode is 45 and ERCAThirdPartMailingAutorized is 62.
    ''' </summary>
    Public Enum ERefCriteriaAdvanced
        ERCANone = -1
        ERCAClientCode
        ERCAClientName
        ERCAClientSurname
        ERCABirthDate
        ERCAPostalCode
        ERCACountry
        ERCANationality
        ERCAKind
        ERCAClientType
        ERCAClientCardType
        ERCABadgeHistoValid
        ERCAClientCreationDate
        ERCANPAI
        ERCAClientExternalRef
        ERCAFamilyExternalRef
        ERCANumCard
        ERCAEndValidityCard
        ERCACardCreationDate
        ERCASaleDate
        ERCAAccountDate
        ERCAContractCustomerCode
        ERCAPriceGroup
        ERCATicket
        ERCAPaymentType
        ERCANumberOfMember
        ERCASummonSales
        ERCASummonPayments
        ERCASummonBoughtTime
        ERCAMailingAutorized
        ERCAFamilyChef
        ERCAOrderCode
        ERCASendToHome
        ERCAOrderSource
        ERCAOrderStatus
        ERCASaleCDM
        ERCAExpectedSale
        ERCAOrderRecord
        ERCAOrderDate
        ERCAOrderEdition
        ERCAOrderCancelReason
        ERCAOrderCancel
        ERCAOrderExternalRef
        ERCAOrderClientCode
        ERCAOrderTicket
        ERCASummonOrders
        ERCAPayOrderCode
        ERCAPayOrderRecord
        ERCAPayOrderDate
        ERCAPayOrderPaymentType
        ERCAPayOrderCurrency
        ERCAPayOrderEncash
        ERCAPayOrderEndValidity
        ERCAPayOrderCancelReason
        ERCAPayOrderCancel
        ERCAPayOrderExternalRef
        ERCAPayOrderAmount
        ERCAPayOrderClientCode
        ERCASummonPaymentOrders
        ERCAEMail
        ERCAELastMilesDate
        ERCAEMilesAmount
        ERCACommercialMailingAutorized
        ERCAThirdPartMailingAutorized
    End Enum

    Public Enum EReportColFamily
        ERCFOther
        ERCFFCode
        ERCFFRef
        ERCFFLabel
        ERCFFType
        ERCFCCode
        ERCFCRef
        ERCFCName
        ERCMLink
    End Enum

    Public Enum EReportColOrder
        ERCOOther
        ERCOCode
        ERCOName
        ERCOSurname
        ERCOPostCode
        ERCOTown
        ERCOCountry
        ERCOCust
        ERCOType
        ERCOCRef
        ERCOFRef
    End Enum

    ''' <summary>
    ''' EOWTCurrent is 0, while the other members are the single bits 2, 4 and 8. The value 1 is
    ''' left unused.
    ''' </summary>
    Public Enum EOrderWorkTable
        EOWTCurrent = 0
        EOWTCancel = 2
        EOWTEdit = 4
        EOWTArchive = 8
    End Enum

    ''' <summary>
    ''' This enum uses the same 0, 2, 4, 8 layout as EOrderWorkTable, with EPOWTEncash in place of
    ''' EOWTEdit at 4.
    ''' </summary>
    Public Enum EPaymentOrderWorkTable
        EPOWTCurrent = 0
        EPOWTCancel = 2
        EPOWTEncash = 4
        EPOWTArchive = 8
    End Enum
    ''' <summary>
    ''' ETypMan is 0 and ETypWoMan is 1, the same order as EKindValue's EKVMan and EKVWomen.
    ''' </summary>
    Public Enum TypSex ' Sexe.
        ETypMan
        ETypWoMan
    End Enum

End Module
