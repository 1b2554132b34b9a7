''' <summary>
''' Handles card-based sales at an automat through the shared GC card module. Init prepares GC and
''' the private-card module and looks up the magnetic and/or key card systems. CheckMagCard reads a
''' card (an empty track means a key card), fills CardInfo, and loads the contract customer, price
''' group and allowed tickets into GGlobal. It also records the card's quantity totals and chosen
''' card system in fields. UpdateMagCard and WriteKeyCard then use those fields to charge the sale
''' to the card and re-encode or write it, and IsCashTicket uses the ticket list built during the
''' check. The calls must therefore come in that order.
''' </summary>
Friend Class GMagCard
  Private CardSystemMag As GGCardSystem.GCardSystem
  Private CardSystemKC As GGCardSystem.GCardSystem
  ''' <summary>
  ''' Chosen by CheckMagCard from the track (empty means key card) and reused by UpdateMagCard and
  ''' WriteKeyCard, so it refers to the last card checked.
  ''' </summary>
  Private CurrentCardSystem As GGCardSystem.GCardSystem
  ''' <summary>
  ''' True only after every requested part of Init succeeded; CheckMagCard refuses to read cards
  ''' while it is False.
  ''' </summary>
  Private bInitOk As Boolean
  ''' <summary>
  ''' The management model's quantity ceiling for the last checked card; zero means UpdateMagCard
  ''' never decides to swallow the card.
  ''' </summary>
  Private CardMaxQuantity As Integer
  ''' <summary>
  ''' The card's running total of used quantity, captured in CheckMagCard and compared with
  ''' CardMaxQuantity in UpdateMagCard.
  ''' </summary>
  Private CardTotQuantity As Integer
  ''' <summary>
  ''' Set to the printer in CheckMagCard and passed on to the card read and to WriteKeyCard.
  ''' </summary>
  Private PaperSource As GDevice.GDeclaration.EPaperSource
  ''' <summary>
  ''' Ticket code plus minimum unit of each cash ticket for the current contract customer's payment
  ''' group, rebuilt on every CheckMagCard.
  ''' </summary>
  Private collCashTickets As GBasic.GCollectionGBString

  Public Sub New()
    CardSystemMag = New GGCardSystem.GCardSystem
    CardSystemKC = New GGCardSystem.GCardSystem
  End Sub ' New

  ''' <summary>
  ''' Every failure path, including the empty Then branches, falls through to InitError, logs and
  ''' returns the default False, leaving bInitOk False.
  ''' </summary>
  Public Function Init(ByVal bUseMagCard As Boolean, ByVal bUseKeycard As Boolean) As Boolean
    If Not GC.Init Then
    Else
      GC.InitAfterConnect(GGlobal.UI.Cashier)
      GC.Allow(GGlobal.UI.CompanyCode)
      If Not GC.MPrivateCard.Init(False) Then
      Else
        ' A card system that is not requested is not looked up here, and CheckMagCard returns
        ' EMC_INIT_NOT_DONE when the selected system's Code is ECS_NONE.
        If bUseMagCard Then
          If Not CardSystemMag.Find(GGlobal.UI.CompanyCode, GGCardSystem.GDeclaration.ECardSystem.ECS_MAG_CARD) Then
            GoTo InitError
          End If
        End If

        If bUseKeycard Then
          If Not CardSystemKC.Find(GGlobal.UI.CompanyCode, GGCardSystem.GDeclaration.ECardSystem.ECS_KEY_CARD) Then
            GoTo InitError
          End If
          ' Only the key card system needs its reader initialised after the lookup.
          If Not CardSystemKC.InitReader() Then
            GoTo InitError
          End If
        End If

        GGlobal.bUseMonetic = True

        Init = True
        bInitOk = True
        Exit Function
      End If
    End If

InitError:
    GGlobal.LogGError("Error Init GMagCard")
  End Function ' Init

  ''' <summary>
  ''' Returns a status code rather than a Boolean; strError is filled only for EMC_ERROR_TEXT.
  ''' GGlobal.ContractCustomer, MagPriceGroup, ListMagTickets and NumVoucher may be replaced on the
  ''' way, even when a later check fails.
  ''' </summary>
  Public Function CheckMagCard(ByVal lang As GDeclaration.ELanguageAutomat, ByVal strTrack As String, ByVal CardInfo As GCardInfo, ByVal DateVal As Date, ByRef strError As String) As GDeclaration.ECheckMagCard
    Dim dAmount As Double
    Dim bSale, bTest, bKeyCard As Boolean
    Dim CardType As GData.GDeclaration.ECardType
    Dim PriceGroupCode As GBasic.GBString
    Dim MySaleParameter As GBCard.GSaleParameterCard
    Dim CustomerCode As String
    Dim ContractCustomerCode As GBasic.GBString
    Dim TicketCode As String
    Dim strLanguage As String

    PriceGroupCode = New GBasic.GBString
    MySaleParameter = New GBCard.GSaleParameterCard

    strError = ""

    bKeyCard = (strTrack = "")

    If bKeyCard Then
      CurrentCardSystem = CardSystemKC
    Else
      CurrentCardSystem = CardSystemMag
    End If

    If (Not bInitOk) Or (CurrentCardSystem.Code = GGCardSystem.GDeclaration.ECardSystem.ECS_NONE) Then
      CheckMagCard = GDeclaration.ECheckMagCard.EMC_INIT_NOT_DONE
      Exit Function
    End If

    PaperSource = GDevice.GDeclaration.EPaperSource.EPS_PRINTER

    CustomerCode = ""
    If Not GGlobal.ContractCustomer Is Nothing Then
      CustomerCode = GGlobal.ContractCustomer.Code.Value
    End If

    ' The card is read in sale mode only when no sale lines are pending yet.
    bSale = (GGlobal.SaleInfos.Count = 0)

    ' The shared language is switched to the automat's language only for the card dialog and
    ' restored right after it, before any early exit.
    strLanguage = GB.Language
    GB.Language = GGlobal.GetLanguageString(lang)

    bTest = GC.MPrivateCard.ShowMonetiqueCard(CurrentCardSystem, DateVal, GGlobal.UI.CashDesk.Code, GGlobal.UI.CashDeskModel.Code, Nothing, "", dAmount, False, bSale, True, CustomerCode, strTrack, False, PaperSource)

    GB.Language = strLanguage

    ' Card and client details are copied before the read result is tested, so CardInfo still
    ' carries what was read when the result is EMC_ERROR_TEXT.
    With CardInfo
      If GC.MPrivateCard.Card IsNot Nothing Then
        .mvarOwnerCompanyCode = CType(GC.MPrivateCard.Card, GBCard.GCardCard).OwnerCompanyCode
        .mvarCardNumber = CType(GC.MPrivateCard.Card, GBCard.GCardCard).CardNumber
        .mvarCardEndValidity = CType(GC.MPrivateCard.Card, GBCard.GCardCard).EndValidity
      End If
      If GGC.Client Is Nothing Then
        .mvarClientCode = ""
        .mvarClientName = ""
        .mvarClientSurname = ""
      Else
        .mvarClientCode = GGC.Client.Code.Value

        .mvarClientName = GGC.Client.Name.Value
        .mvarClientSurname = GGC.Client.SurName.Value
      End If
    End With

    If Not bTest Then
      strError = GC.Error.message.Message
      CheckMagCard = GDeclaration.ECheckMagCard.EMC_ERROR_TEXT
      Exit Function
    End If

    CardType = CType(GC.MPrivateCard.Card, GBCard.GCardCard).CardType

    ' CardType is stored before the type test, so the caller also sees it on
    ' EMC_INVALID_CARD_TYPE.
    CardInfo.mvarCardType = CardType

    'Check Type of Card
    If (CardType <> GData.GDeclaration.ECardType.ECLUB) And _
        (CardType <> GData.GDeclaration.ECardType.ECMQ) Then
      CheckMagCard = GDeclaration.ECheckMagCard.EMC_INVALID_CARD_TYPE
      Exit Function
    End If

    With CardInfo
      ' Club and CMQ cards expose the same quantity members through different types, so each
      ' branch casts to its own pair and copies the totals used later by UpdateMagCard.
      Select Case CardType
        Case GData.GDeclaration.ECardType.ECLUB
          Dim GCRDRClub As GClub.GType
          Dim GCMCLM As GClub.GManagementModel
          GCRDRClub = CType(GC.MPrivateCard.Card, GClub.GType)
          GCMCLM = CType(GC.MPrivateCard.ManagementModel, GClub.GManagementModel)
          .mvarCardDayQuantity = GCRDRClub.DayQuantity
          .mvarCardTotQuantity = GCRDRClub.TotQuantity
          .mvarBddMaxPerDay = GCMCLM.MaxPerDay
          .mvarBddMaxQuantity = GCMCLM.MaxQuantity

          CardTotQuantity = GCRDRClub.TotQuantity
          CardMaxQuantity = GCMCLM.MaxQuantity

        Case GData.GDeclaration.ECardType.ECMQ
          Dim GCRDRClub As GCMQ.GType
          Dim GCMCLM As GCMQ.GManagementModel
          GCRDRClub = CType(GC.MPrivateCard.Card, GCMQ.GType)
          GCMCLM = CType(GC.MPrivateCard.ManagementModel, GCMQ.GManagementModel)
          .mvarCardDayQuantity = GCRDRClub.DayQuantity
          .mvarCardTotQuantity = GCRDRClub.TotQuantity
          .mvarBddMaxPerDay = GCMCLM.MaxPerDay
          .mvarBddMaxQuantity = GCMCLM.MaxQuantity
          CardTotQuantity = GCRDRClub.TotQuantity
          CardMaxQuantity = GCMCLM.MaxQuantity
      End Select
    End With

    'Valid card, check sale parameters
    MySaleParameter.MaxQuantity = 0

    Call GC.GetSaleParameter(CType(GC.MPrivateCard.ManagementModel, GBCard.GCardManagementModel), CType(GC.MPrivateCard.Card, GBCard.GCardCard), MySaleParameter)

    ' Reset on every check so that cash tickets from a previous card's customer do not carry over.
    collCashTickets = New GBasic.GCollectionGBString()
    ' Only the first contract customer code is used. If the list is empty or the code is blank,
    ' GGlobal.ContractCustomer keeps its previous value.
    If MySaleParameter.ContractCustomerCodes.Count > 0 Then
      'Use First Value
      ContractCustomerCode = New GBasic.GBString(MySaleParameter.ContractCustomerCodes.Item(1))
      If ContractCustomerCode.Value <> "" Then
        GGlobal.ContractCustomer = GData.GDataProxy.GetContractCustomer(GGlobal.UI.CompanyCode, ContractCustomerCode)
        If GGlobal.ContractCustomer Is Nothing Then
          CheckMagCard = GDeclaration.ECheckMagCard.EMC_ERR_CONTRACT_CUSTOMER
          Exit Function
        End If
        ' Customers who do not pay at the cash desk but belong to a payment group get their
        ' group's cash tickets listed for IsCashTicket.
        If (GGlobal.ContractCustomer.CashDeskPayment.Value = False) And (GGlobal.ContractCustomer.PaymentGroup_Code.Value <> "") Then
          ' Load cash Tickets to prevent invoicing
          LoadCashTickets(GGlobal.ContractCustomer)
        End If

        ' For a key card the voucher is the card number alone. Otherwise it joins owner company,
        ' numeric card type and card number with dashes, so owner "C1", type value 2 and card
        ' "555" give "C1-2-555".
        If GGlobal.ContractCustomer.OrderEntry.Value Then
          If bKeyCard Then
            GGlobal.NumVoucher.Value = CardInfo.CardNumber
          Else
            GGlobal.NumVoucher.Value = CardInfo.OwnerCompanyCode & "-" & CInt(CardType) & "-" & CardInfo.CardNumber
          End If
        End If
      End If

    End If

    ' The first sale-parameter price group wins, with the company's own price group as fallback
    ' when none is given or it is blank.
    If MySaleParameter.PriceGroupCodes.Count > 0 Then PriceGroupCode.Value = MySaleParameter.PriceGroupCodes.Item(1)
    If PriceGroupCode.Value = "" Then PriceGroupCode.Value = GGlobal.MyCompany.PriceGroup_Code.Value
    If Not GD.FindPriceGroup(GGlobal.UI.CompanyCode, PriceGroupCode, GGlobal.MagPriceGroup) Then
      CheckMagCard = GDeclaration.ECheckMagCard.EMC_ERR_PRICEGROUP
      Exit Function
    End If

    ' A CMQ card allows exactly one ticket, keyed by its first ticket code followed by its first
    ' usage; other cards allow every ticket of the price group.
    If CardType = GData.GDeclaration.ECardType.ECMQ Then
      If (MySaleParameter.TicketCodes.Count = 0) Or (MySaleParameter.TicketUsages.Count = 0) Then
        CheckMagCard = GDeclaration.ECheckMagCard.EMC_NO_VALID_TICKETS
        Exit Function
      End If
      TicketCode = MySaleParameter.TicketCodes.Item(1) & MySaleParameter.TicketUsages.Item(1)
      GGlobal.ListMagTickets = New GBasic.GCollectionString
      GGlobal.ListMagTickets.Add(TicketCode, TicketCode, Nothing, Nothing)
    Else
      Call GGlobal.MTicket.LoadTickets(GGlobal.MagPriceGroup, GGlobal.ListMagTickets)
      If GGlobal.ListMagTickets.Count = 0 Then
        CheckMagCard = GDeclaration.ECheckMagCard.EMC_NO_VALID_TICKETS
        Exit Function
      End If
    End If

    With CardInfo
      .mvarMinQuantity = MySaleParameter.MinQuantity
      .mvarMaxQuantity = MySaleParameter.MaxQuantity
      If GGlobal.ContractCustomer Is Nothing Then
        .mvarContractCustomerCode = ""
      Else
        .mvarContractCustomerCode = GGlobal.ContractCustomer.Code.Value
      End If
    End With

    CheckMagCard = GDeclaration.ECheckMagCard.EMC_OK
  End Function ' CheckMagCard

  ''' <summary>
  ''' Requires the pending sale in GGlobal.SaleInfos and a prior successful CheckMagCard. It returns
  ''' False without touching the card when the transaction has no usage, and otherwise returns the
  ''' re-encoded track in strTrack.
  ''' </summary>
  Public Function UpdateMagCard(ByRef strTrack As String, ByVal bTicketSold As Boolean, ByRef bSwallowCard As Boolean) As Boolean
    Dim Usage, TicketUsage As Short
    Dim RealPrice, RealAmount As Double
    Dim StartValidityDate As Date
    Dim MySaleInfo As GSaleInfo

    bSwallowCard = False

    ' Update Tickets
    Call GGlobal.MSale.GetInfoTransaction(bTicketSold, True, Usage, RealPrice, RealAmount, 0.0, 0.0)

    ' To avoid the problem of ticket calculation quantity is not allowed (<0)
    If Usage = 0 Then Return False

    ' The card is swallowed once this sale reaches the ceiling; for example, a maximum of 10, a
    ' total of 8 and a usage of 2 give 10 >= 10, so bSwallowCard becomes True.
    If (CardMaxQuantity > 0) And (CardTotQuantity + Usage >= CardMaxQuantity) Then
      bSwallowCard = True
    End If

    ' The ticket usage and validity start are taken from the first sale line only.
    MySaleInfo = GGlobal.SaleInfos.Item(0)
    TicketUsage = MySaleInfo.ITick._Usage

    StartValidityDate = MySaleInfo.MainOpe.SOpe.StartValidityDate.Value

    GC.MPrivateCard.Card.Update(TicketUsage, Usage, 0.0, StartValidityDate)
    ' The updated card is encoded back into strTrack for the card system chosen during the check.
    GC.MPrivateCard.CodeInfoCard(CurrentCardSystem, GC.MPrivateCard.Card, strTrack)

    UpdateMagCard = True
  End Function ' UpdateMagCard

  ''' <summary>
  ''' Works only when the last checked card was a key card; every failure logs and returns False.
  ''' </summary>
  Public Function WriteKeyCard() As Boolean

    If CurrentCardSystem.Code <> GGCardSystem.GDeclaration.ECardSystem.ECS_KEY_CARD Then
      GGlobal.LogError("WriteKeyCard Error: Invalid CardSystem")
      Exit Function
    End If

    If Not GC.MPrivateCard.WriteCard(CType(GC.MPrivateCard.Card, GBCard.GCardCard).CardNumber, PaperSource) Then
      GGlobal.LogGError("WriteKeyCard Error")
      Exit Function
    End If

    WriteKeyCard = True
  End Function ' WriteKeyCard

  ''' <summary>
  ''' Reads the payment group's tickets and stores each ticket code under the key of code plus
  ''' minimum unit, so code "T1" with unit 3 is keyed "T13".
  ''' </summary>
  Private Sub LoadCashTickets(ByRef CC As GData.GContractCustomer)
    Dim bSuccess As Boolean
    Dim nCount As Integer
    Dim sSql As String
    Dim MyResult As GBasic.GMDBResultSet
    Dim cshTicket As GBasic.GBString

    If CC.PaymentGroup_Code.Value <> "" Then
      sSql = " SELECT Ticket_Code,Ticket_MinUnit FROM GroupTicket "
      sSql &= "WHERE CompanyCode" & CC.PaymentGroup_CompanyCode.VBtoSQLEgal
      sSql &= "AND Group_Type" & CC.PaymentGroup_Type.VBtoSQLEgal
      sSql &= "AND Group_Code" & CC.PaymentGroup_Code.VBtoSQLEgal

      MyResult = Nothing
      bSuccess = GD.ExecuteQueryWithResult(sSql, MyResult, nCount)
      If bSuccess Then
        While Not MyResult.EOF
          cshTicket = New GBasic.GBString()
          cshTicket.SQLToVB(MyResult.rdoColumns("Ticket_Code").Value)
          collCashTickets.Add(cshTicket, cshTicket.Value & CType(MyResult.rdoColumns("Ticket_MinUnit").Value, String), Nothing, Nothing)
          MyResult.MoveNext()
        End While
        MyResult.Close()
      End If

    End If

  End Sub

  ''' <summary>
  ''' Without a contract customer every ticket counts as a cash ticket. Otherwise the code-plus-unit
  ''' key built here must match one that LoadCashTickets added.
  ''' </summary>
  Public Function IsCashTicket(ByVal TicketCode As String, ByVal MinUnit As Short) As Boolean
    Dim sTicketMinUnit As String = TicketCode + CType(MinUnit, String)

    If GGlobal.ContractCustomer Is Nothing Then
      Return True
    End If

    Return collCashTickets.ExistItem(sTicketMinUnit)

  End Function

End Class ' GMagCard
