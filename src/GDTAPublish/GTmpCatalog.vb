' Collects the intermediate lists built while a catalog is prepared for publishing. These are
' taxes, price groups, extra info, attribute and media names, categories, products,
' ticket/price-group pairs and validity periods, each in a keyed collection. Alongside them it
' keeps the company, contract, cash-desk model and default calculation setting that apply to the
' whole run.
Imports GBasic

Friend Class GTmpCatalog
    Public TaxList As New GGenericCollection(Of GTmpKey)
    Public PriceGroupList As New GGenericCollection(Of GTmpPriceGroup)
    Public MoreInfoList As New GGenericCollection(Of GTmpMoreInfo)
    Public AttributeTypeList As New GGenericCollection(Of String)
    Public PrintingAttributeList As New GGenericCollection(Of String)
    Public MediaList As New GGenericCollection(Of String)
    Public ProductCategoryList As New GGenericCollection(Of GTmpKeyProductCategory)
    Public ConsumerCategoryList As New GGenericCollection(Of GTmpKey)
    Public ValidityCategoryList As New GGenericCollection(Of GTmpKeyValidityCategory)
    Public ProducList As New GGenericCollection(Of GTmpProduct)
    Public TicketPriceGroupList As New GGenericCollection(Of GTmpTicketPriceGroup)
    Public ValidityPeriodList As New GGenericCollection(Of GTmpTimePeriod)
    'for dta version
    Public Company As GData.GCompany
    Public Contract As GDta.GContract
    Public CashDeskModel As GData.GCashDeskModel
    Public DefaultCalculationSetting As GDTACommon.CalculationSetting
    ''' <summary>
    ''' Starts at zero; nothing in this class changes it.
    ''' </summary>
    Public NbGarantee As Integer = 0
End Class
