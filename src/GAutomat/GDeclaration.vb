''' <summary>
''' Holds, as nested types, the enumerations shared across the kiosk: reservation lookup and
''' results, languages, sale contexts, device types and states, card checks, print errors and DTA
''' validation results. Several enums set explicit values, and each member after one counts on from
''' it. Reordering members, or removing an explicit value, therefore shifts the numbers of the
''' members that follow.
''' </summary>
Public Class GDeclaration

    ''' <summary>
    ''' GDTA.GetReservations sends the web-shop flag only for WebShopReservationNumber; any other
    ''' value is sent as a DTA number.
    ''' </summary>
    Public Enum EReservationNumberType
        DTAReservationNumber = 1
        WebShopReservationNumber = 2
    End Enum

    ''' <summary>
    ''' GDTA.GetReservations casts the DTA order error code straight to this type, so service codes
    ''' are matched by number. ErrInvalidProduct and ErrDTANotConfigured are set by GDTA itself.
    ''' </summary>
    Public Enum GetReservationsStatus
        Success = 0
        ErrNoExist = 1
        ErrCanceled = 2
        ErrAlreadyProduced = 3
        ErrNotPrintable = 4
        ErrContactNotB2C = 5
        ErrTooComplex = 6
        ErrProductNotFound = 7
        ErrConsumerCategoryNotFound = 8
        ErrEmptyReservedOrder = 9
        ErrNegativeQuantity = 10
        ErrUnconsistantQuantity = 11
        ErrInvalidConfirmationNumber = 12
        ErrInvalidProduct = 98
        ErrDTANotConfigured = 99
        ErrCRMNotConnected = 1000
        ErrCRMPaymentNotDefined = 1001
        ErrB2CNotFound = 1002
    End Enum

    ''' <summary>
    ''' The first eight languages take 0 to 7; aa restarts at 10, so 8 and 9 have no member and
    ''' later codes count on from there, e.g. ab is 11 and ae is 12.
    ''' </summary>
    Public Enum ELanguageAutomat
        fr
        es
        en
        de
        it
        nl
        pt
        da
        aa = 10
        ab
        ae
        af
        ak
        am
        an
        ar
        ''' <summary>
        ''' Brackets let VB keywords such as As, Is, Or and To serve as member names.
        ''' </summary>
        [as]
        av
        ay
        az
        ba
        be
        bg
        bh
        bi
        bm
        bn
        bo
        br
        bs
        ca
        ce
        ch
        co
        cr
        cs
        cu
        cv
        cy
        dv
        dz
        ee
        el
        eo
        et
        eu
        fa
        ff
        fi
        fj
        fo
        fy
        ga
        gd
        gl
        gn
        gu
        gv
        ha
        he
        hi
        ho
        hr
        ht
        hu
        hy
        hz
        ia
        id
        ie
        ig
        ii
        ik
        io
        [is]
        iu
        ja
        jv
        ka
        kg
        ki
        kj
        kk
        kl
        km
        kn
        ko
        kr
        ks
        ku
        kv
        kw
        ky
        la
        lb
        lg
        li
        ln
        lo
        lt
        lu
        lv
        mg
        mh
        mi
        mk
        ml
        mn
        mo
        mr
        ms
        mt
        my
        na
        nb
        nd
        ne
        ng
        nn
        no
        nr
        nv
        ny
        oc
        oj
        om
        [or]
        os
        pa
        pi
        pl
        ps
        qu
        rm
        rn
        ro
        ru
        rw
        sa
        sc
        sd
        se
        sg
        sh
        si
        sk
        sl
        sm
        sn
        so
        sq
        sr
        ss
        st
        su
        sv
        sw
        ta
        te
        tg
        th
        ti
        tk
        tl
        tn
        [to]
        tr
        ts
        tt
        tw
        ty
        ug
        uk
        ur
        uz
        ve
        vi
        vo
        wa
        wo
        xh
        yi
        yo
        za
        zh
        zu
    End Enum

    ''' <summary>
    ''' GDTA prepares reserved items in EContextReservation, which is 5.
    ''' </summary>
    Public Enum EContext
        EContextCB
        EContextMagn
        EContextReload
        EContextExtension
        EContextPayLater
        EContextReservation
    End Enum
    Public Enum EGender
        Unknown
        Male
        Female
    End Enum

    ''' <summary>
    ''' ECMQ is 0 and ECLUB is 3; no member has 1 or 2.
    ''' </summary>
    Public Enum EAutCardType
        ECMQ
        ECLUB = 3
    End Enum

    Public Enum EStateSuper
        SST_START
        SST_OK
        SST_PAUSE
        SST_OUT_OF_ORDER
        SST_STOP
        SST_PAUSE_FORCED
    End Enum

    Public Enum EAutDisplayMode
        EDM_SingleScreen
        EDM_ThreeScreen
        EDM_FourScreen
    End Enum

    Public Enum EAutPrinterType
        EPTNone
        EPTIER512
        EPTUBI401
        EPTELTRON
        EPTINTERMEC4100
        EPTSD360
        EPTIER411
        EPTINTERMEC3400
        EPTSD550
        EPTSD360_3
        EPTSD370_TX_3
        EPTSDDTL
        EPTINTERMECF4
        EPTEvolisSB
        EPTEvolisSBT
        EPTEpsonTM88
        EPTWinPrinter
        EPTKeyDuo

        ''' <summary>
        ''' Blank lines do not break the numbering: EPTBCScanner follows EPTKeyDuo as 18, and
        ''' EPTKeyDetectorGate below is 27.
        ''' </summary>
        EPTBCScanner
        EPTBGenericXML
        EPTINTERMECPF4_USB
        EPTCoUnlimited1S
        EPTCoUnlimited3S
        EPTVirtualDTA
        EPTCoUnlimitedLeporello
        EPTCOUnlimitedBasicOPOS
        EPTVirtualPrinter

        EPTKeyDetectorGate
    End Enum

    ''' <summary>
    ''' Values run 0, 1, 8 to 10, 12, 13, 15 and 20; EPSKeyCardStack2 follows 8 as 10, and
    ''' EPSPaperStack2 follows 12 as 13.
    ''' </summary>
    Public Enum EAutPaperSource
        EPSNone
        EPSPaper
        EPSOnitContactLess = 8
        EPSKeyCardStack1
        EPSKeyCardStack2
        EPSPaperStack1 = 12
        EPSPaperStack2
        EPSPaperStack1_2 = 15
        EPSKeyCardStack1_2 = 20
    End Enum

    Public Enum ETransmissionAutomat
        ECTNone
        ECTModem
        ECTNetwork
    End Enum

    Public Enum EWriteTransactionMode
        EWTM_CreditCard
        EWTM_Cash
    End Enum

    Public Enum EReceiptState
        ERS_OK
        ERS_EMPTY
        ERS_NEAR_EMPTY
    End Enum
  
    ''' <summary>
    ''' With EFS_UNKNOWN at -1, the three remaining states get 0, 1 and 2, the same numbers as the
    ''' three EReceiptState members.
    ''' </summary>
    Public Enum EFeederState
        EFS_UNKNOWN = -1
        EFS_OK
        EFS_EMPTY
        EFS_NEAR_EMPTY
    End Enum

    Public Enum EStatePrintTicket
        EprintingNone
        EPrintingInProgress
        EPrintingOK
        EPrintingError
    End Enum

#Region " Card management "
    ' Result of the Magnetic check tickets
    ' Use to manage the display of 098 or 104 in CheckCardStep1 context.
    '  It's because the behaviour change between Cash Release and 
    '  printing context. 
    Public Enum ECheckMagCard
        EMC_OK ' Contains at least one ticket available (monoticket ou magnreload ou MCMenu)
        EMC_ERROR_TEXT  ' Error during the wanted context: 098 "reversed card", 181 220,221 "login is needed"
        EMC_INIT_NOT_DONE    ' No display in the unknown or used card
        EMC_INVALID_CARD_TYPE    ' 104 "This card cannot be used on this automat"
        EMC_NO_VALID_TICKETS ' The catalogue is correct but no ticket is available on this catalogue ("" in CB context, 099 in other contexts)
        ''' <summary>
        ''' These two follow the commented members as 5 and 6.
        ''' </summary>
        EMC_ERR_CONTRACT_CUSTOMER
        EMC_ERR_PRICEGROUP
    End Enum
#End Region

    ''' <summary>
    ''' Each member has an explicit value, so the numbers are sparse; a number with no member, such
    ''' as 5, still converts to this type but prints as the number.
    ''' </summary>
    Public Enum EPrintError
        UnknownError = -1
        ERSSuccess = 4
        ERSSDExist = 25
        ERSSDKCFull = 28
        ERSDamagedKeycard = 31
        ERSNotEnoughAutorisation = 34
        ERSBadOrMissingKeycard = 52
        ERSSingleUse = 59
        ERSDataCarrierNotAllowed = 82
        ERSCodingFailedKeycardTooFarFromAntenna = 83
        ERSReservedOrderLocked = 1000
    End Enum

    ''' <summary>
    ''' GDTA.ValidateDataCarrierWithTicketAndPriceGroup maps the DTA identification outcome to this;
    ''' OK is 0 and is also what it returns outside DTA mode.
    ''' </summary>
    Public Enum DTAValidateDataCarrierStatus
        OK
        ChipID_not_supported_by_Contractor
        ChipId_not_supported_by_Product
        Valid_Permission_on_same_Pool
        ExceptionHasOccured
    End Enum

    ''' <summary>Texts of domain 2 of the kiosk's message catalogue (GMGAutomat).</summary>
    Public Enum EReferential
        ''' <summary>
        ''' The only member, numbered 1 rather than the default 0.
        ''' </summary>
        EPayLabel = 1
    End Enum
End Class
