''' <summary>
''' The private card read at the desk, with the management model of its type.
''' </summary>
Public Class GMPrivateCard

    Public Card As GBCard.GCardCard
    Public ManagementModel As GBCard.GCardManagementModel

    ''' <summary>
    ''' Forgets the card of the previous customer.
    ''' </summary>
    Public Function Init(ByVal WithMessage As Boolean) As Boolean
        Card = Nothing
        ManagementModel = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Reads the card presented to the card system (the magnetic Track, or the key card on the
    ''' reader) and loads it with its management model. No card can be read here: the desk has
    ''' no card reader, so it reports the card as unread.
    ''' </summary>
    Public Function ShowMonetiqueCard(ByVal CardSystem As GGCardSystem.GCardSystem, ByVal SaleDate As Date, ByVal CashDeskCode As GBString, ByVal CashDeskModelCode As GBString, ByVal Client As Object, ByVal Label As String, ByRef Amount As Double, ByVal Payment As Boolean, ByVal Sale As Boolean, ByVal WithMessage As Boolean, ByVal CustomerCode As String, ByVal Track As String, ByVal Test As Boolean, ByVal PaperSource As GDevice.GDeclaration.EPaperSource) As Boolean
        Card = Nothing
        ManagementModel = Nothing
        GB.Error.InitWithString("No card read", GBasic.GDeclaration.EErrorLevel.ELError, "GMPrivateCard", "ShowMonetiqueCard", CashDeskCode.Value)
        Return False
    End Function

    ''' <summary>
    ''' The track that records Card for the card system; without a card coder the track is left
    ''' as it is.
    ''' </summary>
    Public Function CodeInfoCard(ByVal CardSystem As GGCardSystem.GCardSystem, ByVal Card As GBCard.GCardCard, ByRef Track As String) As Boolean
        GB.Error.InitWithString("No card coder", GBasic.GDeclaration.EErrorLevel.ELError, "GMPrivateCard", "CodeInfoCard", Card.CardNumber)
        Return False
    End Function

    ''' <summary>
    ''' Writes the key card CardNumber; without a card coder it reports the card as unwritten.
    ''' </summary>
    Public Function WriteCard(ByVal CardNumber As String, ByVal PaperSource As GDevice.GDeclaration.EPaperSource) As Boolean
        GB.Error.InitWithString("No card coder", GBasic.GDeclaration.EErrorLevel.ELError, "GMPrivateCard", "WriteCard", CardNumber)
        Return False
    End Function

End Class
