''' <summary>
''' The loyalty card of a client (his miles badge), with the management model of its type.
''' </summary>
Public Class GMLoyaltyCard

    Public Card As GBCard.GCardCard
    Public ManagementModel As GBCard.GCardManagementModel

    ''' <summary>
    ''' Takes the miles badge of the client as the loyalty card: False when it is not a valid miles
    ''' card; NumBadge receives its number.
    ''' </summary>
    Public Function ShowLoyaltyCard(ByVal Badge As DallaBex.GBadgeHisto, ByRef NumBadge As GBString) As Boolean
        If Badge.CardType <> GData.GDeclaration.ECardType.ELOYALTY_MILES OrElse Not Badge.Valid.Value Then Return False
        NumBadge.Value = Badge.NumBadge.Value
        Return True
    End Function

End Class
