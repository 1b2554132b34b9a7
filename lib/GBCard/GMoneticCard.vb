''' <summary>
''' A card read at the desk: the company that issued it, its number, its type and the end of its
''' validity.
''' </summary>
Public MustInherit Class GMoneticCard

    Public OwnerCompanyCode As String = ""
    Public CardNumber As String = ""
    Public CardType As GData.GDeclaration.ECardType
    Public EndValidity As Date

    ''' <summary>
    ''' Records on the card a sale of Usage units of a ticket of usage TicketUsage, for Amount,
    ''' valid from StartValidityDate.
    ''' </summary>
    Public MustOverride Sub Update(ByVal TicketUsage As Short, ByVal Usage As Short, ByVal Amount As Double, ByVal StartValidityDate As Date)

End Class

''' <summary>
''' A card of a card component (the type of card that a management model rules).
''' </summary>
Public MustInherit Class GCardCard
    Inherits GMoneticCard
End Class

''' <summary>
''' The rules that a company sets for one type of card.
''' </summary>
Public MustInherit Class GCardManagementModel

    Public CompanyCode As New GBString
    Public Code As New GBString
    Public Label As New GBString

End Class
