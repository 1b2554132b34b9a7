Option Explicit On
Option Strict On

''' <summary>
''' The cards of the CRM on DallaBex's badge history (GBadgeHisto): a card's id is its number
''' (NumBadge), a blocked card is not valid and carries its cause (DallaBex's cause list) and date.
''' The card read at the cash desk is kept per user.
''' </summary>
Public Class GCardService
    Implements ICardService

    Private Shared _myInstance As GCardService
    Public Shared ReadOnly Property MyInstance() As GCardService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GCardService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
    End Sub

    Private ReadOnly _capturedCardIds As New Dictionary(Of String, String)

    Public Function GetCards(ByVal login As LoginView, ByVal b2cCustomer As ShortView) As CardView() Implements ICardService.GetCards
        Dim cards As New List(Of CardView)
        If b2cCustomer Is Nothing OrElse String.IsNullOrEmpty(b2cCustomer.Id) Then Return cards.ToArray()
        Dim badge As New DallaBex.GBadgeHisto()
        Dim found As Boolean = GGlobal.MyGGC.FindFirstBadgeHisto(GBasic.GGBasic.GetCompanyCodeFromId(b2cCustomer.Id), GBasic.GGBasic.GetCodeFromId(b2cCustomer.Id), badge)
        While found
            cards.Add(ToView(badge))
            badge = New DallaBex.GBadgeHisto()
            found = GGlobal.MyGGC.FindNextBadgeHisto(badge)
        End While
        Return cards.ToArray()
    End Function

    Public Function GetCard(ByVal login As LoginView, ByVal b2cCustomer As ShortView, ByVal cardId As String) As CardView Implements ICardService.GetCard
        Dim badge As DallaBex.GBadgeHisto = FindBadge(b2cCustomer, cardId)
        If badge Is Nothing Then Return Nothing
        Return ToView(badge)
    End Function

    ''' <summary>
    ''' A valid card of the number read at the cash desk, delivered today; none when no card was
    ''' read (the screen then says a card without number is not allowed). It is stored by UpdateCard.
    ''' </summary>
    Public Function CreateCard(ByVal login As LoginView, ByVal b2cCustomer As ShortView) As CardView Implements ICardService.CreateCard
        Dim cardId As String = GetCapturedCardId(login)
        If String.IsNullOrEmpty(cardId) Then Return Nothing
        Dim card As New CardView()
        card.Id = cardId
        card.StringRepresentation = cardId
        card.CreationDate = Now
        card.DeliveryDate = Today
        card.ValidityEndDate = Today
        Return card
    End Function

    ''' <summary>
    ''' Stores the card of the customer: the stored card of that number is changed, else it is added
    ''' (DallaBex makes a customer's first card the favourite).
    ''' </summary>
    Public Function UpdateCard(ByVal login As LoginView, ByVal b2cCustomer As ShortView, ByVal card As CardView, ByVal cardHasToBeIssued As Boolean) As ValidationView Implements ICardService.UpdateCard
        Dim badge As DallaBex.GBadgeHisto = FindBadge(b2cCustomer, card.Id)
        Dim isNew As Boolean = badge Is Nothing
        If isNew Then
            badge = New DallaBex.GBadgeHisto()
            badge.CompanyCode.Value = GBasic.GGBasic.GetCompanyCodeFromId(b2cCustomer.Id).Value
            badge.Client_Code.Value = GBasic.GGBasic.GetCodeFromId(b2cCustomer.Id).Value
            badge.NumBadge.Value = card.Id
        End If
        badge.DeliveryDate.Value = card.DeliveryDate
        badge.EndValidityDate.Value = card.ValidityEndDate
        badge.Valid.Value = String.IsNullOrEmpty(card.BlockingReasonId)
        badge.Cause_ListCode.Value = If(card.BlockingReasonId, "")
        badge.CauseDate.Value = If(badge.Valid.Value, GGlobal.UnknownDate, card.BlockingDate)
        badge.ContractCode.Value = If(card.ContractId, "")
        badge.Favourite.Value = card.Favourite
        Dim ok As Boolean = If(isNew, badge.AddNew(True), badge.Update(True))
        Return New ValidationView(ok, If(ok, String.Empty, GGlobal.GetExceptionString()))
    End Function

    ''' <summary>
    ''' The stored card is blocked for the card's reason from its blocking date. DallaBex holds no
    ''' access control, so there is nothing to lock there.
    ''' </summary>
    Public Function BlockCard(ByVal login As LoginView, ByVal b2cCustomer As ShortView, ByVal card As CardView, ByVal lockAccessControl As Boolean) As ValidationView Implements ICardService.BlockCard
        Dim badge As DallaBex.GBadgeHisto = FindBadge(b2cCustomer, card.Id)
        If badge Is Nothing Then Return New ValidationView(False, card.Id)
        badge.Valid.Value = False
        badge.Cause_ListCode.Value = If(card.BlockingReasonId, "")
        badge.CauseDate.Value = card.BlockingDate
        Dim ok As Boolean = badge.Update(True)
        Return New ValidationView(ok, If(ok, String.Empty, GGlobal.GetExceptionString()))
    End Function

    ''' <summary>
    ''' The stored card becomes valid again, without cause (likewise nothing to unlock).
    ''' </summary>
    Public Function UnblockCard(ByVal login As LoginView, ByVal b2cCustomer As ShortView, ByVal card As CardView, ByVal unlockAccessControl As Boolean) As ValidationView Implements ICardService.UnblockCard
        Dim badge As DallaBex.GBadgeHisto = FindBadge(b2cCustomer, card.Id)
        If badge Is Nothing Then Return New ValidationView(False, card.Id)
        badge.Valid.Value = True
        badge.Cause_ListCode.Value = ""
        badge.CauseDate.Value = GGlobal.UnknownDate
        Dim ok As Boolean = badge.Update(True)
        Return New ValidationView(ok, If(ok, String.Empty, GGlobal.GetExceptionString()))
    End Function

    ''' <summary>
    ''' Removes the stored card (DallaBex refuses a miles card whose owner defines the contract of
    ''' the linked miles cards).
    ''' </summary>
    Public Function DeleteCard(ByVal login As LoginView, ByVal b2cCustomer As ShortView, ByVal card As CardView) As ValidationView Implements ICardService.DeleteCard
        Dim badge As DallaBex.GBadgeHisto = FindBadge(b2cCustomer, card.Id)
        If badge Is Nothing Then Return New ValidationView(False, card.Id)
        Dim ok As Boolean = badge.Delete(True)
        Return New ValidationView(ok, If(ok, String.Empty, GGlobal.GetExceptionString()))
    End Function

    ''' <summary>
    ''' Each action on the cards is a service of GData's customer management that the cashier's
    ''' profile must allow: deleting, blocking (and unblocking), changing the loyalty contract or
    ''' type, seeing the contract, else adding or opening a card (updating the customer).
    ''' </summary>
    Public Function GetCardRight(ByVal login As LoginView, ByVal b2cCustomer As ShortView, ByVal card As CardView, ByVal [function] As CardFunctionEnum) As ValidationView Implements ICardService.GetCardRight
        Dim service As String
        Select Case [function]
            Case CardFunctionEnum.ActionDelete
                service = "SCRMCMDeleteCard"
            Case CardFunctionEnum.IsAllowedToBlock, CardFunctionEnum.IsAllowedToUnblock
                service = "SCRMCMBlockCard"
            Case CardFunctionEnum.IsAllowedToChangeContract, CardFunctionEnum.IsAllowedToChangeType
                service = "SCRMCMUpdateLoyalty"
            Case CardFunctionEnum.IsAllowedToViewTrsContract
                service = "SCRMClientManagement"
            Case Else
                service = "SCRMCMUpdate"
        End Select
        Dim cashier As GData.GCashier = GData.GDataProxy.GetCashier(If(login Is Nothing, Nothing, login.UserId))
        If cashier Is Nothing OrElse Not cashier.Allow(service) Then
            Return New ValidationView(False, GGlobal.MyGBasic.Error.message.Message)
        End If
        Return New ValidationView(True)
    End Function

    ''' <summary>
    ''' The blocking reasons are DallaBex's list of causes.
    ''' </summary>
    Public Function GetListItem(ByVal login As LoginView, ByVal card As CardView, ByVal dataList As CardDataListEnum) As ShortView() Implements ICardService.GetListItem
        If dataList = CardDataListEnum.BlockingReasons Then
            Return GGlobal.GetInfoListItems(GGlobal.MyGGC.CConfig.ILCause_CompanyCode, GGlobal.MyGGC.CConfig.InfoListCause)
        End If
        If dataList = CardDataListEnum.Contracts OrElse dataList = CardDataListEnum.ContractForB2C Then
            Return GetContracts(login)
        End If
        Return Nothing
    End Function

    Public Function GetCapturedCardId(ByVal login As LoginView) As String Implements ICardService.GetCapturedCardId
        Dim cardId As String = Nothing
        _capturedCardIds.TryGetValue(If(login.UserId, ""), cardId)
        Return cardId
    End Function

    Public Sub SetCapturedCardId(ByVal login As LoginView, ByVal cardId As String) Implements ICardService.SetCapturedCardId
        _capturedCardIds(If(login.UserId, "")) = cardId
    End Sub

    ''' <summary>
    ''' A card read that finds no customer is worth a warning where DallaBex's configuration
    ''' identifies the clients by their badge.
    ''' </summary>
    Public Function WarnIfNullOnB2CCustomerSelection(ByVal login As LoginView) As Boolean Implements ICardService.WarnIfNullOnB2CCustomerSelection
        Return GGlobal.MyGGC.CConfig.IdClient = DallaBex.GDeclaration.EIDClient.EIDCBadge
    End Function

    ''' <summary>
    ''' A blocked card, or one out of date, warns when its customer is chosen if DallaBex's
    ''' configuration asks to warn of cards that are not valid.
    ''' </summary>
    Public Function WarnIfBlockedOnB2CCustomerSelection(ByVal login As LoginView, ByVal b2cCustomer As ShortView, ByVal card As CardView) As Boolean Implements ICardService.WarnIfBlockedOnB2CCustomerSelection
        Return GGlobal.MyGGC.CConfig.WarnIfNotValid.Value
    End Function

    Public Function WarnIfOutOfDateOnB2CCustomerSelection(ByVal login As LoginView, ByVal b2cCustomer As ShortView, ByVal card As CardView) As Boolean Implements ICardService.WarnIfOutOfDateOnB2CCustomerSelection
        Return GGlobal.MyGGC.CConfig.WarnIfNotValid.Value
    End Function

    ''' <summary>
    ''' The card of that number of the customer, valid or not.
    ''' </summary>
    Private Shared Function FindBadge(ByVal b2cCustomer As ShortView, ByVal cardId As String) As DallaBex.GBadgeHisto
        If b2cCustomer Is Nothing OrElse String.IsNullOrEmpty(b2cCustomer.Id) OrElse String.IsNullOrEmpty(cardId) Then Return Nothing
        Dim badge As New DallaBex.GBadgeHisto()
        If Not GGlobal.MyGGC.FindBadgeHistoFromClientAndSerialNumber(GBasic.GGBasic.GetCompanyCodeFromId(b2cCustomer.Id), New GBasic.GBString(cardId), GBasic.GGBasic.GetCodeFromId(b2cCustomer.Id), False, badge) Then
            Return Nothing
        End If
        Return badge
    End Function

    ''' <summary>
    ''' The contracts a card may carry: GData's contracts of the company (a card keeps the code).
    ''' </summary>
    Private Shared Function GetContracts(ByVal login As LoginView) As ShortView()
        Dim contracts As GData.GCollectionGAbstractGContract = Nothing
        Dim result As New List(Of ShortView)
        If GGlobal.MyGData.FindAllContracts(New GBasic.GBString(login.CompanyId), contracts) Then
            For Each contract As GData.GAbstractGContract In contracts
                result.Add(New ShortView(contract.Code.Value.Trim(), contract.Code.Value.Trim(), contract.Label.Value.Trim()))
            Next
        End If
        Return result.ToArray()
    End Function

    Private Shared Function ToView(ByVal badge As DallaBex.GBadgeHisto) As CardView
        Dim card As New CardView()
        card.Id = badge.NumBadge.Value.Trim()
        card.StringRepresentation = card.Id
        card.ContractId = badge.ContractCode.Value.Trim()
        card.CreationDate = CDate(badge.CreationDate.Value)
        card.DeliveryDate = CDate(badge.DeliveryDate.Value)
        card.ValidityEndDate = CDate(badge.EndValidityDate.Value)
        If Not badge.Valid.Value Then
            card.BlockingReasonId = badge.Cause_ListCode.Value.Trim()
            card.BlockingDate = CDate(badge.CauseDate.Value)
        End If
        card.Favourite = badge.Favourite.Value
        Return card
    End Function

End Class
