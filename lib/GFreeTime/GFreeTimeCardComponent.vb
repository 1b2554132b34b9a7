''' <summary>
''' The card component of the free-time contract cards: a management model per contract of the
''' company, as GuiData's standard contract window stores it (GData's Contract), with the price
''' groups that the contract gives (ContractPriceGroup).
''' </summary>
Public Class GFreeTimeCardComponent
    Inherits GBCard.GCardComponent

    Public Overrides Function GetAllManagementModel(ByVal CompanyCode As String, ByVal CardType As GData.GDeclaration.ECardType, ByRef ManagementModels As Collection) As Boolean
        Dim Contracts As GData.GCollectionGAbstractGContract = Nothing
        Dim PGList As GCollectionGCodeAndCompany = Nothing
        GetAllManagementModel = GData.GDGlobal.GD.FindAllContracts(New GBString(CompanyCode), False, Contracts)
        If Not GetAllManagementModel Then Exit Function
        For Each Contract As GData.GContract In Contracts
            GetAllManagementModel = Contract.GetSalePriceGroupeList(PGList)
            If Not GetAllManagementModel Then Exit Function
            Dim ManModel As New GManagementModel
            ManModel.Code.Value = Contract.Code.Value
            ManModel.Label.Value = Contract.Label.Value
            For Each PG As GCodeAndCompany In PGList
                Dim ContractPriceGroup As New GContractPriceGroup
                ContractPriceGroup.PriceGroup_Code.Value = PG.Code
                ManModel.ContractPriceGroups.Add(ContractPriceGroup)
            Next
            ManagementModels.Add(ManModel)
        Next
    End Function

    ''' <summary>
    ''' No free-time caller asks what a card allows to sell.
    ''' </summary>
    Public Overrides Function GetSaleParameter(ByVal ManagementModel As GBCard.GCardManagementModel, ByVal Card As GBCard.GCardCard, ByRef SaleParameter As GBCard.GSaleParameterCard) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' No free-time caller asks what a transaction credits on a card.
    ''' </summary>
    Public Overrides Function GetCreditParameterFromTransaction(ByVal ManagementModel As GBCard.GCardManagementModel, ByVal Card As GBCard.GCardCard, ByRef CreditParameter As GBCard.GCreditParameter) As Boolean
        Return False
    End Function

End Class
