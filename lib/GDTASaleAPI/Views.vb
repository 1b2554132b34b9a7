''' <summary>How a barcode is printed; a key card is read in a batch.</summary>
Public Enum SymbologyEnum
    Batch = 0
    Code128 = 1
    Code39 = 2
End Enum

''' <summary>A data carrier: chip type (GDevice.GDeclaration.EChipType), serial and check digit.</summary>
Public Class DataCarrierIdView
    Public ReadOnly ChipType As Integer
    Public ReadOnly SerialNumber As String
    Public ReadOnly LuhnNumber As String
    Public ReadOnly Symbology As SymbologyEnum

    Public Sub New(ByVal ChipType As Integer, ByVal SerialNumber As String, ByVal LuhnNumber As String, ByVal Symbology As SymbologyEnum)
        Me.ChipType = ChipType
        Me.SerialNumber = SerialNumber
        Me.LuhnNumber = LuhnNumber
        Me.Symbology = Symbology
    End Sub

    Friend ReadOnly Property Coding() As EACHS2Coding
        Get
            Return MakeCoding(ChipType)
        End Get
    End Property

    Friend ReadOnly Property UTID() As String
        Get
            Return MakeUTID(ChipType, SerialNumber)
        End Get
    End Property

    ''' <summary>"chip-serial-check", e.g. "12-0050000123-4".</summary>
    Public Overrides Function ToString() As String
        Return CStr(ChipType) & "-" & SerialNumber & "-" & LuhnNumber
    End Function
End Class

''' <summary>The outcome of a call: Value, and on failure the error code (a Winsock code when the
''' server was not reached, else the HS2 answer status) and text; the XML sent and received.</summary>
Public Class ValidationView
    Public Value As Boolean
    Public ErrorCode As Integer
    Public ErrorMessage As String = ""
    Public TraceSend As String = ""
    Public TraceReceive As String = ""
    ''' <summary>The access-control reservation number of a booking (the G7 permission serial).</summary>
    Public ValidationId As String = ""
End Class

Public Class StringPropertyView
    Public Key As String
    Public Value As String

    Public Sub New(ByVal Key As String, ByVal Value As String)
        Me.Key = Key
        Me.Value = Value
    End Sub
End Class

Public Class GCollectionStringPropertyView
    Inherits GBasic.GGenericCollection(Of StringPropertyView)
End Class

''' <summary>The G7 side of a permission: company, cash desk, serial (control number) and UPId.</summary>
Public Class G7PermissionIdView
    Public CompanyCode As String = ""
    Public CashDeskCode As String = ""
    Public SerialNumber As Integer
    Public Upid As String = ""
End Class

''' <summary>One booked item: the carrier, the published product properties ("HS2-..." keys),
''' the order attributes, the validity start and the G7 permission id.</summary>
Public Class OrderItemView
    Public DatacarrierId As DataCarrierIdView
    Public ValidityStartDate As Date
    Public DepositTicket As Boolean
    Public G7B2BCustomerId As String = ""
    Public G7PermissionId As New G7PermissionIdView
    Public Photo As Byte()
    Public Attributes As New GCollectionStringPropertyView
    Public DTAProperties As New GCollectionStringPropertyView
End Class

Public Class TransactionView
    Public TransactionId As Integer
    Public TransactionDate As Date
End Class

''' <summary>A permission as the HS2 server holds it; quantities purchased and remaining (time in
''' seconds) and its passages.</summary>
Public Class PermissionView
    Public UPId As String = ""
    Public IsBlocked As Boolean
    Public PermissionUsed As Boolean
    Public ValidFrom As Date
    Public ValidTo As Date
    Public PurchasedDays As Integer
    Public RemainingDays As Integer
    Public PurchasedPoints As Integer
    Public RemainingPoints As Integer
    Public PurchasedTime As Integer
    Public RemainingTime As Integer
    Public colTransactions As New List(Of TransactionView)
End Class

Public Class LocationStatusView
    Public Name As String = ""
    ''' <summary>True when the location's access-control system is online.</summary>
    Public Status As Boolean
End Class
