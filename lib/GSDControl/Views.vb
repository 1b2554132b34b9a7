Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

<Serializable()> Public Class ValidationView
    Public Value As Boolean
    Public ErrorCode As String = ""
    Public ErrorMessage As String = ""

    Public Sub New()
    End Sub

    Public Sub New(ByVal Value As Boolean, Optional ByVal ErrorMessage As String = "")
        Me.Value = Value
        Me.ErrorMessage = ErrorMessage
    End Sub
End Class

Public Enum DataCarrierStatusEnum
    Unknown = 0
    NotBlocked = 1
    Blocked = 2
End Enum

''' <summary>A data carrier id: chip type and serial, written "chip-serial" (e.g. "12-34567").</summary>
<Serializable()> Public Class DataCarrierIdView
    Public ChipType As GDevice.GDeclaration.EChipType
    Public SerialNumber As String = ""

    Public Sub New(ByVal Descriptor As GKDLibCS.RFDataCarrierDescriptor)
        ChipType = CType(Descriptor.ChipId, GDevice.GDeclaration.EChipType)
        SerialNumber = Descriptor.SerialNumber.ToString()
    End Sub

    Public Sub New(ByVal ChipType As GDevice.GDeclaration.EChipType, ByVal SerialNumber As String)
        Me.ChipType = ChipType
        Me.SerialNumber = SerialNumber
    End Sub

    ''' <summary>From "chip-serial" or "chip-serial-check"; the check digit is dropped.</summary>
    Public Sub New(ByVal DataCarrierId As String)
        Dim parts() As String = If(DataCarrierId, "").Split("-"c)
        If parts.Length >= 2 Then
            ChipType = CType(CInt(parts(0)), GDevice.GDeclaration.EChipType)
            SerialNumber = parts(1)
        End If
    End Sub

    ''' <summary>The Luhn check digit of chip type and serial number.</summary>
    Public ReadOnly Property LuhnNumber() As Integer
        Get
            Return GBasic.GGBasic.LuhnCheck(CInt(ChipType).ToString(), SerialNumber)
        End Get
    End Property

    Public Function ToHandshakeUTID() As String
        Return MakeUTID(CInt(ChipType), SerialNumber)
    End Function

    Public Overrides Function ToString() As String
        Return CInt(ChipType).ToString() & "-" & SerialNumber
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim other As DataCarrierIdView = TryCast(obj, DataCarrierIdView)
        Return other IsNot Nothing AndAlso other.ToString() = ToString()
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return ToString().GetHashCode()
    End Function
End Class

''' <summary>A data carrier known by its serial number alone, as the coder's read-only mode sends it.</summary>
Public Class GenericIdentification
    Public Identificator As String
    Public Type As String = "Keycard"

    Public Sub New(ByVal SerialNumber As String)
        Identificator = SerialNumber
    End Sub
End Class

<Serializable()> Public Class GPermissionCollection
    Inherits GBasic.GGenericCollection(Of PermissionView)
End Class

''' <summary>The permissions read from a carrier, or why they could not be read.</summary>
<Serializable()> Public Class PermissionResponseView
    Public RequestStatus As ValidationView
    Public Permissions As GPermissionCollection

    ''' <summary>Back from the bytes that a request carries; Nothing when there are none.</summary>
    Public Shared Function Deserialize(ByVal RawData As Byte()) As PermissionResponseView
        If RawData Is Nothing OrElse RawData.Length = 0 Then Return Nothing
        Using stream As New MemoryStream(RawData)
            Return CType(New BinaryFormatter().Deserialize(stream), PermissionResponseView)
        End Using
    End Function
End Class

Public Class EncodeKeycardResponseView
    Public Value As Boolean
    ''' <summary>False when the card was left as it was (e.g. a duplicate request).</summary>
    Public DataCarrierUpdated As Boolean

    Public Sub New(ByVal Value As Boolean)
        Me.New(Value, Value)
    End Sub

    Public Sub New(ByVal Value As Boolean, ByVal DataCarrierUpdated As Boolean)
        Me.Value = Value
        Me.DataCarrierUpdated = DataCarrierUpdated
    End Sub
End Class

Public Enum CreateBarcodePermissionsStatusEnum
    NOT_PERFORMED = 0
    SUCCESS = 1
    FAILED = 2
End Enum

Public Class CreateBarcodePermissionsView
    Public Status As CreateBarcodePermissionsStatusEnum
    Public Field As GDevice.GRField
    Public BarcodeData As String = ""

    Public Sub New(ByVal Status As CreateBarcodePermissionsStatusEnum, Optional ByVal Field As GDevice.GRField = Nothing, Optional ByVal BarcodeData As String = "")
        Me.Status = Status
        Me.Field = Field
        Me.BarcodeData = BarcodeData
    End Sub
End Class

Public Class GProductFilter
    Public Ticket As GData.GTicket
    Public TicketUsage As Short
    Public PriceGroup As GData.GPriceGroup
    Public ContractCustomer As GData.GContractCustomer
End Class

Public Class GProductView
    Public IsDepotAllowed As Boolean
    Public DurationType As GDeclaration.ELawControl
    Public Duration As Integer
End Class

Public Class GDTAProperty
    Public Key As String
    Public Value As String
    ' The kind of the value and whether it is a permission property (published as a permission
    ' attribute) or one of no category (read by GDTAPublish).
    Public Type As TypeEnum = TypeEnum.EString
    Public Category As CategoryEnum = CategoryEnum.ENone

    Public Enum TypeEnum
        EString = 0
        EInteger = 1
        EDecimal = 2
        EBoolean = 3
    End Enum

    Public Enum CategoryEnum
        ENone = 0
        EPermission = 1
    End Enum

    Public Sub New(ByVal Key As String, ByVal Value As String)
        Me.Key = Key
        Me.Value = Value
    End Sub
End Class

Public Class GCollectionDTAProperty
    Inherits GBasic.GGenericCollection(Of GDTAProperty)
End Class

Public Class LocationView
    Public Id As String = ""
    Public Name As String = ""
    ''' <summary>"Gate" for a gate; anything else is an area.</summary>
    Public Type As String = ""
    Public Description As String = ""
End Class

Public Class GCollectionLocationView
    Inherits GBasic.GGenericCollection(Of LocationView)
End Class

Public Interface IRide
    Enum RideForInvoicingModeEnum
        Entry = 0
        DayEntry = 1
    End Enum
End Interface

''' <summary>Which rides to read: a card, optionally one permission, price group and product.</summary>
Public Class GRideFilter
    Public CardSerialNumber As String = ""
    Public PermissionId As String = ""
    Public PriceGroupCode As String = ""
    Public PriceGroupCompanyCode As String = ""
    Public TicketCode As String = ""
    Public TicketCompanyCode As String = ""
    Public Usage As Short
    Public Voucher As String = ""
End Class

Public Class GCollectionGRideFilter
    Inherits GBasic.GGenericCollection(Of GRideFilter)
End Class

Public Class GRideView
    Public CardSerialNumber As String = ""
    Public CompanyCode As String = ""
    Public PermissionId As String = ""
    Public PriceGroupCode As String = ""
    Public PriceGroupCompanyCode As String = ""
    Public TicketCode As String = ""
    Public TicketCompanyCode As String = ""
    Public Usage As Short
    Public Voucher As String = ""
    Public RideDate As Date
    Public Location As String = ""
    Public Operation As String = ""
    Public DebitCredit As String = ""
    Public Remaining As String = ""
    Public ErrorStatus As String = ""
End Class

Public Class GCollectionGRideView
    Inherits GBasic.GGenericCollection(Of GRideView)
End Class

<Flags()> Public Enum CounterTypeEnum
    VENUE = &H1
    LAYOUT = &H2
    AREA = &H4
    GATE = &H8
    CHECKPOINT = &H10
    CASH = &H20
End Enum

Public Class CounterView
    Public Id As String = ""
    Public Name As String = ""
    Public Type As CounterTypeEnum
    Public Entries As Integer
    Public Exits As Integer
    Public IsCurrentlyLocked As Boolean
    Public LowerLimit As Integer
    Public UpperLimit As Integer
    Public LocationId As String = ""
    Public LocationName As String = ""
End Class

''' <summary>A partner reservation: the client (cash desk) that made it.</summary>
Public Class DTAReservationIdView
    Public ClientId As String = ""
    Public TicketItemId As String = ""
End Class

Public Class G7PermissionIdView
    Public CashDeskCode As String = ""
    Public SerialNumber As Integer
    ''' <summary>The company (domain) that issued the permission.</summary>
    Public CompanyCode As String = ""
End Class

''' <summary>What a later payment of a used stored-value permission costs.</summary>
Public Class PaylaterView
    Public TicketCodeUsage As GBasic.GTicketCodeUsage
    Public PermissionNumberOfUnits As Integer
    Public Amount As Double
End Class
