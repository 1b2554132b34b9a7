Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

' The remote inventory service speaks the catalogue types of GWSDTACommon; its client and its
' request and response types join that namespace (callers name them InventoryService.*).
Namespace GWSDTACommon

    ''' <summary>The client of the remote inventory service: catalogues, price lists, prices and attribute types.</summary>
    <WebServiceBinding(Name:="TorvozoInventoryService", [Namespace]:=TorvozoInventoryService.Ns)> _
    Public Class TorvozoInventoryService
        Inherits SoapHttpClientProtocol

        Public Const Ns As String = "http://www.torvozo.com/dtaservice/v9_1/inventoryservice"

        <SoapDocumentMethod(Ns & "/GetCatalog", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Bare)> _
        Public Function GetCatalog(<XmlElement([Namespace]:=Ns)> ByVal GetCatalogRequest As GetCatalogRequest) As <XmlElement([Namespace]:=Ns)> GetCatalogResponse
            Return CType(Invoke("GetCatalog", New Object() {GetCatalogRequest})(0), GetCatalogResponse)
        End Function

        <SoapDocumentMethod(Ns & "/GetCatalogInfos", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Bare)> _
        Public Function GetCatalogInfos(<XmlElement([Namespace]:=Ns)> ByVal GetCatalogInfosRequest As GetCatalogInfosRequest) As <XmlElement([Namespace]:=Ns)> GetCatalogInfosResponse
            Return CType(Invoke("GetCatalogInfos", New Object() {GetCatalogInfosRequest})(0), GetCatalogInfosResponse)
        End Function

        <SoapDocumentMethod(Ns & "/GetCatalogVersion", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Bare)> _
        Public Function GetCatalogVersion(<XmlElement([Namespace]:=Ns)> ByVal GetCatalogVersionRequest As GetCatalogVersionRequest) As <XmlElement([Namespace]:=Ns)> GetCatalogVersionResponse
            Return CType(Invoke("GetCatalogVersion", New Object() {GetCatalogVersionRequest})(0), GetCatalogVersionResponse)
        End Function

        <SoapDocumentMethod(Ns & "/GetPriceList", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Bare)> _
        Public Function GetPriceList(<XmlElement([Namespace]:=Ns)> ByVal GetPriceListRequest As GetPriceListRequest) As <XmlElement([Namespace]:=Ns)> GetPriceListResponse
            Return CType(Invoke("GetPriceList", New Object() {GetPriceListRequest})(0), GetPriceListResponse)
        End Function

        <SoapDocumentMethod(Ns & "/CalculatePrice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Bare)> _
        Public Function CalculatePrice(<XmlElement([Namespace]:=Ns)> ByVal CalculatePriceRequest As CalculatePriceRequest) As <XmlElement([Namespace]:=Ns)> CalculatePriceResponse
            Return CType(Invoke("CalculatePrice", New Object() {CalculatePriceRequest})(0), CalculatePriceResponse)
        End Function

        <SoapDocumentMethod(Ns & "/GetAttributeType", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Bare)> _
        Public Function GetAttributeType(<XmlElement([Namespace]:=Ns)> ByVal GetAttributeTypeRequest As GetAttributeTypeRequest) As <XmlElement([Namespace]:=Ns)> GetAttributeTypeResponse
            Return CType(Invoke("GetAttributeType", New Object() {GetAttributeTypeRequest})(0), GetAttributeTypeResponse)
        End Function

        <SoapDocumentMethod(Ns & "/GetAttributeTypes", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Bare)> _
        Public Function GetAttributeTypes(<XmlElement([Namespace]:=Ns)> ByVal GetAttributeTypesRequest As GetAttributeTypesRequest) As <XmlElement([Namespace]:=Ns)> GetAttributeTypesResponse
            Return CType(Invoke("GetAttributeTypes", New Object() {GetAttributeTypesRequest})(0), GetAttributeTypesResponse)
        End Function
    End Class

    Public Class ProductSearchCriteria
        Public CatalogId As String
    End Class

    Public Class GetCatalogRequest
        Public ProductSearchCriteria As ProductSearchCriteria
    End Class

    Public Class GetCatalogResponse
        Public Catalog As Catalog
    End Class

    ''' <summary>The catalogues offered to a sales channel and their contractors.</summary>
    Public Class GetCatalogInfosRequest
        Public SalesChannelName As String
    End Class

    Public Class GetCatalogInfosResponse
        Public CatalogInfos As CatalogInfo()
        Public Contractors As Contractor()
    End Class

    Public Class GetCatalogVersionRequest
        Public CatalogId As String
    End Class

    Public Class GetCatalogVersionResponse
        Public Version As Long
    End Class

    Public Class GetPriceListRequest
        Public PriceListId As String
    End Class

    Public Class GetPriceListResponse
        Public PriceList As PriceList
    End Class

    ''' <summary>The price of a quantity of a product for a consumer and price category.</summary>
    Public Class CalculatePriceRequest
        Public ProductId As String
        Public PriceCategoryId As String
        Public ConsumerCategoryId As String
        Public CurrencyCode As CurrencyCodeEnum
        <XmlIgnore()> Public CurrencyCodeSpecified As Boolean
        Public DepotTicket As Boolean
        Public ValidityStart As Date
        <XmlIgnore()> Public ValidityStartSpecified As Boolean
        Public OrderDate As Date
        <XmlIgnore()> Public OrderDateSpecified As Boolean
        Public Item As Value
        Public PackageItemOfId As String
        Public AdditionalProductItemOfId As String
        Public Quantity As ULong
        <XmlIgnore()> Public QuantitySpecified As Boolean
    End Class

    Public Class CalculatePriceResponse
        Public CalculatedPrice As CalculatedPrice
    End Class

    ''' <summary>The best price found, the rule that gave it and the attributes it adds to the order.</summary>
    Public Class CalculatedPrice
        Public BestPrice As Money
        Public BestPriceRule As Rule
        Public Attributes As Attribute()
    End Class

    Public Class Rule
        Public Name As String
    End Class

    Public Class GetAttributeTypeRequest
        Public AttributeTypeId As String
    End Class

    Public Class GetAttributeTypeResponse
        Public AttributeType As AttributeType
    End Class

    Public Class GetAttributeTypesRequest
        Public CatalogId As String
    End Class

    Public Class GetAttributeTypesResponse
        Public AttributeTypes As AttributeType()
    End Class

    ''' <summary>A catalogue offered to the company: its id, contractor and name.</summary>
    Public Class CatalogInfo
        Public CatalogId As String
        Public ContractorId As String
        Public Name As String
    End Class

End Namespace
