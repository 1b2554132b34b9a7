''' <summary>
''' The cards of the desk: the private card read at the desk (MPrivateCard), the loyalty card of a
''' client (MLoyaltyCard), and the card components that rule each type of card.
''' </summary>
Public Class GGCard

    Public [Error] As GError
    Public ReadOnly MPrivateCard As New GMPrivateCard
    Public ReadOnly MLoyaltyCard As New GMLoyaltyCard

    Private CompanyCode As New GBString
    Private Cashier As GData.GCashier
    Private MDB As GMDB

    Public Function Init() As Boolean
        [Error] = GB.Error
        Return (New GData.GDGlobal).GD.Init()
    End Function

    ''' <summary>
    ''' Opens the card database: the GData database, by the DSN that Ini\GData.ini names under
    ''' [Database] GData.
    ''' </summary>
    Public Function ConnectDB() As Boolean
        Dim Config As New GConfig(GB.ConcatDirectoryFile(GB.GPath, "Ini\GData.ini"))
        Dim DSN As String = ""
        Config.ReadString("Database", "GData", "GData", DSN, False)
        MDB = New GMDB
        Return MDB.Init(DSN)
    End Function

    Public Sub DisconnectDB()
        If MDB Is Nothing Then Return
        MDB.Dispose()
        MDB = Nothing
    End Sub

    ''' <summary>
    ''' Connects the card component of every card type; the one installed with the suite, the
    ''' free-time component, reads GData through GData's own classes, so there is none to connect.
    ''' </summary>
    Public Function ConnectAllCardComponents() As Boolean
        Return True
    End Function

    Public Sub DisconnectAllCardComponents()
    End Sub

    Public Sub InitAfterConnect(ByVal Cashier As GData.GCashier)
        Me.Cashier = Cashier
    End Sub

    ''' <summary>
    ''' The company whose cards are handled from now on.
    ''' </summary>
    Public Sub Allow(ByVal CompanyCode As GBString)
        Me.CompanyCode.Value = CompanyCode.Value
    End Sub

    ''' <summary>
    ''' The component of the card type: the free-time component for EFREETIME, the only one
    ''' installed with the suite; for another type Nothing (and Error).
    ''' </summary>
    Public Function GetCardComponent(ByVal CardType As GData.GDeclaration.ECardType) As GBCard.GCardComponent
        If CardType = GData.GDeclaration.ECardType.EFREETIME Then Return New GFreeTime.GFreeTimeCardComponent
        GB.Error.InitWithString("No card component for the card type " & CInt(CardType), GBasic.GDeclaration.EErrorLevel.ELError, "GGCard", "GetCardComponent", CompanyCode.Value)
        Return Nothing
    End Function

    ''' <summary>
    ''' What the card allows to sell, by the component of its type.
    ''' </summary>
    Public Function GetSaleParameter(ByVal ManagementModel As GBCard.GCardManagementModel, ByVal Card As GBCard.GCardCard, ByRef SaleParameter As GBCard.GSaleParameterCard) As Boolean
        If Card Is Nothing Then Return False
        Dim Component As GBCard.GCardComponent = GetCardComponent(Card.CardType)
        Return Component IsNot Nothing AndAlso Component.GetSaleParameter(ManagementModel, Card, SaleParameter)
    End Function

    ''' <summary>
    ''' What the products of the transaction credit on the card, by the component of its type.
    ''' </summary>
    Public Function GetCreditParameterFromTransaction(ByVal ManagementModel As GBCard.GCardManagementModel, ByVal Card As GBCard.GCardCard, ByRef CreditParameter As GBCard.GCreditParameter) As Boolean
        If Card Is Nothing Then Return False
        Dim Component As GBCard.GCardComponent = GetCardComponent(Card.CardType)
        Return Component IsNot Nothing AndAlso Component.GetCreditParameterFromTransaction(ManagementModel, Card, CreditParameter)
    End Function

    ''' <summary>
    ''' The more-info code under which the card field CardMoreInfo is recorded, as Ini\GCard.ini
    ''' names it in [MoreInfo]; "" when it names none.
    ''' </summary>
    Public Function GetMoreInfoCode(ByVal CardMoreInfo As String, ByRef Code As GBString) As Boolean
        Dim Config As New GConfig(GB.ConcatDirectoryFile(GB.GPath, "Ini\GCard.ini"))
        Dim Value As String = ""
        GetMoreInfoCode = Config.ReadString("MoreInfo", CardMoreInfo, "", Value, False)
        Code.Value = Value
    End Function

End Class
