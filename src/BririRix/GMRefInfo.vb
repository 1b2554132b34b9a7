''' <summary>
''' Keeps a table of reference-info entries keyed by numeric code, and answers lookups and filtered,
''' label-sorted lists from it. New only creates an empty collection, so InitRefInfo must run before
''' Find or either list method returns anything. Each entry holds a data type, a flag bitmask, a
''' translatable mark and a label taken from MMessage.FindMessage. IsFixedRefInfo and IsDBRefInfo
''' classify codes without reading the collection. GetListFromTypeExp and GetListForTranslation walk
''' the collection and pass clones to InsertRefInfo, which keeps the output sorted by label, using a
''' placeholder at position 1 that the callers remove.
''' </summary>
Class GMRefInfo

 ''' <summary>
 ''' Keyed by the code as a decimal string, e.g. code 17 is stored under "17".
 ''' </summary>
 Private RefInfos As GCollectionGRefInfo

 Sub New()
  RefInfos = New GCollectionGRefInfo
 End Sub

 ''' <summary>
 ''' Registers one entry per call with codes 1 to 227 in rising order, so the collection's insertion
 ''' order is code order. The arguments are code, data type, flag bitmask and translatable mark. The
 ''' trailing comments keep the entries' own names.
 ''' </summary>
 Sub InitRefInfo()

  ' Flag 32735 has every bit from 1 to 16384 set except 32, so it passes almost any single-bit
  ' filter in GetListFromTypeExp.
  AddNewRefInfo(1, 2, 32735, False) 'eri1_ExpCode
  AddNewRefInfo(2, 1, 32735, False) 'eri10_ExpLabel
  AddNewRefInfo(3, 0, 32767, False) 'eri1100_RunDate
  AddNewRefInfo(4, 0, 32767, True) 'eri1101_RunningExportCode
  AddNewRefInfo(5, 0, 4630, True) 'eri1102_RunningExportLabel
  AddNewRefInfo(6, 2, 9027, False) 'eri1103_DateBeginExp
  AddNewRefInfo(7, 4, 9043, False) 'eri1104_TotalLine
  AddNewRefInfo(8, 0, 512, False) 'eri1105_FileName
  AddNewRefInfo(9, 0, 13279, False) 'eri1106_UserCode
  AddNewRefInfo(10, 0, 13279, True) 'eri1107_UserLabel
  AddNewRefInfo(11, 0, 13279, False) 'eri1108_ListOfSeasons
  AddNewRefInfo(12, 0, 10561, True) 'eri1109_seasoncode
  AddNewRefInfo(13, 0, 10561, False) 'eri1110_seasonlabel
  AddNewRefInfo(14, 0, 9027, False) 'eri1111_DateEndExp
  AddNewRefInfo(15, 0, 4, False) 'eri1112_TimeSpentInSec
  ' Flag 8513 is 8192+256+64+1, so a filter on bit 4 rejects this entry while accepting one with
  ' flag 13279 (8192+4096+512+256+128+64+16+8+4+2+1).
  AddNewRefInfo(16, 4, 8513, False) 'eri1113_nbcustomer
  AddNewRefInfo(17, 0, 8, True) 'eri116_Language
  AddNewRefInfo(18, 0, 2, False) 'eri1200_Numrecs
  AddNewRefInfo(19, 0, 1024, False) 'eri1201_Error_Msg_List
  AddNewRefInfo(20, 0, 8259, True) 'eri1202_StatusBatchExp
  AddNewRefInfo(21, 0, 8515, True) 'eri1203_StatusTableBatchExp
  AddNewRefInfo(22, 0, 13279, False) 'eri1204_Title_TemplateVariable
  AddNewRefInfo(23, 0, 13279, False) 'eri1205_ListReplacement_Paradox
  AddNewRefInfo(24, 0, 13279, False) 'eri1206_DelimiteurChar
  AddNewRefInfo(25, 0, 13279, False) 'eri1207_DelimiterPattern
  AddNewRefInfo(26, 0, 13279, False) 'eri1208_SListGPJT
  AddNewRefinfo(27, 0, 8517, True) 'eri1209_StatusProgExp
  AddNewRefInfo(28, 2, 4, False) 'eri121_nbValCustomer
  AddNewRefInfo(29, 2, 4, False) 'eri122_NbValLegalEntity
  AddNewRefInfo(30, 4, 4, False) 'eri123_NbValArticle
  AddNewRefInfo(31, 0, 8513, True) 'eri124_NbLinesCustomer
  AddNewRefInfo(32, 0, 8259, True) 'eri125_ExportType
  AddNewRefInfo(33, 1, 8259, False) 'eri126_nbArticle
  AddNewRefInfo(34, 4, 2, False) 'eri127_NbDocCounter
  AddNewRefInfo(35, 0, 10305, False) 'eri128_InterCompanyType
  AddNewRefInfo(36, 0, 17408, False) 'eri129_TitleBatch//eri1435_TitleBatch

  AddNewRefInfo(37, 0, 13279, False) 'eri13_Date1
  AddNewRefInfo(38, 0, 13279, False) 'eri14_Date2
  AddNewRefInfo(39, 0, 13279, False) 'eri15_Date3
  AddNewRefInfo(40, 0, 13279, False) 'eri16_Date4
  AddNewRefInfo(41, 0, 13279, False) 'eri17_Date5
  AddNewRefInfo(42, 0, 13279, False) 'eri18_Date6
  AddNewRefInfo(43, 0, 13279, False) 'eri19_Date7
  AddNewRefInfo(44, 0, 13279, True) 'eri1999_NumDoc
  AddNewRefInfo(45, 4, 4, False) 'eri2_NbLignes
  AddNewRefInfo(46, 0, 17408, False) 'eri201_TitleDoc
  AddNewRefInfo(47, 0, 1920, False) 'eri202_Title_Col_Exp
  AddNewRefInfo(48, 4, 4, False) 'eri211_NumRecTitleDoc
  AddNewRefInfo(49, 4, 4, False) 'eri212_NumRecFormatDoc
  AddNewRefInfo(50, 4, 4, False) 'eri213_NumRecCentralisationDoc
  AddNewRefInfo(51, 4, 4, False) 'eri214_NumRecLineTypeG1DentAmtType
  AddNewRefInfo(52, 4, 4, False) 'eri215_NumRecLineTypeG2BreakFeeType
  AddNewRefInfo(53, 4, 4, False) 'eri216_NumRecLineTypeG3AmtType
  AddNewRefInfo(54, 4, 4, False) 'eri217_NumRecLineTypeG4SubTotalType
  AddNewRefInfo(55, 4, 4, False) 'eri218_NumRecLineTypeG5TotalType
  AddNewRefInfo(56, 0, 4, True) 'eri219_Preview
  AddNewRefInfo(57, 0, 2, True) 'eri220_PreDocWanted
  AddNewRefInfo(58, 0, 13279, False) 'eri221_TemplateVariable
  AddNewRefInfo(59, 4, 4, False) 'eri222_NbDocReject
  AddNewRefInfo(60, 2, 4, False) 'eri223_NbLiaisonSF
  AddNewRefInfo(61, 2, 4, False) 'eri224_NbCustomer
  AddNewRefInfo(62, 0, 8259, False) 'eri225_StatusDocExp
  AddNewRefInfo(63, 0, 8259, False) 'eri226_FG_DOC
  AddNewRefInfo(64, 0, 8259, False) 'eri227_Group
  AddNewRefInfo(65, 2, 1024, False) 'eri228_G1DefDent
  AddNewRefInfo(66, 5, 1024, False) 'eri229_G2DefBreakFee
  AddNewRefInfo(67, 2, 1024, False) 'eri230_G3DefAmt
  AddNewRefInfo(68, 0, 1024, False) 'eri231_G4DefSubTot1
  AddNewRefInfo(69, 2, 1024, False) 'eri232_G5DefSubTot
  AddNewRefInfo(70, 4, 4, False) 'eri233_NumRecDocHead
  AddNewRefInfo(71, 0, 17408, False) 'eri234_TitleHead
  AddNewRefInfo(72, 1, 2048, False) 'eri235_ValHead
  AddNewRefInfo(73, 2, 4, False) 'eri236_NumContInd
  AddNewRefInfo(74, 2, 4, False) 'eri237_NumFreeCharType
  AddNewRefInfo(75, 0, 2048, False) 'eri238_PureInvoiceHead
  AddNewRefInfo(76, 0, 2048, False) 'eri239_PureInvoiceLine


  AddNewRefInfo(77, 2, 13279, False) 'eri24_FilenameImage
  AddNewRefInfo(78, 0, 13279, True) 'eri249_ContraincateInd
  AddNewRefInfo(79, 2, 16, False) 'eri25_TypeDocCode1
  AddNewRefInfo(80, 0, 16, False) 'eri26_TypeDocCode2
  AddNewRefInfo(81, 0, 16, False) 'eri27_TypeDocCode3
  AddNewRefInfo(82, 0, 16, False) 'eri28_TypeDocCode4
  AddNewRefInfo(83, 0, 13279, False) 'eri29_FilenameFTP
  AddNewRefInfo(84, 0, 9183, True) 'eri2999_FormatDoc
  AddNewRefInfo(85, 4, 2, False) 'eri3_NumeroPage
  'eri3_NumeroPage & ericotate1_NumeroPage is the same
  AddNewRefInfo(86, 0, 10241, False) 'eri30_ListOfRateOfVAT:totalisation TVA
  AddNewRefInfo(87, 0, 10241, False) 'eri31_ListOfVAT:legend of VAT
  AddNewRefInfo(88, 4, 8513, False) 'eri32_UserNumberValue
  AddNewRefInfo(89, 0, 8193, False) 'eri3200_TVACode
  AddNewRefInfo(90, 0, 16, True) 'eri33_SignNumberValue
  AddNewRefInfo(91, 2, 8311, False) 'eri34_FreeCharacterCode
  AddNewRefInfo(92, 2, 8311, False) 'eri35_FCFrom
  AddNewRefInfo(93, 1, 8513, False) 'eri36_UserNumberDate
  AddNewRefInfo(94, 4, 8531, False) 'eri37_UserNumberAmount : 16+1024+2+4096*2
  AddNewRefInfo(95, 0, 4096, False) 'eri38_NbChar
  AddNewRefInfo(96, 0, 13279, False) 'eri39_Criteria1
  'eri0z_SYYYYMMDDZ1< Date < eri0z_SYYYYMMDDZ2
  'eri39 < eri0z_SYYYYMMDDZ1 < eri40 < eri0z_SYYYYMMDDZ2 < eri41
  'Must have ref info for all this reference info

  AddNewRefInfo(97, 0, 13279, False) 'eri4_Date
  AddNewRefInfo(98, 4, 2, False) 'eri40_NbOccMax
  AddNewRefInfo(99, 0, 8513, True) 'eri41_UserNumber1
  AddNewRefInfo(100, 0, 8513, True) 'eri42_UserNumber2
  AddNewRefInfo(101, 0, 8513, True) 'eri43_UserNumber3
  AddNewRefInfo(102, 0, 8513, True) 'eri44_UserNumber4

  AddNewRefInfo(103, 2, 13311, False) 'eri45_CustomerCode
  AddNewRefInfo(104, 0, 10561, True) 'eri46_seasoncode
  AddNewRefInfo(105, 0, 14335, False) 'eri47_CustmerLabel
  AddNewRefInfo(106, 0, 14303, False) 'eri48_CustmerGroup
  AddNewRefInfo(107, 2, 14335, False) 'eri49_InvoicingLegalEntityCode
  AddNewRefInfo(108, 2, 14335, False) 'eri50_PayerLegalEntityCode
  AddNewRefInfo(109, 0, 8515, False) 'eri51_ItemListInBatchExport
  AddNewRefInfo(110, 4, 8513, False) 'eri52_NumBatchRun
  AddNewRefInfo(111, 2, 8513, False) 'eri53_NumBatchExport
  AddNewRefInfo(112, 2, 8513, False) 'eri54_NumTableExport
  AddNewRefInfo(113, 0, 14335, False) 'eri55_NumDoc
  AddNewRefInfo(114, 0, 14303, False) 'eri56_NumDocGp
  AddNewRefInfo(115, 0, 14335, False) 'eri57_PayerCG
  AddNewRefInfo(116, 2, 24899, False) 'eri58_SupplierInvoiceNumberKey
  AddNewRefInfo(117, 0, 14303, False) 'eri59_Criteria_Year
  'eri59 < eri0z_SYYYYMMDDZ1 < eri40 < eri0z_SYYYYMMDDZ2 < eri41
  AddNewRefInfo(118, 0, 8517, True) 'eri6_numSF
  AddNewRefInfo(119, 0, 4, True) 'eri60_PrintDoc
  AddNewRefInfo(120, 2, 24899, False) 'eri61_CustomerInvoiceNumberKey
  AddNewRefInfo(121, 0, 30595, False) 'eri610_TitleSection
  AddNewRefInfo(122, 0, 18304, False) 'eri611_ContentSection
  AddNewRefInfo(123, 0, 18304, False) 'eri612_CloseTitleSection
  AddNewRefInfo(124, 0, 18304, False) 'eri613_CloseContentSection
  AddNewRefInfo(125, 2, 18304, False) 'eri6130_TitleResume ! Use for OD_TC (Paradox Collection)
  AddNewRefInfo(126, 0, 18304, False) 'eri614_NextCustomerLine
  AddNewRefInfo(127, 0, 18304, False) 'eri615_CloseTotalSection
  AddNewRefInfo(128, 0, 18304, False) 'eri616_CloseLastTotalSection
  AddNewRefInfo(129, 0, 18304, False) 'eri617_StartLine
  AddNewRefInfo(130, 0, 18304, False) 'eri618_CloseCustomerBlock
  AddNewRefInfo(131, 0, 18304, False) 'eri619_TitleDoc  
  AddNewRefInfo(132, 0, 18304, False) 'eri620_TitleCurrencyAccountSection  
  AddNewRefInfo(133, 0, 18304, False) 'eri621_TitleCurrencySection  
  AddNewRefInfo(134, 0, 18304, False) 'eri622_TitleCenterisation  
  AddNewRefInfo(135, 2, 18304, False) 'eri623_Head_ReadingDirection
  AddNewRefInfo(136, 0, 13279, False) 'eri63_MainDate
  AddNewRefInfo(137, 0, 13279, False) 'eri64_TaxDate
  AddNewRefInfo(138, 0, 13279, False) 'eri65_ExchangeRateDate
  AddNewRefInfo(139, 0, 13279, False) 'eri66_PaymentDueDate
  AddNewRefInfo(140, 0, 13279, False) 'eri67_PaymentDate
  AddNewRefInfo(141, 0, 13279, False) 'eri68_ValueDate
  AddNewRefInfo(142, 1, 4, False) 'eri7_CentCounter
  AddNewRefInfo(143, 4, 4, False) 'eri77_NbCentral
  AddNewRefInfo(144, 0, 4, False) 'eri78_NBProduct
  AddNewRefInfo(145, 0, 4, False) 'eri79_NBSize
  AddNewRefInfo(146, 0, 4, False) 'eri8_AmtCounter
  AddNewRefInfo(147, 0, 4, False) 'eri80_NBCollection
  AddNewRefInfo(148, 0, 13279, False) 'eri821_AccountingAccount
  AddNewRefInfo(149, 0, 13279, False) 'eri822_CostCenter
  AddNewRefInfo(150, 0, 1920, False) 'eri83_Col_Exportation
  AddNewRefInfo(151, 0, 4096, False) 'eri84_Rate1
  AddNewRefInfo(152, 0, 18304, False) 'eri85_ExchangeRate
  AddNewRefInfo(153, 0, 30687, False) 'eri8500_MainCurrencyLegend
  AddNewRefInfo(154, 0, 30687, False) 'eri8501_MainCurrencyCode
  AddNewRefInfo(155, 0, 30687, False) 'eri8502_AccountCurrencyLegend
  AddNewRefInfo(156, 0, 30687, False) 'eri8503_AccountCurrencyCode
  AddNewRefInfo(157, 1, 30687, False) 'eri8504_AccountCurrencyCodeAlpha
  AddNewRefInfo(158, 1, 30687, False) 'eri8505_AccountCurrencyCodeNum
  AddNewRefInfo(159, 1, 8515, False) 'eri8506_ListOfTVARateExport
  AddNewRefInfo(160, 0, 8963, False) 'eri8507_TVARateNumColFlagPaging
  AddNewRefInfo(161, 0, 25411, True) 'eri8508_TypeCodeFR 
  AddNewRefInfo(162, 0, 8449, False) 'eri8509_Customer
  AddNewRefInfo(163, 0, 10561, False) 'eri851_Season
  AddNewRefInfo(164, 1, 10497, False) 'eri8510_CollectionsSeason
  AddNewRefInfo(165, 1, 8193, False) 'eri8511_NbocColFlagPaging
  AddNewRefInfo(166, 0, 8449, False) 'eri8512_Supplier name without account
  AddNewRefInfo(167, 0, 8193, False) 'eri8513_NbocServiceColFlagPaging
  AddNewRefInfo(168, 0, 259, False) 'eri8514_Account
  AddNewRefInfo(169, 0, 259, False) 'eri8515_AutilForm
  AddNewRefInfo(170, 0, 8535, False) 'eri8516_Seq
  AddNewRefInfo(171, 0, 8535, False) 'eri8517_Busi_Type 
  AddNewRefInfo(172, 0, 8535, False) 'eri8518_NbocCommissionCurrencyFlagPaging 
  AddNewRefInfo(173, 1, 10497, False) 'eri8519_SalesArea
  AddNewRefInfo(174, 1, 257, False) 'eri852_SalesArea
  AddNewRefInfo(175, 1, 8449, False) 'eri8520_Supplier name including account (Abbreviated, if necessary)
  AddNewRefInfo(176, 0, 4, True) 'eri8521_BeginningOfTable 
  ' Flag 0 means this entry passes GetListFromTypeExp only when TypeExp is 0, because 0 And
  ' TypeExp equals TypeExp only then.
  AddNewRefInfo(177, 3, 0, True) 'eriAH_AT  eriAH_AT_Legend
  AddNewRefInfo(178, 1, 30687, False) 'eri8521_MED 
  AddNewRefInfo(179, 0, 30719, False) 'eri8522_Exporting_header 
  AddNewRefInfo(180, 2, 4, False) 'eri86_CustumerAgentType
  AddNewRefInfo(181, 2, 13279, False) 'eri87_CustumerNumber
  AddNewRefInfo(182, 2, 16, False) 'eri88_CustumerNumberType
  AddNewRefInfo(183, 0, 30687, False) 'eri8807_DescriptionCGCurrency
  AddNewRefInfo(184, 0, 30687, False) 'eri8808_DescriptionCurrency
  AddNewRefInfo(185, 0, 771, False) 'eri8814_Column_Section_Tit_col
  AddNewRefInfo(186, 0, 256, False) 'eri8816_Reference
  AddNewRefInfo(187, 1, 8513, False) 'eri8817_HDRAddress1type
  AddNewRefInfo(188, 0, 18304, True) 'eri8818_Report  for Production
  AddNewRefInfo(189, 0, 18304, False) 'eri8819_Report  for Production
  AddNewRefInfo(190, 0, 17536, False) 'eri8820_Detail1
  AddNewRefInfo(191, 0, 17792, False) 'eri8821_Detail2
  AddNewRefInfo(192, 5, 17536, False) 'eri8822_SubTitle1
  AddNewRefInfo(193, 5, 18304, False) 'eri8823_SubTitle2
  AddNewRefInfo(194, 0, 4096, False) 'eri8824_NbDescriptionLine
  AddNewRefInfo(195, 4, 4096, False) 'eri8825_nbTVACode
  AddNewRefInfo(196, 2, 4096, False) 'eri8826_nbTVARateNum
  AddNewRefInfo(197, 2, 4096, False) 'eri8827_nbRecapSubTotal
  AddNewRefInfo(198, 0, 13279, False) 'eri9103_SupplierEMail
  AddNewRefInfo(199, 0, 13279, False) 'eri93_SupplierFaxNumber
  AddNewRefInfo(200, 0, 13279, False) 'eri9316_AddresseLine1
  AddNewRefInfo(201, 0, 13279, False) 'eri9317_AddresseLine2
  AddNewRefInfo(202, 0, 13279, False) 'eri9318_AddresseLine3
  AddNewRefInfo(203, 0, 13279, False) 'eri9319_RFFAddresseLine1
  AddNewRefInfo(204, 0, 13279, False) 'eri9320_RFFAddresseLine2
  AddNewRefInfo(205, 0, 13279, False) 'eri9321_RFFAddresseLine3
  AddNewRefInfo(206, 0, 13279, False) 'eri9322_Code_Comptable_du_Client 
  AddNewRefInfo(207, 0, 13279, False) 'eri9323_Devise_du_Client
  AddNewRefInfo(208, 0, 13279, False) 'eri9324_ROC_Client 
  AddNewRefInfo(209, 0, 13279, False) 'eri9325_Siret_Client (Identifiant fiscal Paradox)
  AddNewRefInfo(210, 0, 13279, False) 'eri9326_Code APE
  AddNewRefInfo(211, 0, 13279, False) 'eri937_SupplierLogAddress
  AddNewRefInfo(212, 0, 13279, False) 'eri94_SupplierEMail
  AddNewRefInfo(213, 0, 13279, True) 'eri95_Input_Output
  AddNewRefInfo(214, 0, 4, False) 'eri98_Last_day_of_month  Hours
  AddNewRefInfo(215, 0, 8192, False) 'eriAH_BP_Code_col
  AddNewRefInfo(216, 0, 8192, False) 'eriAH_BP_Code_Col_Legend
  AddNewRefInfo(217, 1, 8513, False) 'eriAH_QT_Col
  AddNewRefInfo(218, 0, 8192, False) 'eriAH_AT_Col
  AddNewRefInfo(219, 0, 8192, False) 'eriAH_AT_Col_Legend
  AddNewRefInfo(220, 0, 1024, False) 'eriAH_Col_Table_ContAssuOri
  AddNewRefInfo(221, 2, 4, False) 'eriAH_nbmaxlineincontassur
  AddNewRefInfo(222, 2, 4, False) 'eriAH_nbOccFreeCharTypeCodeDetail
  AddNewRefInfo(223, 1, 16384, False) 'eriAH_MARKTYPE_Col
  AddNewRefInfo(224, 0, 16384, False) 'eriAH_MarkType_Col_Legend
  AddNewRefInfo(225, 1, 4, False) 'eriAH_NB_COL_FORMAT
  AddNewRefInfo(226, 5, 18304, False) 'eriAH_SOUSTITRE1
  AddNewRefInfo(227, 5, 18304, False) 'eriAH_SOUSTITRE2
 End Sub

 ''' <summary>
 ''' Flag arrives as Integer but is stored through CShort, so it must stay within 0 to 32767. Every
 ''' value in InitRefInfo does; 30719 is the largest.
 ''' </summary>
 Private Sub AddNewRefInfo(Code As Short, DataType As Byte, Flag As Integer, Translatable As Boolean)
  ' The label is fetched once here, at registration, so the lists sort on the label as it was at
  ' InitRefInfo time. The key CStr(Code) must match the string Find builds from the enum value.
  RefInfos.Add(New GRefInfo(Code, DataType, CShort(Flag), Translatable, MMessage.FindMessage(0, CInt(Code))), CStr(Code))
 End Sub

 ''' <summary>
 ''' Returns True and fills the caller's RefInfo when the code is registered. Otherwise it returns
 ''' False and leaves RefInfo untouched. This only works if ERefInfoCode values equal the numeric
 ''' codes used in InitRefInfo.
 ''' </summary>
 Function Find(Code As ERefInfoCode, ByRef RefInfo As GRefInfo) As Boolean
  Dim objRefInfo As GRefInfo

  ' Checking ExistItem first turns an unknown code into a False result instead of an indexing call
  ' on a missing key.
  If (RefInfos.ExistItem(CInt(Code).ToString())) Then
   objRefInfo = RefInfos(CInt(Code).ToString())
   ' Fields are copied into the object the caller passed, which must therefore not be Nothing. The
   ' caller keeps its own instance, and later edits to it do not reach the stored entry's fields.
   With RefInfo
    .Code = objRefInfo.Code
    .DataType = objRefInfo.DataType
    .Flag = objRefInfo.Flag
    .Translatable = objRefInfo.Translatable
    .Label = objRefInfo.Label
   End With
   Find = True
  Else
   Find = False
  End If
 End Function

 Function IsFixedRefInfo(RefInfoCode As ERefInfoCode) As Boolean
  ' Or evaluates all three comparisons. The result is True for exactly the three fixed date,
  ' number and text codes.
  IsFixedRefInfo = RefInfoCode = ERefInfoCode.ERIFixedDate Or _
   RefInfoCode = ERefInfoCode.ERIFixedNumber Or _
   RefInfoCode = ERefInfoCode.ERIFixedText
 End Function

 ''' <summary>
 ''' A code counts as database-backed unless it is one of the fixed codes or appears in either Case
 ''' list below. Any other value, registered or not, yields True.
 ''' </summary>
 Function IsDBRefInfo(RefInfoCode As ERefInfoCode) As Boolean
  Dim bIsDB As Boolean

  ' Fixed codes skip the Select entirely and stay False.
  bIsDB = Not IsFixedRefInfo(RefInfoCode)
  If (bIsDB) Then
   Select Case RefInfoCode
    Case ERefInfoCode.ERISeparator, ERefInfoCode.ERIStartDate, ERefInfoCode.ERIEndDate, _
     ERefInfoCode.ERIStartRunDate, ERefInfoCode.ERI_Season_Code, ERefInfoCode.ERINumCounter, _
     ERefInfoCode.ERI_VersionG7
     bIsDB = False
    ' This group has the same effect as the one above; the split is only layout, so a code can be
    ' moved between them without changing the result.
    Case ERefInfoCode.ERI_Season_Label, ERefInfoCode.ERI_Season_StartDate, ERefInfoCode.ERI_Season_EndDate, _
     ERefInfoCode.ERI_RunningBatch_Code, ERefInfoCode.ERI_RunningBatch_Label, ERefInfoCode.ERI_RunningBatch_UserCode, _
     ERefInfoCode.ERI_RunningExport_Code, ERefInfoCode.ERI_RunningExport_Label, _
     ERefInfoCode.ERI_RunningTableExp_Code, ERefInfoCode.ERI_RunningTableExp_Label, _
     ERefInfoCode.ERI_MainCurrency_Code, ERefInfoCode.ERI_MainCurrency_CodeAlpha, ERefInfoCode.ERI_MainCurrency_Label, _
     ERefInfoCode.ERI_RunningExportNumOrder, _
     ERefInfoCode.ERI_RunningTableExpNumOrder
     bIsDB = False
   End Select
  End If
  IsDBRefInfo = bIsDB
 End Function

 ''' <summary>
 ''' Collects clones of every entry whose flag contains all bits of TypeExp, sorted by label. If
 ''' TypeExp is 0, every entry qualifies, including the flag-0 entry. With TypeExp 4 and flags 13279
 ''' and 8513, only the first passes.
 ''' </summary>
 Sub GetListFromTypeExp(ByRef TypeExp As EExportType, ByRef List As GCollectionGRefInfo)
  Dim objRefInfo As GRefInfo

  ' When List arrives empty, this placeholder sits at position 1, so InsertRefInfo always has a
  ' floor to insert after. The placeholder is never compared, because the insertion loop stops at
  ' 1.
  List.Add(New GRefInfo)
  For Each objRefInfo In RefInfos
   ' Requires all bits, not any: TypeExp 5 with flag 8513 fails, because bit 4 is missing even
   ' though bit 1 is present.
   If ((objRefInfo.Flag And TypeExp) = TypeExp) Then
    ' A Clone, not the stored object, goes into List, so the caller's list holds separate
    ' instances from the registry.
    InsertRefInfo(objRefInfo.Clone, List)
   End If
  Next
  ' Removes position 1, which is the placeholder when List started empty, leaving only the sorted
  ' entries from index 1.
  List.Remove(1)

 End Sub

 ''' <summary>
 ''' Same placeholder-and-insert pattern as GetListFromTypeExp, but selects on the translatable mark
 ''' alone, regardless of flag or data type.
 ''' </summary>
 Sub GetListForTranslation(ByRef List As GCollectionGRefInfo)
  Dim objRefInfo As GRefInfo

  List.Add(New GRefInfo)
  For Each objRefInfo In RefInfos
   With objRefInfo
    If (.Translatable) Then
     InsertRefInfo(objRefInfo.Clone, List)
    End If
   End With
  Next
  List.Remove(1)

 End Sub

 ''' <summary>
 ''' Insertion sort step: scans from the end of List towards position 1 and places RefInfo after the
 ''' last label that is strictly smaller. The whole list build is therefore quadratic in the number
 ''' of matches.
 ''' </summary>
 Private Sub InsertRefInfo(ByRef RefInfo As GRefInfo, ByRef List As GCollectionGRefInfo)
  Dim i As Short

  ' Starting at Count and moving down means an already-sorted input costs one comparison per
  ' insert.
  i = List.Count
  While (i > 1)
   ' Using <= means a new entry with the same label as existing ones is placed before them. Equal
   ' labels therefore come out in reverse registration order.
   If (RefInfo.Label <= List(i).Label) Then
    i -= 1
   Else
    Exit While
   End If
  End While
  ' The fourth argument puts RefInfo after position i. Example: with the placeholder, "Amount" and
  ' "Date", inserting "Customer" moves i from 3 to 2 and lands it between them. If nothing is
  ' smaller, i ends at 1 and the item follows the placeholder.
  List.Add(RefInfo, , , i)

 End Sub

End Class
