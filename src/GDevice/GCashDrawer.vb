' Holds the cash-drawer settings in one shared instance: LoadCashDrawer builds it from the
' [CashDrawer] config section, SaveCashDrawer turns it back into INI-style text, and
' OpenCashDrawer sends a drawer pulse through the named printer. LoadCashDrawer must run before
' SaveCashDrawer, which reads the shared instance without a null check.
Imports System.Text
Imports TorvoZo.Oss.Devices

Public Class GCashDrawer

#Region "Property"
    Private Shared _cashDrawer As GCashDrawer
    Public UseCashDrawer As Boolean
    Public PrinterName As String
    Public PulseLength As Short
#End Region

#Region "CashDrawer"
    Public Shared Property CashDrawer() As GCashDrawer
        Get
            Return _cashDrawer
        End Get
        Set(ByVal value As GCashDrawer)
            _cashDrawer = value
        End Set
    End Property
#End Region

#Region "Init"
    Friend Shared Sub LoadCashDrawer()
        _cashDrawer = New GCashDrawer
        'Load [CashDrawer]
        GDevI.Config.ReadBoolean("CashDrawer", "UseCashDrawer", False, _cashDrawer.UseCashDrawer)
        GDevI.Config.ReadString("CashDrawer", "PrinterName", "", _cashDrawer.PrinterName)
        ' The default of 100 becomes a pulse byte of 50 in OpenCashDrawer.
        GDevI.Config.ReadInteger("CashDrawer", "PulseLength", CType(100, Short), _cashDrawer.PulseLength)
    End Sub
#End Region

#Region "Save"
    Friend Shared Function SaveCashDrawer() As String
        Dim stringBuilder As New StringBuilder

        stringBuilder.AppendLine("[CashDrawer]")
        stringBuilder.AppendLine("UseCashDrawer=" & CType(IIf(_cashDrawer.UseCashDrawer, "1", "0"), String))
        stringBuilder.AppendLine("PrinterName=" & _cashDrawer.PrinterName)
        stringBuilder.AppendLine("PulseLength=" & CType(_cashDrawer.PulseLength, Integer))

        Return stringBuilder.ToString
    End Function
#End Region

#Region "Open"
    ''' <summary>
    ''' A disabled drawer returns True without sending anything, so callers see it as a success.
    ''' Otherwise the result of the raw send is returned.
    ''' </summary>
    Public Function OpenCashDrawer() As Boolean
        'We check if cash drawer is enable
        If Not Me.UseCashDrawer Then Return True

        'Call RawPrinterHelper
        Dim command As String
        Dim pulseValue As Integer

        ' Halves the length and caps it at 255 so it fits in one byte: 100 gives 50, and 600 gives
        ' 300, which is capped to 255.
        pulseValue = Me.PulseLength \ 2
        If pulseValue > 255 Then pulseValue = 255

        ' This is the ESC/POS drawer-kick command ESC p m t1 t2, with m = 0, the on-time byte t1 =
        ' pulseValue and the off-time t2 = 0.
        command = Chr(27) & "p" & ControlChars.NullChar & Chr(pulseValue) & ControlChars.NullChar

        Return RawPrinterHelper.SendStringToPrinter(Me.PrinterName, command)
    End Function
#End Region

End Class
