''' <summary>
''' A more-info of a sold ticket: code, value, the ticket it belongs to (NumOrder, from 1) and
''' whether it is kept (Store).
''' </summary>
Public Class GSSaleMoreInfo
    Public CompanyCode As New GBString
    Public Code As New GBString
    Public NumOrder As Integer
    Public Info As New GBString
    Public Quantity As Integer
    Public Store As New GBBoolean
End Class

''' <summary>
''' A more-info of a payment (receipt lines, card issuer, ...).
''' </summary>
Public Class GSPaymentMoreInfo
    Public SCashState_InternalRef As New GBString
    Public SOperation_InternalRef As Double
    Public InternalRef As Double
    Public CompanyCode As New GBString
    Public Code As New GBString
    Public Info As New GBString
End Class

''' <summary>
''' How the tickets of a sale were printed: printers, support, paper source, count.
''' </summary>
Public Class GSSaleSupport
    Public NumOrder As Integer
    Public Quantity As Integer
    Public LocalPrinterCode As Integer
    Public DistantPrinterCode As Integer
    Public PrinterTypeCode As Integer
    Public SupportCode As New GBString
    Public PaperSource As Integer
    Public Duplicate As New GBBoolean
    Public RealQuantityUsed As Integer
End Class

''' <summary>
''' An error recorded on an operation, and where it came from.
''' </summary>
Public Class GSError

    Public Enum SErrorSource
        ESDTAIntegration = 1
    End Enum

    Public ErrorInternalRef As Integer
    Public ErrorCode As Integer
    Public ErrorDate As New GBDate
    Public Label As New GBString
    Public PrinterCode As Integer
    Public Source As SErrorSource
End Class
