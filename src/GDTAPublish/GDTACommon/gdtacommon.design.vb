' Declares the enumerations used by the schema's common, contact, sales and catalog XML
' namespaces, each with an XmlType namespace so XmlSerializer reads and writes members by name. No
' member carries an XmlEnum attribute, so a value's XML text is its identifier without escaping
' brackets, and text matching no member makes deserialization fail. Numeric values are implicit
' and count from 0 in declaration order. An unset field therefore holds the first member, and
' reordering members changes the numbers while the XML stays the same. Option Strict Off lets
' callers assign plain integers to these types without an explicit conversion.
Option Strict Off
Option Explicit On

Namespace GWSDTACommon
    
    ''' <summary>
    ''' Language codes are serialized exactly as written, so a code appears as af_ZA with an
    ''' underscore, and text such as af-ZA matches no member. aa is 0 and ab is 1, so an unset
    ''' language equals aa.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>  _
    Public Enum LanguageCodeEnum
        aa
        ab
        af
        af_ZA
        am
        ar
        ar_AE
        ar_BH
        ar_DZ
        ar_EG
        ar_IQ
        ar_JO
        ar_KW
        ar_LB
        ar_LY
        ar_MA
        ar_OM
        ar_QA
        ar_SA
        ar_SD
        ar_SY
        ar_TN
        ar_YE
        ''' <summary>
        ''' Brackets escape the Visual Basic keyword As, and the member's XML text is the lower-case
        ''' as. The same holds for in, is, or and to below.
        ''' </summary>
        [as]
        ay
        az
        ''' <summary>
        ''' The script suffix comes after the region in these names, so az_AZ_Cyrl and az_AZ_Latn
        ''' are distinct values with distinct XML text.
        ''' </summary>
        az_AZ_Cyrl
        az_AZ_Latn
        ba
        be
        be_BY
        bg
        bg_BG
        bh
        bi
        bn
        bo
        br
        ca
        ca_ES
        co
        cs
        cs_CZ
        cy
        da
        da_DK
        de
        de_AT
        de_CH
        de_DE
        de_LI
        de_LU
        dz
        el
        el_CY
        el_GR
        en
        en_AU
        en_BZ
        en_CA
        en_CB
        en_GB
        en_IE
        en_IN
        en_JM
        en_MT
        en_NZ
        en_PH
        en_SG
        en_TT
        en_US
        en_ZA
        en_ZW
        eo
        es
        es_AR
        es_BO
        es_CL
        es_CO
        es_CR
        es_DO
        es_EC
        es_ES
        es_GT
        es_HN
        es_MX
        es_NI
        es_PA
        es_PE
        es_PR
        es_PY
        es_SV
        es_US
        es_UY
        es_VE
        et
        et_EE
        eu
        eu_ES
        fa
        fa_IR
        fi
        fi_FI
        fj
        fo
        fo_FO
        fr
        fr_BE
        fr_CA
        fr_CH
        fr_FR
        fr_LU
        fr_MC
        fy
        ga
        ga_IE
        gd
        gl
        gl_ES
        gn
        gu
        gu_IN
        ha
        he
        he_IL
        hi
        hi_IN
        hr
        hr_HR
        hu
        hu_HU
        hy
        hy_AM
        ia
        id
        id_ID
        ie
        ik
        [in]
        in_ID
        [is]
        is_IS
        it
        it_CH
        it_IT
        iw
        iw_IL
        ja
        ja_JP
        ji
        jw
        ka
        ka_GE
        kk
        kk_KZ
        kl
        km
        kn
        kn_IN
        ko
        ko_KR
        ks
        ku
        ky
        ky_KG
        la
        ln
        lo
        lt
        lt_LT
        lv
        lv_LV
        mg
        mi
        mk
        mk_MK
        ml
        mn
        mn_MN
        mo
        mr
        mr_IN
        ms
        ms_BN
        ms_MY
        mt
        mt_MT
        my
        na
        ne
        nl
        nl_BE
        nl_NL
        no
        no_NO
        oc
        om
        [or]
        pa
        pa_IN
        pl
        pl_PL
        ps
        pt
        pt_BR
        pt_PT
        qu
        rm
        rn
        ro
        ro_RO
        ru
        ru_RU
        rw
        sa
        sa_IN
        sd
        sg
        sh
        si
        sk
        sk_SK
        sl
        sl_SI
        sm
        sn
        so
        sq
        sq_AL
        sr
        sr_BA
        sr_CS
        sr_ME
        sr_RS
        sr_SP_Cyrl
        sr_SP_Latn
        ss
        st
        su
        sv
        sv_FI
        sv_SE
        sw
        sw_KE
        ta
        ta_IN
        te
        te_IN
        tg
        th
        th_TH
        ti
        tk
        tl
        tn
        [to]
        tr
        tr_TR
        ts
        tt
        tt_RU
        tw
        uk
        uk_UA
        ur
        ur_PK
        uz
        uz_UZ_Cyrl
        uz_UZ_Latn
        vi
        vi_VN
        vo
        wo
        xh
        yo
        zh
        zh_CHS
        zh_CHT
        zh_CN
        zh_HK
        zh_MO
        zh_SG
        zh_TW
        zu
    End Enum
    
    ''' <summary>
    ''' Two-letter upper-case country codes. AD is 0, so a country that was never set equals AD
    ''' rather than being empty.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>  _
    Public Enum CountryCodeEnum
        AD
        AE
        AF
        AG
        AI
        AL
        AM
        AN
        AO
        AQ
        AR
        ''' <summary>
        ''' AS, DO, IN, IS, ME and TO are bracketed because they collide with Visual Basic keywords.
        ''' Their XML text carries no brackets.
        ''' </summary>
        [AS]
        AT
        AU
        AW
        AX
        AZ
        BA
        BB
        BD
        BE
        BF
        BG
        BH
        BI
        BJ
        BM
        BN
        BO
        BR
        BS
        BT
        BV
        BW
        BY
        BZ
        CA
        CC
        CD
        CF
        CG
        CH
        CI
        CK
        CL
        CM
        CN
        CO
        CR
        CU
        CV
        CX
        CY
        CZ
        DE
        DJ
        DK
        DM
        [DO]
        DZ
        EC
        EE
        EG
        EH
        ER
        ES
        ET
        FI
        FJ
        FK
        FM
        FO
        FR
        GA
        GB
        GD
        GE
        GF
        GH
        GI
        GL
        GM
        GN
        GP
        GQ
        GR
        GS
        GT
        GU
        GW
        GY
        HK
        HM
        HN
        HR
        HT
        HU
        ID
        IE
        IL
        [IN]
        IO
        IQ
        IR
        [IS]
        IT
        JM
        JO
        JP
        KE
        KG
        KH
        KI
        KM
        KN
        KP
        KR
        KW
        KY
        KZ
        LA
        LB
        LC
        LI
        LK
        LR
        LS
        LT
        LU
        LV
        LY
        MA
        MC
        MD
        [ME]
        MG
        MH
        MK
        ML
        MM
        MN
        MO
        MP
        MQ
        MR
        MS
        MT
        MU
        MV
        MW
        MX
        MY
        MZ
        NA
        NC
        NE
        NF
        NG
        NI
        NL
        NO
        NP
        NR
        NU
        NZ
        OM
        PA
        PE
        PF
        PG
        PH
        PK
        PL
        PM
        PN
        PR
        PS
        PT
        PW
        PY
        QA
        RE
        RO
        RS
        RU
        RW
        SA
        SB
        SC
        SD
        SE
        SG
        SH
        SI
        SJ
        SK
        SL
        SM
        SN
        SO
        SR
        ST
        SV
        SY
        SZ
        TC
        TD
        TF
        TG
        TH
        TJ
        TK
        TL
        TM
        TN
        [TO]
        TR
        TT
        TV
        TW
        TZ
        UA
        UG
        UM
        US
        UY
        UZ
        VA
        VC
        VE
        VG
        VI
        VN
        VU
        WF
        WS
        YE
        YT
        ZA
        ZM
        ZW
    End Enum
    
    ''' <summary>
    ''' Currency codes numbered from ADP = 0 through ZWL in the order shown. Pairs such as AZM and
    ''' AZN, or TRL and TRY, are both members, so either text deserializes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>  _
    Public Enum CurrencyCodeEnum
        ADP
        AED
        AFA
        AFN
        ALL
        AMD
        ANG
        AOA
        AOK
        ARA
        ARS
        ATS
        AUD
        AWG
        AZM
        AZN
        BAD
        BAM
        BBD
        BDT
        BEF
        BGL
        BGN
        BHD
        BIF
        BMD
        BND
        BOB
        BRL
        BRR
        BSD
        BWP
        BYR
        BZD
        CAD
        CDF
        CDP
        CHF
        CLP
        CNY
        COP
        CRC
        CUP
        CVE
        CYP
        CZK
        DEM
        DJF
        DKK
        DOP
        DRP
        DZD
        ECS
        ECU
        EEK
        EGP
        ERN
        ESP
        ETB
        EUR
        FIM
        FJD
        FKP
        FRF
        GBP
        GEK
        GEL
        GHC
        GHS
        GIP
        GMD
        GNF
        GRD
        GTQ
        GWP
        GYD
        HKD
        HNL
        HRD
        HRK
        HTG
        HUF
        IDR
        IEP
        ILS
        INR
        IQD
        IRR
        ISK
        ITL
        JMD
        JOD
        JPY
        KES
        KGS
        KHR
        KIS
        KMF
        KPW
        KRW
        KWD
        KYD
        KZT
        LAK
        LBP
        LKR
        LRD
        LSL
        LTL
        LUF
        LVL
        LYD
        MAD
        MDL
        MGA
        MGF
        MKD
        MMK
        MNC
        MNT
        MOP
        MRO
        MTL
        MUR
        MVR
        MWK
        MXN
        MXP
        MYR
        MZM
        MZN
        NGN
        NIC
        NIO
        NIS
        NLG
        NOK
        NPR
        NZD
        OMR
        PAB
        PEI
        PEN
        PES
        PGK
        PHP
        PKR
        PLN
        PLZ
        PTE
        PYG
        QAR
        RMB
        ROL
        RON
        RSD
        RUB
        RUR
        RWF
        SAR
        SBD
        SCR
        SDG
        SDP
        SEK
        SGD
        SHP
        SIT
        SKK
        SLL
        SOS
        SRD
        SRG
        STD
        SUR
        SVC
        SYP
        SZL
        THB
        TJR
        TJS
        TMM
        TMT
        TND
        TOP
        TPE
        TRL
        ''' <summary>
        ''' Brackets escape the keyword Try, and the serialized text is TRY.
        ''' </summary>
        [TRY]
        TTD
        TWD
        TZS
        UAH
        UGS
        UGX
        USD
        UYP
        UYU
        UZS
        VEB
        VEF
        VND
        VUV
        WST
        XAF
        XCD
        XOF
        XPF
        YER
        ZAR
        ZMK
        ZRZ
        ZWD
        ZWL
    End Enum
    
    ''' <summary>
    ''' PRE_SALES is 0, so it is the value of an unset calculation mode. POST_PAYMENT is 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>  _
    Public Enum CalculationModeEnum
        PRE_SALES
        POST_PAYMENT
    End Enum
    
    ''' <summary>
    ''' PRICE is 0 and TARIFF is 1, so an unset price type equals PRICE.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>  _
    Public Enum PriceTypeEnum
        PRICE
        TARIFF
    End Enum
    
    ''' <summary>
    ''' POST_PAYMENT here shares its text with CalculationModeEnum.POST_PAYMENT but not its number:
    ''' 3 here, 1 there. Converting between the two types must go by name, not by cast.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>  _
    Public Enum ProductNatureEnum
        KEYCARD_DEPOSIT
        CAR_SHORT_TERM_PARKING
        TRUCK_SHORT_TERM_PARKING
        POST_PAYMENT
        TICKET_LOSS
        OTHER
        REFUND
        CANCELATION_FEE
        CAR_RESERVATION_PARKING
    End Enum
    
    ''' <summary>
    ''' NONE is 0, so an unset rounding rule equals NONE. The four rounding members follow as 1 to 4
    ''' in the order shown.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>  _
    Public Enum RoundingRuleCodeEnum
        NONE
        ROUND_LOWER_PRECISION
        ROUND_HIGHER_PRECISION
        ROUND_NEAREST_PRECISION_UP
        ROUND_NEAREST_PRECISION_DOWN
    End Enum
    
    ''' <summary>
    ''' QR_Code is declared after Other and is 10. A range check that stops at Other (9) would
    ''' exclude it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>  _
    Public Enum BarcodeSymbologyEnum
        Standard_2Of5
        Interleaved_2Of5
        EAN
        UPC
        Code_39
        Code_93
        Code_128
        DataMatrix_2D
        MSI
        Other
        QR_Code
    End Enum
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>  _
    Public Enum PosTypeEnum
        ''' <summary>
        ''' The last member is the lower-case other (13). Member names are case sensitive in the
        ''' XML, so the text Other would not match it.
        ''' </summary>
        AnyCashDesk
        AnyWebshop
        APS
        EasyCash
        ManualCash
        MAXXO
        OPOS
        ParkingEntryDevice
        VSM
        PPU
        Iskipass
        VWS
        MagicCube
        other
    End Enum
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>  _
    Public Enum CalculationCodeEnum
        ''' <summary>
        ''' Calculation codes run from TODAY_SEASON_PRICE (0) to ALIQUOTE_PRICE (4).
        ''' </summary>
        TODAY_SEASON_PRICE
        MAXIMUM_SEASON_PRICE
        MINIMUM_SEASON_PRICE
        MAIN_FRACTION_SEASON_PRICE
        ALIQUOTE_PRICE
    End Enum
    
    ''' <summary>
    ''' This enumeration lives in the contact namespace, unlike most here. Male is 0, so an unset
    ''' gender equals Male.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/contact")>  _
    Public Enum GenderTypeEnum
        Male
        Female
    End Enum
    
    ''' <summary>
    ''' Permission states run from Issued (0) to Expired (4), so an unset status equals Issued.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>  _
    Public Enum PermissionStatusEnum
        Issued
        Consumed
        Blocked
        Renewed
        Expired
    End Enum
    
    ''' <summary>
    ''' Cancelation is 0. The spelling is the XML text, so Cancellation would not deserialize.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>  _
    Public Enum BlockingReasonEnum
        Cancelation
        Refund
        Copy
        NewCard
        User
    End Enum
    
    ''' <summary>
    ''' Monday is 0 here, whereas System.DayOfWeek counts from Sunday = 0, so a numeric cast turns
    ''' Monday into Sunday. PublicHoliday (7) and ShoppingDay (8) have no System.DayOfWeek
    ''' counterpart.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>  _
    Public Enum DayOfWeekEnum
        Monday
        Tuesday
        Wednesday
        Thursday
        Friday
        Saturday
        Sunday
        PublicHoliday
        ShoppingDay
    End Enum
    
    ''' <summary>
    ''' Mail is 0, Pickup 1 and Other 2.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>  _
    Public Enum DeliveryModeEnum
        Mail
        Pickup
        Other
    End Enum
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>  _
    Public Enum ImageTypeEnum
        Jpeg
        Bitmap
    End Enum
    
    ''' <summary>
    ''' Any is 0, so an unset attribute category equals Any.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>  _
    Public Enum AttributeCategoryEnum
        Any
        Pricing
        Permission
        SalesChannel
    End Enum
    
    ''' <summary>
    ''' Members are lower case, so the XML must read no, optional or mandatory. Optional needs
    ''' brackets even in lower case because Visual Basic keywords are case insensitive.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>  _
    Public Enum NoOptionalMandatoryEnum
        no
        [optional]
        mandatory
    End Enum
    
    ''' <summary>
    ''' OrderTypeCode belongs to the sales namespace. PRODUCT_ORDER is 0, and
    ''' IDENTIFICATION_REPLACEMENT is 4.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")>  _
    Public Enum OrderTypeCode
        PRODUCT_ORDER
        TICKET_RESERVATION
        TICKET_PRODUCTION
        MANUAL_CANCELATION
        IDENTIFICATION_REPLACEMENT
    End Enum
    
    ''' <summary>
    ''' Near, Center and Far are 0, 1 and 2, the same numbers System.Drawing.StringAlignment uses
    ''' for these names.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")>  _
    Public Enum StringAlignmentEnum
        Near
        Center
        Far
    End Enum
    
    ''' <summary>
    ''' Names match System.Drawing.StringFormatFlags, but the values run 0 to 8 without a Flags
    ''' attribute, so they cannot be combined with Or. DirectionRightToLeft is 0 here but 1 in the
    ''' framework type, so conversion must go one flag at a time by name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")>  _
    Public Enum StringFormatFlagEnum
        DirectionRightToLeft
        DirectionVertical
        DisplayFormatControl
        FitBlackBox
        LineLimit
        MeasureTrailingSpaces
        NoClip
        NoFontFallback
        NoWrap
    End Enum
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")>  _
    Public Enum GraphicsUnitEnum
        ''' <summary>
        ''' Members are in alphabetical order, so Display is 0 and World is 6.
        ''' System.Drawing.GraphicsUnit has World = 0 and Display = 1, so a numeric cast of Display
        ''' yields World.
        ''' </summary>
        Display
        Document
        Inch
        Millimeter
        Pixel
        Point
        World
    End Enum
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")>  _
    Public Enum FontStyleEnum
        ''' <summary>
        ''' Bold is 0 and Regular is 2 here, while System.Drawing.FontStyle is a flags enum with
        ''' Regular = 0 and Bold = 1. A numeric cast therefore turns Bold into Regular, and one
        ''' value holds only one style.
        ''' </summary>
        Bold
        Italic
        Regular
        Strikeout
        Underline
    End Enum
    
    ''' <summary>
    ''' Optional is bracketed for the keyword, and its XML text is the capitalized Optional, unlike
    ''' the lower-case optional of NoOptionalMandatoryEnum. Mandatory is 0 and Additional is 5.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")>  _
    Public Enum AdditionalProductUsageEnum
        Mandatory
        Recommended
        [Optional]
        Merchandize
        TicketProduct
        Additional
    End Enum
    
    ''' <summary>
    ''' B2BImage is 0, B2CImage 1 and LargeImage 2.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")>  _
    Public Enum BitmapPlaceHolderEnum
        B2BImage
        B2CImage
        LargeImage
    End Enum
    
    ''' <summary>
    ''' Undefined is 0, so an unset usage equals Undefined rather than Default. Default is bracketed
    ''' because it is a keyword, and its XML text is Default.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")>  _
    Public Enum PrintMaskUsageEnum
        Undefined
        [Default]
        Renewal
        Cancelation
        Update
        Receipt
        CreditNote
        CancelCreditNote
        SubsPayment
        Refund
        AddOn
        Cashier
        Shelf
    End Enum
End Namespace
