''' <summary>
''' A card component: the management models of its card types, what a card allows to sell and
''' what a transaction credits on it.
''' </summary>
Public MustInherit Class GCardComponent

    Public MustOverride Function GetAllManagementModel(ByVal CompanyCode As String, ByVal CardType As GData.GDeclaration.ECardType, ByRef ManagementModels As Collection) As Boolean

    Public MustOverride Function GetSaleParameter(ByVal ManagementModel As GCardManagementModel, ByVal Card As GCardCard, ByRef SaleParameter As GSaleParameterCard) As Boolean

    Public MustOverride Function GetCreditParameterFromTransaction(ByVal ManagementModel As GCardManagementModel, ByVal Card As GCardCard, ByRef CreditParameter As GCreditParameter) As Boolean

End Class
