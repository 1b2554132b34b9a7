''' <summary>
''' Holds the program's shared enumerations as nested types, so callers write
''' GDeclaration.EName.Member, as GFileExp and GExport do. Most enums number their members from 0
''' upward. Several give meaning to the value itself: powers of two in EComparison and EExportType,
''' a -1 "none" member in ERefCriteria, and gaps or no zero member in EDefaultRunningDate and
''' ESystemLimit. An unassigned enum variable in Visual Basic holds 0, so the member numbered 0, or
''' the lack of one, decides what an uninitialised field means.
''' </summary>
Public Class GDeclaration
    ''' <summary>
    ''' Domain numbers that are passed together with a message number when messages or errors are
    ''' looked up. GFileExp passes EGGEXPDGFileExp (11) with its own error number to Error.Init, and
    ''' GExport.EReportLine is documented as messages of EGGEXPDReportLine (41). Values run from 0
    ''' to 57 with no gaps.
    ''' </summary>
    Public Enum EGGEXPDomain
        EGGEXPDRefInfo = 0
        EGGEXPDGMLine = 1
        EGGEXPDGMColExp = 2
        EGGEXPDRefCriteria = 3
        ''' <summary>
        ''' Declared before EGGEXPDComparison even though its value is 5 and the latter's is 4. Only
        ''' the assigned numbers matter, so reordering these lines changes nothing, while editing a
        ''' number changes what every use of the member passes.
        ''' </summary>
        EGGEXPDfrmTranslation = 5
        EGGEXPDComparison = 4
        EGGEXPDOperation = 6
        EGGEXPDGMLimit = 7
        EGGEXPDGMBatch = 8
        EGGEXPDGMTableExp = 9
        EGGEXPDfrmLine = 10
        EGGEXPDGFileExp = 11
        EGGEXPDfrmBatchList = 12
        EGGEXPDGMExport = 13
        EGGEXPDTypeExp = 14
        EGGEXPDfrmBatch = 15
        EGGEXPDfrmExportList = 16
        EGGEXPDfrmTableExpList = 17
        EGGEXPDfrmLineList = 18
        EGGEXPDfrmTranslationList = 19
        EGGEXPDfrmLimitList = 20
        EGGEXPDfrmExport = 21
        EGGEXPDfrmTableExp = 22
        EGGEXPDfrmColExp = 23
        EGGEXPDfrmLimit = 24
        EGGEXPDfrmValue = 25
        EGGEXPDfrmWorking = 26
        EGGEXPDFileType = 27
        EGGEXPDfrmDates = 28
        EGGEXPDfrmFileExp = 29
        EGGEXPDSort = 30
        EGGEXPDSaleOperationType = 31
        EGGEXPDObjectNames = 32
        EGGEXPDTrace = 33
        EGGEXPDSummary = 34
        EGGEXPDGMLimitCriteria = 35
        EGGEXPDGMTranslation = 36
        EGGEXPDSpecialTranslation = 37
        EGGEXPDDataType = 38
        EGGEXPDfrmRefInfoList = 39
        EGGEXPDReportTranslation = 40
        EGGEXPDReportLine = 41
        EGGEXPDfrmLimitCriteria = 42
        EGGEXPDBooleanValue = 43
        EGGEXPDGMNumCounter = 44
        EGGEXPDWorkingDate = 45
        EGGEXPDfrmNumCounterList = 46
        EGGEXPDfrmNumCounter = 47
        EGGEXPDRefInfoComment = 48
        EGGEXPDLateFunction = 49
        EGGEXPDEarlyFunction = 50
        EGGEXPDBatchTreeList = 51
        EGGEXPDDefaultRunningDates = 52
        EGGEXPDSystemLimit = 53
        EGGEXPDRunGlobalErrMsg = 54
        EGGEXPDHeadLineType = 55
        EGGEXPDGlobalMessage = 56
        EGGEXPDTraceLevel = 57
    End Enum
    ''' <summary>
    ''' Yes is 1 here, but in Visual Basic CInt(True) is -1. Converting a Boolean with CInt
    ''' therefore does not give EBVYes, while False does map to EBVNo (0).
    ''' </summary>
    Public Enum EBooleanValue
        EBVNo = 0
        EBVYes = 1
    End Enum
    ''' <summary>
    ''' EWDNone is 0, so a field of this type that is never assigned means no working date rather
    ''' than one of the ten date kinds numbered 1 to 10.
    ''' </summary>
    Public Enum EWorkingDate
        EWDNone = 0
        EWDAccountingDate = 1
        EWDInvoiceValidationDate = 2
        EWDInvoicePaymentDate = 3
        EWDOperationDate = 4
        EWDInsertDate = 5
        EWDUpdateDate = 6
        EWDInvoiceDate = 7
        EWDEncashDate = 8
        EWDStartValidityDate = 9
        EWDEndValidityDate = 10
    End Enum
    ''' <summary>
    ''' Numbered 0 to 3 with no "none" member, so the default value 0 already selects
    ''' ERGEMFieldNotValid.
    ''' </summary>
    Public Enum ERunGlobalErrMsg
        ERGEMFieldNotValid = 0
        ERGEMLimitNotUsed = 1
        ERGEMSDCustomerTypeNotFound = 2
        ERGEMSDValidityNotFound = 3
    End Enum
    ''' <summary>
    ''' Contiguous from 0 to 12; the default value 0 is ESMResultTitle.
    ''' </summary>
    Public Enum ESummaryMessage
        ESMResultTitle = 0
        ESMRunMode = 1
        ESMAutomatic = 2
        ESMManual = 3
        ESMUser = 4
        ESMStartDate = 5
        ESMEndDate = 6
        ESMStartRun = 7
        ESMEndRun = 8
        ESMResult = 9
        ESMSuccess = 10
        ESMFail = 11
        ESMDRunDuration = 12
    End Enum
    ''' <summary>
    ''' Contiguous from 0 to 17 with no "none" member. ETMError and ETMWarning sit at 10 and 11,
    ''' between the progress steps and the ETMClass to ETMCode group.
    ''' </summary>
    Public Enum ETraceMessage
        ETMArchiveCreating = 0
        ETMStartWork = 1
        ETMFindPrevious = 2
        ETMCopyPrevious = 3
        ETMCopyFile = 4
        ETMEndWork = 5
        ETMConsultingDB = 6
        ETMCreatingWorkTable = 7
        ETMInsertingData = 8
        ETMInsertions = 9
        ETMError = 10
        ETMWarning = 11
        ETMClass = 12
        ETMMethod = 13
        ETMDescription = 14
        ETMCode = 15
        ETMSortingTableExp = 16
        ETMBalancingTableExp = 17
    End Enum
    ''' <summary>
    ''' Starts at 1, so nothing is numbered 0 and a default-initialised variable of this type
    ''' matches neither running-date limit.
    ''' </summary>
    Public Enum ESystemLimit
        ESLStartRunningDate = 1
        ESLEndRunningDate = 2
    End Enum
    ''' <summary>
    ''' Contiguous from 0 to 5. The default 0 is ESTComm, not ESTDefaultValue, which is 5.
    ''' </summary>
    Public Enum EAccSystem
        ESTComm = 0
        ESTBed = 1
        ESTSignP = 2
        ESTSignN = 3
        ESTSepVal = 4
        ESTDefaultValue = 5
    End Enum
    ''' <summary>
    ''' Contiguous from 0 to 5, so a field left at its default holds EDTText.
    ''' </summary>
    Public Enum EDataType
        EDTText = 0
        EDTNum = 1
        EDTDate = 2
        EDTSign = 3
        EDTAmount = 4
        EDTBoolean = 5
    End Enum
    ''' <summary>
    ''' Each member is a distinct power of two from 1 to 32, so several can be combined with Or and
    ''' tested with And. For example, ECEgal Or ECGreater gives 6, and 6 And ECLower is 0.
    ''' ECGreaterEgal (16) is its own bit and is a different value from ECEgal Or ECGreater (6). No
    ''' member is 0, which is what an unassigned variable holds.
    ''' </summary>
    Public Enum EComparison
        ECDiff = 1
        ECEgal = 2
        ECGreater = 4
        ECLower = 8
        ECGreaterEgal = 16
        ECLowerEgal = 32
    End Enum
    ''' <summary>
    ''' Both this enum and ELateFunction have a Minus member, but with different numbers. Casting a
    ''' value across changes the member: EEFMinus (1) read as ELateFunction is ELFSign. Only the
    ''' None members, both 0, keep their meaning.
    ''' </summary>
    Public Enum EEarlyFunction
        EEFNone = 0
        EEFMinus = 1
    End Enum
    Public Enum ELateFunction
        ELFNone = 0
        ELFSign = 1
        ELFAbs = 2
        ELFMinus = 3
    End Enum
    ''' <summary>
    ''' ERCNone is -1 rather than 0, so 0 is ERCPaymentType. A variable of this type that was never
    ''' assigned selects the payment-type criterion, not none. The real criteria run from 0 to 29
    ''' with no gaps.
    ''' </summary>
    Public Enum ERefCriteria
        ERCNone = -1
        ERCPaymentType = 0
        ERCCashDesk = 1
        ERCCashDeskModel = 2
        ERCUser = 3
        ERCContractCustomerCode = 4
        ERCContractCustomerType = 5
        ERCTicket = 6
        ERCTicketAcc = 7
        ERCContractType = 8
        ERCSaleOperationType = 9
        ERCCCOrderEntry = 10
        ERCTicketType = 11
        ERCInvoicingGroup = 12
        ERCClientType = 13
        ERCPriceGroup = 14
        ERCIPPType = 15
        ERCTicketPrice = 16
        ERCEndValidityDate = 17
        ERCIPCode = 18
        ERCMoreInfoCode = 19
        ERCMoreInfoValue = 20
        ERCClientCardType = 21
        ERCBadgeHistoValid = 22
        ERCILettering = 23
        ERCSaleDeposit = 24
        ERCClientExternalRef = 25
        ERCClientCard = 26
        ERCFamilyCode = 27
        ERCStartValidityDate = 28
        ERCLoyaltyContract = 29
    End Enum
    ''' <summary>
    ''' GFileExp.GetEncoding turns Unicode into Encoding.Unicode and UTF8 into Encoding.UTF8. ANSI,
    ''' and any number outside 0 to 2, falls to Encoding.Default. ANSI is also GFileExp's initial
    ''' setting.
    ''' </summary>
    Public Enum EEncodingMode
        ANSI = 0
        UTF8 = 1
        Unicode = 2
    End Enum
    ''' <summary>
    ''' Only EFTTrace makes GFileExp.Init keep the trace level passed to it; the other two types
    ''' leave the stored level unchanged.
    ''' </summary>
    Public Enum EFileType
        EFTBatch = 0
        EFTTrace = 1
        EFTSummary = 2
    End Enum
    ''' <summary>
    ''' Ordered by detail. GFileExp.TraceLine writes a message when its level is at most the file's
    ''' maximum. A maximum of ETLTableExp (3) lets through levels 0 to 3, including GExport.Trace at
    ''' ETLExport (2), and drops ETLLine (4).
    ''' </summary>
    Public Enum ETraceLevel
        ETLNone = 0
        ETLBatch = 1
        ETLExport = 2
        ETLTableExp = 3
        ETLLine = 4
    End Enum
    ''' <summary>
    ''' EETNone is 0 and every other member is a distinct power of two up to 16384, so export kinds
    ''' can be combined with Or and tested with And. For example, EETSale Or EETInvoice is 5, and 5
    ''' And EETPayment is 0.
    ''' </summary>
    Public Enum EExportType
        EETNone = 0
        EETSale = 1
        EETPayment = 2
        EETInvoice = 4
        EETContractCustomer = 8
        EETInvoicePayment = 16
        EETFilePath = 32
        EEVoucher = 64
        EEClient = 128
        EEClientSale = 256
        EEClientPayment = 512
        EEClientBadgeHisto = 1024
        EEFreeTimeTickets = 2048
        EETPaymentOrder = 4096
        EETSaleCTNum = 8192
        EETMileHisto = 16384
    End Enum
    ''' <summary>
    ''' EONone is 0, so an unassigned operation is none; the real operations are numbered 1 to 5.
    ''' </summary>
    Public Enum EOperation
        EONone = 0
        EOGroup = 1
        EOSum = 2
        EOCount = 3
        EOMin = 4
        EOMax = 5
    End Enum
    ''' <summary>
    ''' Contiguous from 0 to 7 with no "none" member; the default 0 is EONBatch.
    ''' </summary>
    Public Enum EObjectName
        EONBatch = 0
        EONExport = 1
        EONTableExp = 2
        EONLine = 3
        EONColExp = 4
        EONLimit = 5
        EONTranslation = 6
        EONNumCounter = 7
    End Enum
    ''' <summary>
    ''' ESNone is 0, so an unassigned sort holds no direction.
    ''' </summary>
    Public Enum ESort
        ESNone = 0
        ESAsc = 1
        ESDesc = 2
    End Enum
    Public Enum EGlobalMessage
        EGMComment = 0
    End Enum
    ''' <summary>
    ''' EHLTNone is 0, so a default value selects no head line.
    ''' </summary>
    Public Enum EHeadLineType
        EHLTNone = 0
        EHLTRefInfoLabel = 1
        EHLTColExpComment = 2
    End Enum
    ''' <summary>
    ''' There is no member for 0, 3 or 4: values jump from EDRDToday (2) to EDRDStartMonth (5), so
    ''' 0, 3 or 4 match nothing. Previous weekdays run Monday to Sunday as 11 to 17 and next
    ''' weekdays as 18 to 24, so each Next member is its Previous member plus 7. For example,
    ''' EDRDPreviousFriday (15) + 7 = EDRDNextFriday (22).
    ''' </summary>
    Public Enum EDefaultRunningDate
        EDRDLastEndDatePlusOne = 1
        EDRDToday = 2
        EDRDStartMonth = 5
        EDRDEndMonth = 6
        EDRDStartLastMonth = 7
        EDRDEndLastMonth = 8
        EDRDStartSeason = 9
        EDRDEndSeason = 10
        EDRDPreviousMonday = 11
        EDRDPreviousTuesday = 12
        EDRDPreviousWednesday = 13
        EDRDPreviousThursday = 14
        EDRDPreviousFriday = 15
        EDRDPreviousSaturday = 16
        EDRDPreviousSunday = 17
        EDRDNextMonday = 18
        EDRDNextTuesday = 19
        EDRDNextWednesday = 20
        EDRDNextThursday = 21
        EDRDNextFriday = 22
        EDRDNextSaturday = 23
        EDRDNextSunday = 24
        EDRDEndDateMinusOffset = 25
        EDRDTodayPlusOffset = 26
        EDRDTodayMinusOffset = 27
    End Enum
    ''' <summary>
    ''' Runs from 0 to 229 in declaration order, and ERINone is 0, so the default value means none.
    ''' The fixed date, number, text and separator members (1 to 4) come before the codes named
    ''' after data.
    ''' </summary>
    Public Enum ERefInfoCode
        ERINone = 0
        ERIFixedDate = 1
        ERIFixedNumber = 2
        ERIFixedText = 3
        ERISeparator = 4
        ERI_PaymentType_Code = 5
        ERIAccountingDate = 6
        ERIAmount = 7
        ERI_Client_PaymentID = 8
        ERI_CC_TaxID = 9
        ERI_CC_Code = 10
        ERI_CC_Name = 11
        ERI_Ticket_UsageCode = 12
        ERI_Ticket_Label = 13
        ERIAccountingDayNumber = 14
        ERI_I_Code = 15
        ERITaxAmount = 16
        ERI_CC_Type = 17
        ERI_PaymentType_Label = 18
        ERI_BH_CardSystemCode = 19
        ERICashDeskModel_Code = 20
        ERICashDesk_Code = 21
        ERI_CC_Address1 = 22
        ERI_CC_Address2 = 23
        ERI_CC_Address3 = 24
        ERI_CC_PostCode = 25
        ERI_CC_Country = 26
        ERITicketAccGroup_Code = 27
        ERI_I_InvoiceDate = 28
        ERI_I_PaymentDate = 29
        ERI_I_AmountHT = 30
        ERITaxRate = 31
        ERIUserCode = 32
        ERIPositionNumber = 33
        ERI_PO_Difference = 34
        ERI_Ticket_FullCode = 35
        ERI_BH_ContractType = 36
        ERI_CC_Town = 37
        ERI_CC_TelephonNumber = 38
        ERI_CC_FaxNumber = 39
        ERI_CC_Mail = 40
        ERI_CC_Comment = 41
        ERI_CC_Contract_Code = 42
        ERI_CC_Nationality = 43
        ERI_CC_DateOfPayment = 44
        ERI_I_InvoiceAmount = 45
        ERI_BH_ContractCode = 46
        ERI_Client_Address4 = 47
        ERI_I_TermPayDetailAmount = 48
        ERI_I_SalePayDetailAmount = 49
        ERI_I_PartialPayment = 50
        ERI_I_ExtraDiscount = 51
        ERI_I_DetailAmount = 52
        ERI_ID_TaxAmount = 53
        ERI_ID_AmountHT = 54
        ERI_ID_Amount = 55
        ERI_ID_TaxRate = 56
        ERI_PO_CurrencyCode = 57
        ERI_CC_BillingPeriod = 58
        ERI_SPD_Amount = 59
        ERI_SPD_OperationDate = 60
        ERI_ID_OperationDate = 61
        ERI_Currency_Code = 62
        ERI_Currency_CodeAlpha = 63
        ERI_Currency_Label = 64
        ERI_BH_DeliveryDate = 65
        ERI_BH_Valid = 66
        ERI_BH_CauseDate = 67
        ERI_BH_CauseListCode = 68
        ERI_BH_EndValidityDate = 69
        ERI_I_TaxAmount = 70
        ERI_BH_NumBadge = 71
        ERI_Ticket_MaxUnit = 72
        ERI_ID_AccountingDate = 73
        ERI_SPD_AccountingDate = 74
        ERI_Contract_Code = 75
        ERI_Contract_Label = 76
        ERI_CC_UpdateDate = 77
        ERI_CC_DefaultPayment = 78
        ERI_IP_PaymentDate = 79
        ERI_IP_Code = 80
        ERI_IP_Comment = 81
        ERI_IP_ExternalRef = 82
        ERI_CC_DateOfPaymentType = 83
        ERICompanyCode = 84
        ERI_PO_AmountWithDiff = 85
        ERI_Ticket_SD_CustomerType = 86
        ERI_Ticket_SD_Validity = 87
        ERIAmountHT = 88
        ERINumControlTicket = 89
        ERI_IP_Lettering = 90
        ERIStartDate = 91
        ERIEndDate = 92
        ERIQuantity = 93
        ERISecondAmount = 94
        ERI_PORD_Comment = 95
        ERI_CC_IBAN_Num = 96
        ERI_CC_IBAN_Label = 97
        ERI_PO_CurrencyAmount = 98
        ERIProductType = 99
        ERICustomerType = 100
        ERIUnit = 101
        ERIDuration = 102
        ERIStartRunDate = 103
        ERIPriceGroupCode = 104
        ERI_Season_Code = 105
        ERI_Season_Label = 106
        ERI_Season_StartDate = 107
        ERI_Season_EndDate = 108
        ERIVoucher = 109
        ERI_Ticket_Price = 110
        ERI_Ticket_StartValidityDate = 111
        ERI_Ticket_EndValidityDate = 112
        ERI_RunningBatch_Code = 113
        ERI_RunningBatch_Label = 114
        ERI_RunningBatch_UserCode = 115
        ERIOperationDate = 116
        ERINumCounter = 117
        ERITicketTypeGroup_Code = 118
        ERIInvoicingGroup_Code = 119
        ERIOperationDateDay = 120
        ERI_Client_Code = 121
        ERI_Client_Name = 122
        ERI_Client_Surname = 123
        ERI_Client_Sex = 124
        ERI_Client_BirthDate = 125
        ERI_Client_Address1 = 126
        ERI_Client_Address2 = 127
        ERI_Client_Address3 = 128
        ERI_Client_PostCode = 129
        ERI_Client_Town = 130
        ERI_Client_TelephonNumber = 131
        ERI_Client_FaxNumber = 132
        ERI_Client_Mail = 133
        ERI_Client_Comment = 134
        ERI_Client_InsertDate = 135
        ERI_CC_BAddress1 = 136
        ERI_CC_BAddress2 = 137
        ERI_CC_BAddress3 = 138
        ERI_CC_BPostCode = 139
        ERI_CC_BTown = 140
        ERI_CC_BCountry = 141
        ERI_ID_Quantity = 142
        ERI_ID_UnitPrice = 143
        ERI_ID_Voucher = 144
        ERI_SPD_Voucher = 145
        ERI_ID_Label = 146
        ERI_SPD_Label = 147
        ERI_CC_ContactName = 148
        ERI_CC_ContactSurname = 149
        ERI_Client_Ref = 150
        ERI_PORD_Code = 151
        ERI_Client_Type = 152
        ERI_RunningExport_Code = 153
        ERI_RunningExport_Label = 154
        ERI_RunningTableExp_Code = 155
        ERI_RunningTableExp_Label = 156
        ERI_RunningTableExp_LineNum = 157
        ERI_RunningExport_LineNum = 158
        ERI_InternalRef = 159
        ERI_CashState_InternalRef = 160
        ERI_OperationType = 161
        ERI_MainInternalRef = 162
        ERI_Ticket_ShortCode = 163
        ERI_Ticket_MinUnit = 164
        ERI_Ticket_DiscountRate = 165
        ERI_Order_Code = 166
        ERI_Ticket_NumFirstTicket = 167
        ERI_MoreInfo_Code = 168
        ERI_MoreInfo_Info = 169
        ERI_MainCurrency_Code = 170
        ERI_MainCurrency_CodeAlpha = 171
        ERI_MainCurrency_Label = 172
        ERI_Ticket_Usage = 173
        ERI_MoreInfo_NumOrder = 174
        ERI_MoreInfo_Quantity = 175
        ERI_I_Lettering = 176
        ERISign = 177
        ERI_RunningBatch_LineNum = 178
        ERI_VersionG7 = 179
        ERI_I_CreationDate = 180
        ERI_CC_InsertDate = 181
        ERI_IP_InsertDate = 182
        ERI_RunningExportNumOrder = 183
        ERI_RunningTableExpNumOrder = 184
        ERITransactionCode = 185
        ERI_Client_SaleID = 186
        ERI_NbRefUnit = 187
        ERI_Client_Country = 188
        ERI_Client_Mobile = 189
        ERI_Client_Family_Ref = 190
        ERI_Client_Family_Code = 191
        ERI_Client_Family_Chef = 192
        ERI_Client_Mailing = 193
        ERI_PORD_ExternalRef = 194
        ERI_PORD_Amount = 195
        ERI_PORD_EncashDate = 196
        ERI_PORD_InsertDate = 197
        ERI_CC_ExternRef = 198
        ERI_CC_ContactJob = 199
        ERI_CC_BContactName = 200
        ERI_CC_BTelephonNumber = 201
        ERI_CC_BFaxNumber = 202
        ERI_CC_BMail = 203
        ERI_CC_IBAN_BankName = 204
        ERI_CC_IBAN_BankBIC = 205
        ERI_CC_IBAN_BankAddress1 = 206
        ERI_CC_IBAN_BankAddress2 = 207
        ERI_CC_IBAN_BankPostCode = 208
        ERI_CC_IBAN_BankTown = 209
        ERI_CC_IBAN_BankCountry = 210
        ERI_CC_ActivityCode = 211
        ERI_CC_LegalStatus = 212
        ERI_CC_Contract_Type = 213
        ERI_ID_Reference = 214
        ERI_Ticket_NumControl = 215
        ERI_Ticket_CTNUM = 216
        ERI_NbTicketRefUnit = 217
        ERI_Ticket_UPID = 218
        ERI_Ticket_CTNUM_LuhnKey = 219
        ERI_BH_NumBadge_LuhnKey = 220
        ERI_I_StartDate = 221
        ERI_I_EndDate = 222
        ERI_MH_Quantity = 223
        ERI_MH_LinkedCard = 224
        ERI_I_DetailLine = 225
        ERI_Client_CommercialMailing = 226
        ERI_Client_ThirdPartMailing = 227
        ERITicketTypeGroup_Code2 = 228
        ERITicketTypeGroup_Code3 = 229
    End Enum
End Class
