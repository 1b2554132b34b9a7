Namespace GWSDTACommon

    ' The constructors that the web service and its plug-ins build these answers with. Each
    ' class keeps a parameterless constructor for the XML serializer.

    Partial Public Class ErrorInformation
        Public Sub New()
        End Sub

        Public Sub New(ByVal ErrorCode As Integer, ByVal ErrorMessage As String)
            Me.ErrorCode = ErrorCode
            Me.ErrorMessage = ErrorMessage
        End Sub
    End Class

    Partial Public Class OrderError
        Public Sub New()
        End Sub

        Public Sub New(ByVal SuccessfulFlag As Boolean)
            Me.SuccessfulFlag = SuccessfulFlag
        End Sub

        Public Sub New(ByVal SuccessfulFlag As Boolean, ByVal ErrorCode As Integer, ByVal ErrorMessage As String)
            MyBase.New(ErrorCode, ErrorMessage)
            Me.SuccessfulFlag = SuccessfulFlag
        End Sub

        Public Sub New(ByVal SuccessfulFlag As Boolean, ByVal ErrorInfo As ErrorInformation)
            Me.New(SuccessfulFlag, ErrorInfo.ErrorCode, ErrorInfo.ErrorMessage)
        End Sub
    End Class

    Partial Public Class CancelationError
        Public Sub New()
        End Sub

        Public Sub New(ByVal ItemId As String, ByVal ReservationNumber As String, ByVal ErrorCode As Integer, ByVal ErrorMessage As String)
            MyBase.New(ErrorCode, ErrorMessage)
            Me.ItemId = ItemId
            Me.ReservationNumber = ReservationNumber
        End Sub

        Public Sub New(ByVal ItemId As String, ByVal ReservationNumber As String, ByVal ErrorInfo As ErrorInformation)
            Me.New(ItemId, ReservationNumber, ErrorInfo.ErrorCode, ErrorInfo.ErrorMessage)
        End Sub
    End Class

    Partial Public Class PermissionError
        Public Sub New()
        End Sub

        Public Sub New(ByVal PermissionSerialNumber As String, ByVal ErrorCode As Integer, ByVal ErrorMessage As String)
            MyBase.New(ErrorCode, ErrorMessage)
            Me.PermissionSerialNumber = PermissionSerialNumber
        End Sub

        Public Sub New(ByVal PermissionSerialNumber As String, ByVal ErrorInfo As ErrorInformation)
            Me.New(PermissionSerialNumber, ErrorInfo.ErrorCode, ErrorInfo.ErrorMessage)
        End Sub
    End Class

    Partial Public Class IdentificationError
        Public Sub New()
        End Sub

        Public Sub New(ByVal Identification As Identification, ByVal ErrorCode As Integer, ByVal ErrorMessage As String)
            MyBase.New(ErrorCode, ErrorMessage)
            Me.Identification = Identification
        End Sub

        Public Sub New(ByVal Identification As Identification, ByVal ErrorInfo As ErrorInformation)
            Me.New(Identification, ErrorInfo.ErrorCode, ErrorInfo.ErrorMessage)
        End Sub
    End Class

    Partial Public Class ConsumptionItem
        Public Sub New()
        End Sub

        Public Sub New(ByVal TicketItemId As String, ByVal ReservationId As String, ByVal Permission As PermissionStatusEnum)
            Me.TicketItemId = TicketItemId
            Me.ReservationId = ReservationId
            Me.Permission = Permission
        End Sub
    End Class

    Partial Public Class Seller
        Public Sub New()
        End Sub

        Public Sub New(ByVal TicketSellerID As String, ByVal TicketSellerName As String, ByVal PointOfSaleName As String)
            Me.TicketSellerID = TicketSellerID
            Me.TicketSellerName = TicketSellerName
            Me.PointOfSaleName = PointOfSaleName
        End Sub
    End Class

    Partial Public Class Version
        Public Sub New()
        End Sub

        Public Sub New(ByVal ContractorSystemVersion As String, ByVal DTAContractorInterfaceVersion As String)
            Me.ContractorSystemVersion = ContractorSystemVersion
            Me.DTAContractorInterfaceVersion = DTAContractorInterfaceVersion
        End Sub
    End Class

    Partial Public Class AccessLocationItem
        Public Sub New()
        End Sub

        Public Sub New(ByVal AccessLocationId As String, ByVal SystemOnlineFlag As Boolean)
            Me.AccessLoccationId = AccessLocationId
            Me.SystemOnlineFlag = SystemOnlineFlag
        End Sub
    End Class

    Partial Public Class Value
        Public Sub New()
        End Sub

        Public Sub New(ByVal Amount As Decimal, ByVal Unit As ValueUnitEnum)
            Me.Amount = Amount
            Me.Unit = Unit
        End Sub
    End Class

    Partial Public Class ValueInfo
        Public Sub New()
        End Sub

        Public Sub New(ByVal DefinedValue As Value, ByVal ConsumedValue As Value, ByVal RemainingValue As Value)
            Me.DefinedValue = DefinedValue
            Me.ConsumedValue = ConsumedValue
            Me.RemainingValue = RemainingValue
        End Sub
    End Class

    Partial Public Class SalesHistoryEntry
        Public Sub New()
        End Sub

        Public Sub New(ByVal Id As String, ByVal Usage As UsageEnum, ByVal UsageTime As Date)
            Me.Id = Id
            Me.Usage = Usage
            Me.UsageTime = UsageTime
        End Sub
    End Class

    Partial Public Class Money
        Public Sub New()
        End Sub

        Public Sub New(ByVal Amount As Decimal, ByVal CurrencyCode As CurrencyCodeEnum)
            Me.Amount = Amount
            Me.CurrencyCode = CurrencyCode
        End Sub
    End Class

    Partial Public Class DataCarrierDescriptor
        Public Sub New()
        End Sub

        Public Sub New(ByVal ChipId As String, ByVal SerialNumber As String, ByVal LuhnNumber As Short)
            Me.ChipId = ChipId
            Me.SerialNumber = SerialNumber
            Me.LuhnNumber = LuhnNumber
        End Sub
    End Class

    Partial Public Class BarcodeIdentification
        Public Sub New()
        End Sub

        Public Sub New(ByVal Identificator As String, ByVal Symbology As BarcodeSymbologyEnum)
            Me.Identificator = Identificator
            Me.Symbology = Symbology
        End Sub
    End Class

    Partial Public Class TicketIdentifier
        Public Sub New()
        End Sub

        Public Sub New(ByVal TicketItemID As String, ByVal ReservationNumber As String)
            Me.TicketItemID = TicketItemID
            Me.ReservationNumber = ReservationNumber
        End Sub
    End Class

    Partial Public Class ConsumptionIdentifier
        Public Sub New()
        End Sub

        Public Sub New(ByVal TicketItemId As String, ByVal ReservationId As String, ByVal PermissionSerialNumber As String)
            Me.TicketItemId = TicketItemId
            Me.ReservationId = ReservationId
            Me.PermissionSerialNumber = PermissionSerialNumber
        End Sub
    End Class

    Partial Public Class DateAttributeValue
        Public Sub New()
        End Sub

        Public Sub New(ByVal Value As Date)
            Me.Value = Value
        End Sub
    End Class

    Partial Public Class DateTimeAttributeValue
        Public Sub New()
        End Sub

        Public Sub New(ByVal Value As Date)
            Me.Value = Value
        End Sub
    End Class

    Partial Public Class LongAttributeValue
        Public Sub New()
        End Sub

        Public Sub New(ByVal Value As Long)
            Me.Value = Value
        End Sub
    End Class

    Partial Public Class UnsignedLongAttributeValue
        Public Sub New()
        End Sub

        Public Sub New(ByVal Value As ULong)
            Me.Value = Value
        End Sub
    End Class

End Namespace
