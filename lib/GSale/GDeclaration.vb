''' <summary>
''' The enumerations of GSale. The numbers are stored in the databases (SOperation.OperationType,
''' SCashState.Status, and CashState.Status of the accounting database read by CheckAccount).
''' </summary>
Public NotInheritable Class GDeclaration

    ''' <summary>
    ''' The type of an operation. Sales go by pairs, the cancel one after its sale (0/1 sale,
    ''' 4/5 linked sale, 7/8 sale on voucher, 10/11 linked sale on voucher); 029 counts the sold
    ''' products over 0, 7, 4 and 10. The OT* names of the integration and the English names of
    ''' the web cash desk are other names for the same types; 12 to 16 stand alone (13, 14
    ''' and 16 take back a sale).
    ''' </summary>
    Public Enum EOperation
        EOpeSale = 0
        Vente = 0
        OTBooking = 0
        TICKET_SALE = 0
        OTPrestation = 1
        TICKET_SALE_CANCELATION = 1
        EOpeTransaction = 2
        EOpePayment = 3
        OTPayments = 3
        EOpeSaleLink = 4
        OTOption = 4
        OTExtra = 5
        EOAvoir = 6
        OTAvoirPayments = 6
        EOpeSaleVoucher = 7
        OTBookingCancel = 7
        OTPrestationCancel = 8
        _1stStartShift = 9
        EOpeSaleLinkVoucher = 10
        OTOptionCancel = 10
        OTExtraCancel = 11
        OTWaitingService = 12
        PREFUND = 13
        DEPARTURETAXPREFUND = 14
        ACCESS_CONTROL_PLACE_RESERVATION = 15
        SELF_ALLOCATION = 16
    End Enum

    ''' <summary>
    ''' Flags of a cash state (SCashState.Status) and of an accounting day (CashState.Status).
    ''' </summary>
    <Flags()> Public Enum ECashStateStatus As Short
        ECSSCurrent = 1
        ECSSStop = 2
        ECashStateCloture = 2
        ecssvalid = 64
    End Enum

    ''' <summary>
    ''' Which operations of a transaction are walked: all of them, or only the sold tickets.
    ''' </summary>
    Public Enum FindFirstSOperationFromTransactionModeEnum
        All = 0
        Ticket = 1
    End Enum

End Class
