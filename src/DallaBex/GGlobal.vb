' Holds shared state for the program: an init flag, a GDallaBex instance, the message object, and
' the helper instances that entity classes such as GLimit delegate to. Only MRefCriteria, MLimit
' and MLimitCriteria are created at load; the others stay Nothing until assigned elsewhere.
Option Strict Off
Option Explicit On

Imports GBasic.GDeclaration

Module GGlobal

    Public InitOk As Boolean
    Public GGCI As GDallaBex

    Public MMessage As GBasic.GMMessage

    Public MClient As GMClient
    Public MSaleClient As GMSaleClient
    Public MPaymentClient As GMPaymentClient

    Public MOrder As GMOrder
    Public MPaymentOrder As GMPaymentOrder
    Public MSOOrder As GMSOOrder
    Public MSMIOrder As GMSMIOrder

    Public MFamily As GMFamily

    Public MRefCriteria As New GMRefCriteria
    Public MLimit As New GMLimit
    Public MLimitCriteria As New GMLimitCriteria

    ''' <summary>
    ''' Fills an empty value with "*" and leaves any other value unchanged, so callers can treat ""
    ''' as matching everything.
    ''' </summary>
    Public Sub SetListCode(ByRef s As GBasic.GBString)
        If s.Value = "" Then _
            s.Value = _
                "*"
    End Sub

End Module
