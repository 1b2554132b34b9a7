''' <summary>
''' What a card allows to sell: the quantities, and the contract customers, price groups, tickets
''' and ticket usages (first one first).
''' </summary>
Public Class GSaleParameterCard

    Public MinQuantity As Short
    Public MaxQuantity As Short
    Public ContractCustomerCodes As New GCollectionString
    Public PriceGroupCodes As New GCollectionString
    Public TicketCodes As New GCollectionString
    Public TicketUsages As New GCollectionString

End Class

''' <summary>
''' A product of a transaction and what it credits on a card.
''' </summary>
Public Class GSoldProduct

    Public Type As GDeclaration.ESoldProductType
    Public TicketCompanyCode As New GBString
    Public TicketCode As New GBString
    Public TicketMinUnit As Short
    Public TicketUsage As Short
    Public PriceGroupCompanyCode As New GBString
    Public PriceGroupCode As New GBString
    Public Quantity As Integer
    Public Amount As New GBDouble
    Public ValidityStartDate As New GBDate
    Public Credit As Integer

End Class

Public Class GCollectionSoldProduct
    Inherits GGenericCollection(Of GSoldProduct)
End Class

''' <summary>
''' The products of a transaction whose credit on a card is asked for.
''' </summary>
Public Class GCreditParameter

    Public SoldProducts As GCollectionSoldProduct

End Class
