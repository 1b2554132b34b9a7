''' <summary>
''' The management model of a free-time contract card: the price groups that the contract gives
''' (GContractPriceGroup items).
''' </summary>
Public Class GManagementModel
    Inherits GBCard.GCardManagementModel

    Public ContractPriceGroups As New Collection

End Class

''' <summary>
''' A price group given by a free-time contract.
''' </summary>
Public Class GContractPriceGroup

    Public PriceGroup_Code As New GBString

End Class
