''' <summary>
''' The codes of the partner booking data. The numbers are stored in the GDta database, so they
''' stay as they are.
''' </summary>
Public Class GDeclaration

    ''' <summary>The access control of a company's partner booking (Config.ACType).</summary>
    Public Enum EControlType
        ENone = 0
        None = ENone
        Dll370 = 1
        _370 = Dll370
        HS2 = 2
        WSDTr370 = 3
        AdmisionControl = 4
    End Enum

    Public Enum ELastPublishState
        ENone = 0
        ESuccess = 1
        EError = 2
    End Enum

    ''' <summary>Warnings a publication may raise (Config.PublishWarning holds their sum).</summary>
    <Flags()> Public Enum EPublishWarning
        ELocalization = 1
        ETicketEncodable = 2
        EmailCapture = 4
        IssuePackage = 8
    End Enum

    Public Enum EPublishType
        EOPOS = 0
        DataTransfer = 1
    End Enum

    Public Enum EPartnerType
        EPartnerCustomer = 0
        Organizer = 1
        Retailer = 2
    End Enum

    ''' <summary>
    ''' What an order item does. The web service books an item with Other (its older copy 002 with
    ''' Booked), which the sale integration posts as a sale (Sale, Positive): one value.
    ''' </summary>
    Public Enum EOperationType
        Other = 0
        Sale = Other
        Positive = Sale
        Cancelation = 2
        ReturnDTA = 3
    End Enum

    Public Enum EOrderType
        Preorder = 0
        Postorder = 1
        Both = 2
        ROEFree = 3
        ROEExchanged = 4
        enManual = 5
    End Enum

    Public Enum EDeliveryMode
        OtherDeliveryMode = 0
        Express = 1
        Manual = 2
    End Enum

    Public Enum EGender
        Not_Defined = 0
        Male = 1
        Female = 2
    End Enum

    Public Enum EIntegrationStatus
        ToIntegrate = 0
        DTAIntegrated = 1
        Reserved = 2
        Produced = 3
        SubItem = 4
        BackOfficeDone = 5
    End Enum

    Public Enum EIdentificationType
        CREDIT_CARD = 0
        ETICKET = 1
        QRCode = 2
        OF_BOOKING_WITHOUT_CARD = 3
    End Enum

    Public Enum EAttributeType
        Photo = 1
        STExternalInfo = 2
    End Enum

    ''' <summary>The web methods of the ContractorService, as the audit log records them (the flow log folders
    ''' are the names without their E).</summary>
    Public Enum EContractorService
        ECatalog = 0
        EOrderTicket = 1
        EOrderCancelation = 2
        ETicketCancelation = 3
        EIdentificationBlockage = 4
        EIdentificationUnblockage = 5
        EConsumptionState = 6
        ESystemAvailability = 7
        EPermissionAccess = 8
        EPermissionListAccess = 9
        EPermissionBlockage = 10
        EPermissionUnblockage = 11
        EVersion = 12
    End Enum

    Public Enum ELogType
        Info = 0
        Warning = 1
        [Error] = 2
        Debug = 3
        AuditLog = 4
    End Enum

End Class
