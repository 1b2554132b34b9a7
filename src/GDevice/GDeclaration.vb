''' <summary>
''' The enumerations of the device layer. A module, so that they are reached both as
''' GDeclaration.X and, inside GDevice or with Imports GDevice, as X.
''' </summary>
Public Module GDeclaration

    ''' <summary>Status of a print request, kept in its XML file and used as the message code of section 0.</summary>
    Public Enum ERequestStatus
        ERSNone = 0
        ERSWait = 1
        ERSContinuous = 2
        ERSUsed = 3
        ERSSaleCancel = 4
        ERSSaleRetry = 5
        ERSSuccess = 6
        ERSSDCodeOK = 7
        ERSSDExist = 8
        ERSSDCodeError = 9
        ERSSDControlTicketNotFound = 10
        ERSSDCancelError = 11
        ERSSDEndValidityDateNotFOund = 12
        ERSWrongKeycard = 13
        ERSPrinterNotFound = 14
        ERSBadOrMissingKeycard = 15
        ERSUserCanceled = 16
        Processing = 17
        InPrinting = 18
        CanceledTicket = 19
        ComponentError = 20
        DataCarrierError = 21
        EERequestStatusCodeCheckingFailed_KeycardTooFarFromAntenna = 22
        EERequestStatusKeycardIllegible = 23
        EERequestStatusNotAbleToRewriteOnSingleUseCard = 24
        EERequestStatusNotEnoughManagerAuthorization = 25
        EERequestStatusSingleUseMoneticCardCannotBePrinted = 26
        EERequestStatusStoredValueCardAlreadyCreated = 27
        EErrorDeviceDatatransfer = 28
        ERequestStatusAssignedRTickets = 29
        ERequestStatusAssignedSerialNumber = 30
        ERequestStatusAssignedSerialNumberToRead = 31
        ERequestStatusBadCardPositionUnknown = 32
        ERequestStatusLockToPrint = 33
        ERequestStatusSCVCardNearlyEmpty = 34
        ERequestStatusSerialNumberRead = 35
        ERequestStatusSingleUseCardNotCompatible = 36
        ERequestStatusUnlockToPrint = 37
        eRSBadDirCard = 38
        eRSBadHeadSpooler = 39
        eRSBadKeyDetector = 40
        eRSBadKeyDetectorPort = 41
        eRSBadPort = 42
        eRSContactlessOK = 43
        eRSELCOpen = 44
        eRSKeyCardEncodeError = 45
        eRSNeedKeyCardPrinter = 46
        eRSRibbonEnd = 47
        eRSSupplyEmpty = 48
        EWriting = 49
        Failed = 50
        FailedWithPossiblePrint = 51
        GDevFatalError = 52
        GDevStateCommunicationError = 53
        GDevStateDevFailure = 54
        GDevStateDevNoData = 55
        GDevStateDevTimeout = 56
        GDevStateError = 57
        GDevStateErrorCommDriver = 58
        GDevStateInvalidCommand = 59
        GDevStateInvalidSupportCard = 60
        GDevStateMoveCardToCardReader = 61
        GDevStateNoConnection = 62
        GDevStateNoDevice = 63
        GDevStatePrinterFailure = 64
        GDevStateReaderFailure = 65
        GDevStateShutTerXx = 66
        GDevStateWaitingForFirstStatus = 67
        GDevStateWrongParameter = 68
        GDevUnknownFirmwareVersion = 69
        HS2_CONTROL_DEVICE__ERROR = 70
        HS2_CONTROL_DEVICE__READ_BARCODE_ERROR = 71
        ' 037's dialog checks an opened key detector against this name of success.
        InfoOK = ERSSuccess
        InvalidAsnwer = 73
        NotConnectedToGSDKeyD = 74
        NotSaleableTicket = 75
        Offline = 76
        PArrayCorrupted = 77
        PrinterNotResponding = 78
        PrinterOverheated = 79
        RequestError = 80
        TCPNotConnected = 81
        UNDEFINED = 82
        UnknownCompanyCode = 83
    End Enum

    ''' <summary>Printer type, stored as its number in GDevice.ini ([PrinterN] Type) and in the print layouts.</summary>
    Public Enum EPrinterType
        EPTNone = 0
        EPTIER512 = 1
        EPTUBI401 = 2
        EPTINTERMECF4 = 12
        EPTINTERMEC4100 = 4
        EPTSD360 = 5
        EPTIER411 = 6
        EPTINTERMEC3400 = 7
        EPTSD360_3 = 9
        EPTSD370_TX_3 = 10
        EPTEvolisSB = 13
        EPTEvolisSBT = 14
        EPTEpsonTM88 = 15
        EPTWinPrinter = 16
        EPTKeyDuo = 17
        EPTBCScanner = 18
        EPTBGenericXML = 19
        EPTINTERMECPF4_USB = 20
        EPTINTERMECPM43C = 61
        EPTINTERMECPM45C = 62
        EPTCoUnlimited1S = 21
        EPTCoUnlimited3S = 22
        EPTVirtualDTA = 23
        EPTCoUnlimitedLeporello = 24
        EPTCOUnlimitedBasicOPOS = 25
        EPTVirtualPrinter = 26
        EPTKeyDetectorGate = 27
        EPTMobileReaderGate = 63
        EPTSD805 = 28
        co460 = EPTCoUnlimited3S
        co460BonCadeau = 30
        CoderUnlimitedRecycler = 31
        coX70 = EPTSD370_TX_3
        eCardPrinter_CP8000_KD = 33
        eCardPrinter_CP820 = 34
        ECPRNoName = 35
        ECPRStar300 = 36
        EPrinterATLASBT1500R = 37
        EPrinterDualFeeder = 38
        ' The Evolis card printer (037's "Evolis card": two stacks, a key detector), as against the
        ' ticket printer EPTEvolisSBT.
        EPrinterEvolisDesignation = EPTEvolisSB
        ' The Evolis printer's key detector (037 labels its KD Duo choice with this type): the KeyDuo.
        EPrinterEvolisDuo = EPTKeyDuo
        EPRTCognitiveFKP3Support = 41
        EPRTCognitiveFKP5Support = 42
        EPRTPrintPlus2M = 43
        EPRTPrintPlus2MFF = 44
        EPRTPrintPlus2MS = 45
        EPRTReceiptPrinter = 46
        EPRTTPF70 = 47
        EPRTTPF85 = 48
        EPTPapterminal = 49
        F25Duplex = 50
        F30Duplex = 51
        FiscalPrinter = 52
        PDFP = 53
        PrinterCOM485 = 54
        PrinterKDGateSoftwareNolog = 55
        PTYP_GenericPrinter_OESC_Virtual = 56
        TICKETREADER = 57
        TICKETREADER_H_0_LC2 = 58
        TICKETREADER_SI0 = 59
        ZXP9 = 60
    End Enum

    ''' <summary>Paper source of a printer, stored as its number in GDevice.ini (PaperSource_N, CompanyN entries).</summary>
    Public Enum EPaperSource
        EPSNone = 0
        EPSPaper = 1
        EPSKeyCardStack = 2
        EPSFrontKeyCard = 3
        EPSOnitContactLess = 8
        EPSFrontPaper = 5
        EPSPaperBack = 6
        EPSKeyCardStack1 = 9
        EPSKeyCardStack2 = 10
        EPSKeycardStack3 = 11
        EPSPaperStack1 = 12
        EPSPaperStack2 = 13
        EPSPaperStack3 = 75
        EPSKeyCardStack1_2 = 20
        EPSKeyCardStack1_3 = 14
        EPSKeyCardStack2_3 = 76
        EPSKeyCardStack1_2_3 = 16
        EPSPaperStack1_2 = 15
        EPSPaperStack1_3 = 18
        EPSPaperStack2_3 = 19
        EPSPaperStack1_2_3 = 77
        EPSPaper1 = 21
        EPSPaper2 = 22
        EPSKeyTicketFanfold1 = 23
        EPSDisk = 24
        AB_FIRST = 25
        AB_ONLY = 26
        ABC_FIRST = 27
        ABC_ONLY = 28
        ANY_LEPORELLO_PAGE = 29
        Cartes = 30
        Cartes2 = 31
        Cartes2BAC = 32
        CartesBAC = 33
        CartesDEnsemble = 34
        CartesEnsembleBAC = 35
        CR80Printer = 36
        DONOTHING = 37
        EDLabelPrinterAutoEject = 38
        EDLabelPrinterFeeder1 = 39
        EDLabelPrinterFeeder2 = 40
        EDLabelPrinterPreFeeder1 = 41
        EDLabelPrinterPreFeeder2 = 42
        EDLabelPrinterPreFeeder2Both = 43
        ENone = 44
        EPS_PRINTER = 45
        ' 037's names of the Evolis card printer's sources (GPrinterType): key cards of stack 1, 2 or
        ' both, cards of paper stack A or B, contactless.
        ePSContactless = EPSOnitContactLess
        EPSFeeder1 = 47
        EPSFeeder1Reverse = 48
        EPSFeeder2 = 49
        EPSFeeder2Reverse = 50
        EPSFeederBoth = 51
        EPSFeederBothReverse = 52
        ePSKeyCardPrinterFeederA = EPSPaperStack1
        ePSKeyCardPrinterFeederB = EPSPaperStack2
        ePSSource0 = EPSKeyCardStack1_2
        ePSSource1 = EPSKeyCardStack1
        ePSSource2 = EPSKeyCardStack2
        ePSSource3 = 58
        FRONT_LEGACY = 59
        FRONT_SIDE = 60
        IDCARD_PRINTER = 61
        LEPORELLO_PAGE_1 = 62
        LEPORELLO_PAGE_2 = 63
        Manual = 64
        RFReader = 65
        STACKER_A = 66
        STACKER_A_ONLY = 67
        STACKER_A_REENTRY = 68
        STACKER_B = 69
        STACKER_B_ONLY = 70
        STACKER_C = 71
        STACKER_C_ONLY = 72
        STACKER_LEGACY = 73
        WithDrawal = 74
    End Enum

    ''' <summary>Connections: flags, so that a printer type lists the ones it allows.</summary>
    <Flags()>
    Public Enum EConnectType
        ECNone = 0
        ECSerial = 1
        ECParallel = 2
        ECUSB = 4
        ECWinPrinter = 8
        ECKeyboard = 16
        ECDisk = 32
        ECURL = 64
        TCP = 128
        ' The readers' connections (GReaderType) are the options of the reader window (mdiReader):
        ' the bar code reader its keyboard, the TC42 its serial port, a printer-type reader its printer.
        ECTNullModem = ECKeyboard
        ECTStraight = ECSerial
        ECTPrinter = ECWinPrinter
    End Enum

    Public Enum EPictureType
        EPITNone = 0
        EPITBlackWhite = 1
        EPITColor = 2
    End Enum

    Public Enum EReaderType
        ERDPrinter = 0
        ERDBarCode = 1
        ERDTC42 = 2
        SmartCard = 3
    End Enum

    ''' <summary>Chip of a keycard; its number is the first part of a chip serial number.</summary>
    Public Enum EChipType
        Flexspace = 1
        AxessCompatibleTI = 2
        AxessCompatibleInfineon = 3
        KCV4050 = 4
        SwatchV4050 = 5
        KCISOCombiLegic = 6
        KCEco = 7
        KeyTicket = 8
        KCISO = 9
        KCISODual = 10
        Barcode = 12
        MIFARE_DESFIRE_EV1_4K = 13
        RESERVED_14 = 14
        ULTRALIGHT = 15
        ULTRALIGHT_C = 16
        ULTRALIGHT_NANO = 17
        MIFARE_STD_4K = 18
        SMARTMX_2 = 19
        SMARTMX_2_DF = 20
    End Enum

    ''' <summary>How a printed field changes from ticket to ticket (GRField.AutoIncr).</summary>
    Public Enum EAutoIncrStatus As Short
        UNDEFINED = 0
    End Enum

    Public Enum SupportTypeEnum
        Print = 0
        Cancel = 1
        BOX = 2
        gNULL = 3
        PrinterTicket = Print
        Ticket = Print
    End Enum

    ''' <summary>Coder families (CoderFamily.Value); the Lynx is the Coder Unlimited family.</summary>
    Public Enum CoderFamilyEnum
        cf370TX = 0
        cfLynx = 1
    End Enum

    ''' <summary>Style of a layout's barcode field (GBarCodeField.Style).</summary>
    Public Enum EBarCodeStyle
        Regular = 0
    End Enum

    Public Enum MediaKindEnum
        Paper = 0
        KeyTicket = 1
        Keycard = 2
        SwatchGloves = 3
        Badge = 4
        Barcode = 5
        Contactless = 6
        FreeCard = 7
        Magnetic = 8
        mkThermo = 9
        RF = 10
        SmartCard = 11
    End Enum

    Public Enum EDisplayType
        EDTEpson = 0
        EDTCitizen = 1
        EDTKC350 = 2
    End Enum

    ''' <summary>Barcode format of a layout's barcode field (GRField.Format).</summary>
    Public Enum EBarCodeFormat
        EBCNone = 0
        EBCFNone = EBCNone
        Interleaved2Of5Check = 1
        Industrial2Of5 = 2
        Code39 = 3
        Code_39 = Code39
        Code128 = 4
        EAN128 = 5
        EAN13 = 6
        EAN8 = 7
        UPCA = 8
        UPCE = 9
        EBCCustom = 10
    End Enum

    Public Enum ECardSupportType
        ECSNone = 0
        ECSNoCard = 1
        ECSTrack2 = 2
        ECardSupportSmart = 3
    End Enum

    Public Enum WaitForTicketModeEnum
        PutKeycard = 0
        RemoveKeycard = 1
        InsertTicket = 2
    End Enum

    ''' <summary>Message section of a class of GDevice (the same numbers as EMessageArborescence and EMsgCategory).</summary>
    Public Enum EGDevDomain
        EGDevMRequest = 25
        GTskPrinting = 27
    End Enum

    ''' <summary>Font style of a field: flags.</summary>
    <Flags()>
    Public Enum EFieldStyle
        EFSRegular = 0
        eReverse = 1
        EFSBold = 2
        EFSUnderLine = 4
        EFSItalic = 8
    End Enum

    Public Enum EFieldType
        EFDTXT = 0
        EFDIMG = 1
        BarCode = 2
        EFDDTE = 3
        CodeToIdentifyTheUseOfCrossSheet = 4
        eAccessControlBarcode = 5
        EFDCTN = 6
        EFDCTS = 7
        EFDCTU = 8
        EFDLUH = 9
        EFDTF3 = 10
        EFDUCN = 11
        eFillInTextBox = 12
        eSerialNumber = 13
        eSerialNumberFull = 14
        eSerialNumberWithLuhnKey = 15
        eSpecimenDate = 16
        eSpecimenNumber = 17
        eTicketCode = 18
        eUserPicture = 19
        IDOtherPersonNumberInBarCode10 = 20
        IDPerso = 21
        IDPersoInBarCode10 = 22
        IDPersoInBarCode7 = 23
        IDPersoWithLuhnKey = 24
        lblEtiquette = 25
        lblField = 26
        LINK = 27
        LoadedPictureField = 28
        MultiLineText = 29
        QRCode = 30
    End Enum

    ''' <summary>Writing direction of a field, stored as its number in the print layouts.</summary>
    Public Enum EFieldWritingDirection
        EFWDRightToLeft = 0
        EFWDTopToBottom = 1
        EFWDLeftToRight = 2
        EFWDBottomToTop = 3
        Ascending = 4
        Descending = 5
        EFWDAny = 6
        EFWDUnset = 7
        Left = 8
        Right = 9
    End Enum

    Public Enum ERequestType
        ERTNone = 0
        ERTPrint = 1
    End Enum

    Public Enum ERTRequestMoneticType
        EDebit = 0
        EGetValue = 1
        EOperationAFF = 2
        EOperationTotal = 3
        eRTCheckPerm = 4
        eRTNone = 5
        eRTRead = 6
        eRTWrite = 7
    End Enum

    Public Enum NotifyNotSecureEnum
        None = 0
    End Enum

    ''' <summary>Message sections of the GDevice catalogue, beside the numbered ones (0 status, 3 printer type, ...).</summary>
    Public Enum EMessageArborescence
        EMsgGlobal = 24
        EMsgGDevi = 25
    End Enum

    ''' <summary>
    ''' The key detector of an Evolis printer, as GEvoSB.ini stores it (the kiosk configurator writes
    ''' 1 for the collector, 2 for the gate); 037's driver and its dialog name each one twice.
    ''' </summary>
    Public Enum EEvoKDModel
        eEvoKDLib = 1
        eEvoKDGate = 2
        KDModelCollector = eEvoKDLib
        KDModelGate = eEvoKDGate
    End Enum

End Module
