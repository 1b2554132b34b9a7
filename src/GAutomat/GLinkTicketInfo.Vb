Public Class GLinkTicketInfo
    Friend _Ticket As GData.GTicket
    Friend _Usage As Short
    Friend _LinkQuantity As Short
    Friend _bNoPrice As Boolean
    Friend _UnitPrice As Decimal
    Friend _LinkOptional As Boolean
    Friend _bCustomerPay As Boolean
    Friend _bPrintApart As Boolean
    Friend _FreeLink As Boolean
    Friend _Caution As GData.GTicket
    Friend _CautionPrice As Decimal
    Friend _CautionTaxRate As Double
    Friend _bCautionCustomerPay As Boolean
    Friend _CodeMIPhoto As String
    Friend _PhotoMandatory As Boolean
    Friend _SSupport As GData.GPrintSupport
    Friend _OrderItem As GACDTA.GOrderItem
    Friend _Deposit As Boolean

    Friend ReadOnly Property Deposit() As Boolean
        Get
            Return _Deposit
        End Get
    End Property

    Friend ReadOnly Property Id() As String
        Get
            Return "<" + _Ticket.Code.Value + _Usage.ToString() + " '" + _Ticket.Label.Value + "'>"
        End Get
    End Property

    Public Function FindILabel(ByVal lang As GDeclaration.ELanguageAutomat) As String
        Return MTicket.FindILabel(lang, _Ticket)
    End Function

    Public ReadOnly Property bPrintApart() As Boolean
        Get
            Return _bPrintApart
        End Get
    End Property

    Public ReadOnly Property PaperSource() As GDeclaration.EAutPaperSource
        Get
            If _SSupport IsNot Nothing Then
                Return _SSupport.PrinterSource.Value
            End If
            Return GDeclaration.EAutPaperSource.EPSNone
        End Get
    End Property

    Public ReadOnly Property bWithCaution() As Boolean
        Get
            Return _Caution IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property bCustomerPay() As Boolean
        Get
            Return _bCustomerPay
        End Get
    End Property

    Public ReadOnly Property bCautionCustomerPay() As Boolean
        Get
            Return _bCautionCustomerPay
        End Get
    End Property

    Public ReadOnly Property CautionPrice() As Decimal
        Get
            Return _CautionPrice
        End Get
    End Property

    Public ReadOnly Property Code() As String
        Get
            Return _Ticket.Code.Value
        End Get
    End Property

    Public ReadOnly Property Label() As String
        Get
            Return _Ticket.Label.Value
        End Get
    End Property

    Public ReadOnly Property LinkOptional() As Boolean
        Get
            Return _LinkOptional
        End Get
    End Property

    Public ReadOnly Property LinkQuantity() As Short
        Get
            Return _LinkQuantity
        End Get
    End Property

    Public ReadOnly Property MinUnit() As Short
        Get
            Return _Ticket.MinUnit
        End Get
    End Property

    Public ReadOnly Property UnitPrice() As Decimal
        Get
            Return _UnitPrice
        End Get
    End Property

    Public ReadOnly Property Usage() As Short
        Get
            Return _Usage
        End Get
    End Property

End Class
