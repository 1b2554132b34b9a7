''' <summary>
''' HS2 codes and the helpers that turn a data carrier id ("chip-serial[-check]") into the HS2
''' coding and UTID.
''' </summary>
Public Module GGlobal

    ''' <summary>The chip id that the suite gives to printed barcodes (GDevice EChipType.BARCODE):
    ''' a barcode's data carrier id is "12-serial" (012 GMEncodeCancel, 028 LuhnCheck("12", ...)).</summary>
    Public Const BarcodeChipId As Integer = 12

    Public Enum EACHS2Coding
        eUndefined = 0
        eBarcode = 1
        eRFChip = 2
    End Enum

    Public Enum EACHS2TransmitType
        eTransmitBySocket = 0
    End Enum

    <Flags()> Public Enum EACHS2InquiryOption
        eNone = 0
        eWithABCounter = &H1
        eWithUserCounter = &H2
        eTODWithDeltas = &H4
        eSkipGoodTransactions_ = &H8
        eSkipAccessPass_ = &H10
        eSkipNotFoundTransaction = &H20
        eWithErroneousTxPresence = &H40
        EIO_ERRONEOUS_TRANSACTIONS = eWithErroneousTxPresence
        EIO_NOT_INVOICED = &H80
        EIO_INQUIRY_PERMISSIONS = &H100
        EIO_TEST_PERMISSIONS = &H200
        EIO_INQUIRY_TRANSACTIONS = &H400
        EIO_COUNTERS = &H800
        EIO_INQUIRY_COUNTERS_DETAILS = &H1000
    End Enum

    Public Enum EACHS2InquiryType
        eInquiryPermission = 1
        eInquiryTransaction = 2
    End Enum

    ''' <summary>Which permissions a permission inquiry returns.</summary>
    Public Enum EACHS2InquiryPermissionStatus
        eAll = 0
        eValid = 1
        eBlocked = 2
        eCancelled = 3
    End Enum

    Public Enum EACHS2BlockingReason
        UNDEFINED = 0
        LOST = 1
        STOLEN = 2
    End Enum

    Public Enum EACHS2Action
        INCREASE_PERMISSION = 1
        DECREASE_PERMISSION = 2
    End Enum

    Public Enum EACHS2CounterType
        Route = 1
        Cash = 2
    End Enum

    Public Function MakeCoding(ByVal ChipType As Integer) As EACHS2Coding
        If ChipType = BarcodeChipId Then Return EACHS2Coding.eBarcode
        Return EACHS2Coding.eRFChip
    End Function

    Public Function MakeCoding(ByVal DataCarrierId As String) As EACHS2Coding
        Dim chip As Integer
        Dim serial As String = Nothing
        If Not SplitDataCarrierId(DataCarrierId, chip, serial) Then Return EACHS2Coding.eUndefined
        Return MakeCoding(chip)
    End Function

    Public Function MakeCodingBarCode() As EACHS2Coding
        Return EACHS2Coding.eBarcode
    End Function

    ''' <summary>The UTID of a chip is "chip-serial", e.g. chip 12, serial 34567 give "12-34567".</summary>
    Public Function MakeUTID(ByVal ChipType As Integer, ByVal SerialNumber As String) As String
        Return CStr(ChipType) & "-" & SerialNumber
    End Function

    ''' <summary>Drops the check digit of "chip-serial-check"; "" when the id has no chip part.</summary>
    Public Function MakeUTID(ByVal DataCarrierId As String) As String
        Dim chip As Integer
        Dim serial As String = Nothing
        If Not SplitDataCarrierId(DataCarrierId, chip, serial) Then Return ""
        Return MakeUTID(chip, serial)
    End Function

    ''' <summary>Barcode serial: cash desk on 3 digits and ticket on 7, e.g. 12 and 345 give "0120000345".</summary>
    Public Function MakeSerialNumberBarCode(ByVal CashDeskID As Integer, ByVal TicketID As Integer) As String
        Return CashDeskID.ToString("000") & TicketID.ToString("0000000")
    End Function

    Public Function MakeUTIDBarCode(ByVal CashDeskID As Integer, ByVal TicketID As Integer) As String
        Return MakeUTID(BarcodeChipId, MakeSerialNumberBarCode(CashDeskID, TicketID))
    End Function

    Private Function SplitDataCarrierId(ByVal Value As String, ByRef Chip As Integer, ByRef Serial As String) As Boolean
        If Value Is Nothing Then Return False
        Dim parts() As String = Value.Split("-"c)
        If parts.Length < 2 OrElse Not Integer.TryParse(parts(0), Chip) OrElse parts(1) = "" Then Return False
        Serial = parts(1)
        Return True
    End Function

    ''' <summary>Asks the server whether it answers at all.</summary>
    Public Function IsAlive(ByVal ServerName As String, ByVal ServerPort As Integer) As GResponseView
        Dim config As New GConfig
        config.HS2ServerName.Value = ServerName
        config.HS2ServerPort = ServerPort
        Dim request As New GRequest(0, 0)
        request.AddIsAlive()
        Return request.Send(config)
    End Function

End Module

Public Class CodingAndUTID
    Public ReadOnly Coding As EACHS2Coding
    Public ReadOnly UTID As String

    Public Sub New(ByVal Coding As EACHS2Coding, ByVal UTID As String)
        Me.Coding = Coding
        Me.UTID = UTID
    End Sub
End Class

''' <summary>Where the HS2 server is and who the sender is.</summary>
Public Class GConfig
    Public HS2ServerName As New GBasic.GBString("")
    Public HS2ServerPort As Integer
    Public HS2IssuerID As Integer
    Public HS2ReceiverID As Integer
    Public HS2TransmitType As EACHS2TransmitType = EACHS2TransmitType.eTransmitBySocket
End Class
