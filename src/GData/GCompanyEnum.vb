' Declares private enumerations whose numbers the company class uses as lookup indices.
' Error_Renamed values go to GDI.Error.Init to identify which check failed. The other enums are
' passed to MMessage.FindMessage as message numbers within a domain, to obtain default codes and
' labels. Changing a member's value therefore changes which message or error is used.
' EInfoListItemCode and EInfoListItemLabel are numbered independently, so a matching pair such as
' the hotel entries has code 0 and label 6, and ETCurrencyLabel skips values.
Partial Public Class GCompany
    Private Enum Error_Renamed
        EMandatoryCode = 0
        EMandatoryName = 1
        EAddNewAccount = 2
        EDeleteAccount = 3
        EValidateWeaCalendar = 4
        EValidateActCalendar = 5
        EValidateDayCalendar = 6
        EValidateDuplicateSupport = 7
        EValidateReceiptSupport = 8
        EValidatePriceGroup = 9
        EValidatePriceGroupDesc = 10
        EValidatePriceGroupgroup = 11
        EValidatePrintingFormat = 12
        EAllow = 13
    End Enum

    Private Enum EDefaultDataLabel
        EDDLCalendarLabel = 0
        EDDLPeriodTypeCode = 1
        EDDLPeriodTypeLabel = 2
        EDDLPriceGroupLabel = 3
        EDDLTaxCodeEXO = 4
        EDDLTaxLabelEXO = 5
        EDDLTaxCodeTVA5 = 6
        EDDLTaxLabelTVA5 = 7
        EDDLTaxCodeTVA19 = 8
        EDDLTaxLabelTVA19 = 9
        EDDLPriceGroupGeski = 10
    End Enum

    Private Enum EInfoListItemCode
        EILICCTYPEHotel = 0
        EILICCTYPECar = 1
        EILICCTYPETo = 2
        EILICCTYPEInter = 3
        EILICCTYPEAssoc = 4
        EILICCTYPEEski = 5
        EILICCTYPECe = 6
        EILICCTYPEClub = 7
        EILICCTYPEAgenc = 8
        EILICCTYPEHerbe = 9
        EILICCTYPENoEntry = 10
        EILICECHRE30J = 11
        EILICECHRE60J = 12
        EILICECHRE90J = 13
        EILICECHMOFMois = 14
        EILICECHMOFactu = 15
        EILICFACPEAv15 = 16
        EILICFACPEAp15 = 17
    End Enum

    Private Enum EInfoListItemLabel
        EILILFrench = 0
        EILILBritish = 1
        EILILGerman = 2
        EILILSpanish = 3
        EILILItalian = 4
        EILILSwiss = 5
        EILILHotel = 6
        EILILCar = 7
        EILILTo = 8
        EILILInter = 9
        EILILAssoc = 10
        EILILEski = 11
        EILILCe = 12
        EILILClub = 13
        EILILAgenc = 14
        EILILHerbe = 15
        EILIL30J = 16
        EILIL60J = 17
        EILIL90J = 18
        EILILFMois = 19
        EILILFactu = 20
        EILILAv15 = 21
        EILILAp15 = 22
        EILILNoEntry = 23
    End Enum

    Private Enum ETCurrencyLabel
        ETCLEURO = 1
        ETCLFRANCSUISSE = 2
        ETCLDOLLARS = 5
        ETCLLIVRE = 6
    End Enum

    Private Enum EPaymentTypeCode
        ''' <summary>
        ''' Code and label members are paired by value, so EPTCESP and EPTLEspece are both 6.
        ''' </summary>
        EPTCCB = 2
        EPTCCCP = 3
        EPTCCHQ = 4
        EPTCDEV = 5
        EPTCESP = 6
        EPTCTERM = 7
        EPTCTRAV = 8
    End Enum

    Private Enum EPaymentTypeLabel
        EPTLCarteBleue = 2
        EPTLCcp = 3
        EPTLCheque = 4
        EPTLDevise = 5
        EPTLEspece = 6
        EPTLTerme = 7
        EPTLTraveller = 8
    End Enum
End Class
