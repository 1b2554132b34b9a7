' Holds the state and helpers shared across the assembly: the init flag, one instance of each
' dependent library's global object, and the numeric message codes. Its routines record an error
' or warning in the basic library's error object and trace it. Message codes are turned into text
' through the database that GGDTAPublish.Init loads, so that load must happen first.
' GetDTALanguageCode maps an application language to the DTA language enum by member name.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GDta
Imports GDTAPublish.GDTACommon


Module GGlobal
    ''' <summary>
    ''' Read by GGDTAPublish.Init, which skips the library start-up when this is True.
    ''' </summary>
    Friend InitOK As Boolean
    ''' <summary>
    ''' Single instances reached by every class in the assembly through these Friend fields.
    ''' </summary>
    Friend GBasicGBGlobal_definst As New GBasic.GBGlobal
    Friend GDataGDGlobal_definst As New GData.GDGlobal
    Friend GSDControlGSDGlobal_definst As New GSDControl.GSDGlobal

    Friend Enum EProductObjectType
        Merchandize = 0
        TicketProduct = 1
    End Enum

    Friend Enum EPublishDomain
        EError = 1
        EWarning = 2
        ELogMaker = 3
        EValidityType = 4
    End Enum

    ''' <summary>
    ''' The values are the codes looked up in the message database under the error domain.
    ''' InitWarning also records them as the error number.
    ''' </summary>
    Friend Enum EPublishMessages
        ETicketNotEncodable = 3
        ENoTaxFoundForTicket = 4
        ENoPublishableProduct = 5
        ENoPublishablePriceGroup = 6
        EContractNotFound = 7
        EMissingCurrencyCodeIso = 8
        ELocalizedLabelNotFound = 9
        ENoTaxPeriodFound = 10
        ENoPublishableLanguage = 11
        ENoPublishableChipType = 12
        ENoPublishablePrice = 13
        EOptionalLinkedTicketMoreInfoNotManaged = 14
        EInconsistentDurationData = 15
        EManualPriceModeNotManaged = 16
        ESerializationError = 17
        ETicketTaxDoNotMatchProductTax = 18
        EFreeLinkedTicketNotManaged = 19
        ENoPrintingFormat = 20
        ETextFieldNotManaged = 21
        EACConnectionFailed = 22
        ENoLayoutSize = 23
        'LARGET-821 / LARGET-897
        EDefLanguageNotPublished = 24
        'LARGET-892
        ETicketDepotDoNotMatchProductDepot = 25
        ENotConstantObjectType = 26
        'LARGET-892
        ETicketB2CRequiredDoNotMatchProduct = 27
        EMoreInfoTypeNotManaged = 28
        'LARGET-982
        ETooMuchDeposit = 29
        EDepositNotFoundForAllPriceGroups = 30
        'LARGE-1032
        EDataIsUnknowOrEmpty = 31
        'LARGET-1035
        ETicketValidityCalendarDoNotMatchProduct = 32
        EValidityCalendarTooComplex = 33
        EInconstantTicketPrintableValue = 34
        EInconstantTicketCodingValue = 35
        EPeriodTooShort = 36
        ETicketObjectTypeDoNotMatchProductObjectType = 37
    End Enum

    Friend Sub InitError(ByVal errNum As EPublishMessages, ByVal Info As String, ByVal className As String, ByVal methodName As String)
        ' Resolves the code to its text and delegates to the string overload.
        InitError(GetPublishMessage(errNum), Info, className, methodName)
    End Sub
    Friend Sub InitError(ByVal message As String, ByVal Info As String, ByVal className As String, ByVal methodName As String)
        With GBasicGBGlobal_definst.GB.Error
            ' Records at error level with the class and method names and a zero error number, then
            ' traces the recorded message and Info at Error level.
            .InitWithString(message, GBasic.GDeclaration.EErrorLevel.ELError, className, methodName, Info, "", 0, "")
            MLog.Log(SelraLia.TraceLevel.Error, String.Format("{0}; Info=[{1}]", .message.Message, .Info))
        End With
    End Sub
    Friend Sub InitWarning(ByVal errNum As EPublishMessages, ByVal Info As String, ByVal className As String, ByVal methodName As String)
        With GBasicGBGlobal_definst.GB.Error
            ' Unlike InitError, this records a small warning with empty class and method names but
            ' keeps the code as the error number, then traces at Warning level.
            .InitWithString(GetPublishMessage(errNum), GBasic.GDeclaration.EErrorLevel.EHSmallWarning, "", "", Info, "", CInt(errNum), "")
            MLog.Log(SelraLia.TraceLevel.Warning, String.Format("{0}; Info=[{1}]", .message.Message, .Info))
        End With
    End Sub

    Private Function GetPublishMessage(ByVal Code As EPublishMessages) As String
        ' Always looks in the EError domain, warnings included; the code is narrowed to Short.
        GetPublishMessage = GGDTAPublish.MMessage.FindMessage(EPublishDomain.EError, CShort(Code))
    End Function


    ''' <summary>
    ''' Matches by member name, ignoring case. A language with no LanguageCodeEnum member of the
    ''' same name falls back to English, so callers always get a code.
    ''' </summary>
    Friend Function GetDTALanguageCode(ByVal g7LanguageCode As GData.GDeclaration.EListLanguage) As LanguageCodeEnum
        Dim langCodeEnum As LanguageCodeEnum
        Try
            langCodeEnum = System.Enum.Parse(GetType(LanguageCodeEnum), g7LanguageCode.ToString, True)
        Catch ex As Exception
            ' Language code not managed in DTA
            langCodeEnum = LanguageCodeEnum.en
        End Try
        Return langCodeEnum
    End Function
End Module
