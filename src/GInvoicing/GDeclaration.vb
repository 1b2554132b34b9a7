' Declares the enumerations shared by the invoicing classes: error domains, payment types and
' statuses, invoice statuses and types, detail and presentation options, and rollup modes. The
' bit-valued enums are combined with Or and tested with And; the rest hold a single choice. The
' enums carry no logic. GPayment stores EPaymentType and EPaymentStatus values, and
' GSalePaymentDetail passes an EGIDomain member when it reports an error.
Option Strict Off
Option Explicit On
Public Module GDeclaration
    ''' <summary>
    ''' No explicit values, so members count from 0, and EGIDGInvoiceDetail is 5. Inserting a member
    ''' above another renumbers every later one.
    ''' </summary>
    Public Enum EGIDomain
        EGIDGGInvoicing
        EGIDGMInvoice
        EGIDGMPayment
        EGIDGMFollowUp
        EGIDGInvoice
        EGIDGInvoiceDetail
        EGIDGCredit
        EGIDGPayment
        EGIDGInvoiceReport
        EGIDGAdjustmentOperation
        EGIDGInformationDetail
        EGIDGAdjAccount
        EGIDPaymentType
    End Enum
    'Paymenttype table
    Public Enum EPaymentType
        EPTPayment = 1
        EPTRePayment = 2
        EPTGuarantee = 3
    End Enum
    Public Enum EPaymentStatus
        EPSNormal
        EPSNoPaid
        EPSAccounted
    End Enum
    ''' <summary>
    ''' Each value is a distinct power of two, so options add up without clashing: name plus capital
    ''' is 1 + 16 = 17.
    ''' </summary>
    Public Enum EICompanyPresentation
        eicpname = 1
        eicpexternref = 2
        eicpactivitycode = 4
        eicplegalstatus = 8
        eicpcapital = &H10
        eicpadress = &H20
        EICPAccountnumber = &H40
        EICPTaxID = &H80
    End Enum
    Public Enum EIContractCustomerPresentation
        eiccpexternref = 1
        eiccpactivitycode = 2
        eiccplegalstatus = 4
        EICCPDateofpayment = 8
        EICCPDateofpaymenttype = 16
        EICCPBillingperiod = 32
        EICCPPaymenttype = 64
        EICCPLimitdateofpayment = 128
        EICCPTaxID = 256
    End Enum
    ' Invoice
    Public Enum EInvoiceStatus
        EISControl = 1
        EISValid = 2
        EISCancel = 3
    End Enum

    Public Enum EInvoiceDetailType
        EIDTStandard = 1
        EIDTAdjustment = 2
        EIDTDiscount = 3
    End Enum

    Public Enum EInvoiceType
        EITStandard = 1
        EITExceeding = 2
        EITContractDiscount = 3
        EITReservation = 4
        EITRide = 5
        EITTicket = 6
        EITInvoiceInfo = 7
        EITBehalfOfCustomer = 8
    End Enum

    Public Enum EIDateMode
        EIDMFixedDate
        EIDMLastAccountingDate
    End Enum

    Public Enum EControlDetailType
        ECDTOp
        ECDTTermPay
        ECDTSalePay
        ECDTOpAdj
    End Enum

    ''' <summary>
    ''' Two members are tied to other enums: ECADTInvoice equals EITStandard (1) and ECADTGuarantee
    ''' equals EPTGuarantee (3). Renumbering those enums changes these values too.
    ''' </summary>
    Public Enum ECustomerAccountDetailType
        ECADTInvoice = EInvoiceType.EITStandard
        ECADTPayment = 2
        ECADTGuarantee = EPaymentType.EPTGuarantee
    End Enum

    ''' <summary>
    ''' ESPDCInvoiceDate is 0, so a field of this type that is never assigned holds InvoiceDate.
    ''' </summary>
    Public Enum EStartPaymentDateCalculation
        ESPDCEndMonth = 1
        ESPDCInvoiceDate = 0
    End Enum

    Public Enum EInformationDetailType
        EIFDTMonthCom = 1
        EIFDTMoreCom = 2
    End Enum

    ''' <summary>
    ''' The values are not in declaration order, so compare by name rather than by position. Zero is
    ''' EIRNone.
    ''' </summary>
    Public Enum EIRollup
        EIRNone = 0
        EIROperationDate = 3
        EIRAccountingDate = 2
        EIRRef = 4
        EIRVoucher = 1
    End Enum

    Public Enum ECommissionType
        ECTNone
        ECTComm
        ECTSurComm
        ECTRide
        ECTBlock
    End Enum

    Public Enum ELetterDetailType
        ELDInvoiceToPay
        ELDInvoiceMustBePaid
    End Enum

    <Flags()> Public Enum EIDetailPresentation
        EIDPAccountingDate = 1
        EIDPOperationDate = 2
        EIDPRef = 4
        EIDPLabel = 8
        EIDPQuantity = 16
        EIDPUnitPrice = 32
        EIDPTax = 64
        EIDPAmount = 128
        EIDPNum = 256
        EIDPVoucher = 512
    End Enum

    ''' <summary>
    ''' ENIAll is 0 while the others are single bits, and x And 0 is always 0. So ENIAll can only be
    ''' tested by equality.
    ''' </summary>
    Public Enum ENullInvoice
        ENIAll = 0
        ENIFree = 1
        ENISalePay = 2
        ENICancel = 4
    End Enum
    ''' <summary>
    ''' Message domains of the invoicing message file (FindMessage's first argument).
    ''' </summary>
    Public Enum EMessageType
        EMessError = 1
    End Enum
        <Flags()> Public Enum EITotalsPresentation
        eitptotals = 1
        eitpHT = 2
        eitpTax = 4
    End Enum
End Module
