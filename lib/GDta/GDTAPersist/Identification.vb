Namespace GDTAPersist

    Public Enum BarcodeSymbologyEnum
        EAN_13 = 0
        CODE_128 = 1
        CODE_39 = 2
    End Enum

    ''' <summary>
    ''' What a ticket is loaded on: a data carrier or a barcode (columns of table TicketItem).
    ''' </summary>
    Public MustInherit Class AbstractIdentification
    End Class

    Public Class DataCarrierDescriptor
        Inherits AbstractIdentification

        Public ChipId As String = ""
        Public SerialNumber As String = ""
        Public LuhnNumber As Integer

        Public Sub New(ByVal ChipId As String, ByVal SerialNumber As String, ByVal LuhnNumber As Integer)
            Me.ChipId = ChipId
            Me.SerialNumber = SerialNumber
            Me.LuhnNumber = LuhnNumber
        End Sub
    End Class

    Public Class BarcodeIdentification
        Inherits AbstractIdentification

        Public Identificator As String = ""
        Public Symbology As BarcodeSymbologyEnum

        Public Sub New(ByVal Identificator As String, ByVal Symbology As BarcodeSymbologyEnum)
            Me.Identificator = Identificator
            Me.Symbology = Symbology
        End Sub
    End Class

End Namespace
