''' <summary>A catalogue that the inventory service offers, with the contractor that owns it.</summary>
Public Class ContractorCatalogue
    Public CatalogId As String
    Public CatalogName As String
    Public Name As String
    Public contractor As InventoryService.Contractor
End Class

''' <summary>The message domains of GMGDTAImport.</summary>
Public Enum MsgSet
    Common = 1
End Enum

Public Enum MsgNumber
    ImportMsg = 4
End Enum

''' <summary>The catalogue domain (4) under the names GImporter.PeriodsAndPriceCategories and GImporter.ValiditiesTaxesAndMedia use.</summary>
Public Enum MSG_USAGE
    PRODUCT_MANAGEMENT = 4
End Enum

Public Enum MMessageTopic
    trace = 4
End Enum

''' <summary>Numbers of the texts in GImporter_Text (domain 4).</summary>
Public Enum MMessageConfirmation
    CreateValidityForMerchandise = 54 ' Merchandize
End Enum

''' <summary>Numbers of the texts in GImporter_Text (domain 4).</summary>
Public Enum MMessageTrace
    ValidityForMerchandiseUnit = 15 ' Unit
    DisplayMedium = 31 ' Create media
    ValidityForMerchandizeValidity = 34 ' Create validity
    DiplayTax = 36 ' Create tax
    UpdateTax = 37 ' Update tax
End Enum

Namespace Common
    Public Class EntitiesBase
        ''' <summary>The texts of domain MsgSet.Common.</summary>
        Public Enum MsgNr
            NotImplemented = 1
            DefSaleProfile = 2
            DefSaleProfileName = 3
            UnLinkPrGrSaleProfile = 4
            MainProductsGr = 5
            MainProductsGrLabel = 6
            UpdMainProductsGr = 7
            ProductsInfoGrLabel = 8
            ControlledGrLabel = 9
            PaperTicketsGrLabel = 10
            PackageGrLabel = 11
        End Enum
    End Class
End Namespace
