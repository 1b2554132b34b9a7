Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports GWSDTACommon

Namespace GACDTA.SalesService

    ''' <summary>The client of the remote sales service: orders (their types are GWSDTACommon's).</summary>
    <WebServiceBinding(Name:="TorvozoSalesService", [Namespace]:=TorvozoSalesService.Ns)> _
    Public Class TorvozoSalesService
        Inherits SoapHttpClientProtocol

        Public Const Ns As String = "http://www.torvozo.com/dtaservice/v9_1/salesservice"

        <SoapDocumentMethod(Ns & "/CreateOrder", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Bare)> _
        Public Function CreateOrder(<XmlElement([Namespace]:=Ns)> ByVal CreateOrderRequest As CreateOrderRequest) As <XmlElement([Namespace]:=Ns)> CreateOrderResponse
            Return CType(Invoke("CreateOrder", New Object() {CreateOrderRequest})(0), CreateOrderResponse)
        End Function

        <SoapDocumentMethod(Ns & "/GetOrder", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Bare)> _
        Public Function GetOrder(<XmlElement([Namespace]:=Ns)> ByVal GetOrderRequest As GetOrderRequest) As <XmlElement([Namespace]:=Ns)> GetOrderResponse
            Return CType(Invoke("GetOrder", New Object() {GetOrderRequest})(0), GetOrderResponse)
        End Function

        <SoapDocumentMethod(Ns & "/ValidateIdentification", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Bare)> _
        Public Function ValidateIdentification(<XmlElement([Namespace]:=Ns)> ByVal ValidateIdentificationRequest As ValidateIdentificationRequest) As <XmlElement([Namespace]:=Ns)> ValidateIdentificationResponse
            Return CType(Invoke("ValidateIdentification", New Object() {ValidateIdentificationRequest})(0), ValidateIdentificationResponse)
        End Function

        <SoapDocumentMethod(Ns & "/CommitOrder", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Bare)> _
        Public Function CommitOrder(<XmlElement([Namespace]:=Ns)> ByVal CommitOrderRequest As CommitOrderRequest) As <XmlElement([Namespace]:=Ns)> CommitOrderResponse
            Return CType(Invoke("CommitOrder", New Object() {CommitOrderRequest})(0), CommitOrderResponse)
        End Function

        <SoapDocumentMethod(Ns & "/UpdateBarcodeIds", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Bare)> _
        Public Function UpdateBarcodeIds(<XmlElement([Namespace]:=Ns)> ByVal UpdateBarcodeIdsRequest As UpdateBarcodeIdsRequest) As <XmlElement([Namespace]:=Ns)> UpdateBarcodeIdsResponse
            Return CType(Invoke("UpdateBarcodeIds", New Object() {UpdateBarcodeIdsRequest})(0), UpdateBarcodeIdsResponse)
        End Function
    End Class

    Public Class CreateOrderRequest
        Public Order As Order
    End Class

    ''' <summary>The id the service gave the order and its confirmation number.</summary>
    Public Class CreateOrderResponse
        Public OrderId As String
        Public ConfirmationNumber As String
    End Class

    ''' <summary>An order by its id (web shop) or by its confirmation number (DTA reservation).</summary>
    Public Class GetOrderRequest
        Public OrderId As String
        Public ConfirmationNumber As String
    End Class

    Public Class GetOrderResponse
        Public Order As Order
    End Class

    ''' <summary>Whether a product of a price category may be issued on a data carrier; CheckIssuedProducts
    ''' also looks for the product already issued on it.</summary>
    Public Class ValidateIdentificationRequest
        Public ProductId As String
        Public PriceCategoryId As String
        Public DataCarrier As DataCarrierDescriptor
        Public CheckIssuedProducts As Boolean
    End Class

    Public Class ValidateIdentificationResponse
        Public Result As IdentificationValidationEnum
    End Class

    ''' <summary>A reserved order that the point of sale has produced.</summary>
    Public Class CommitOrderRequest
        Public OrderId As String
    End Class

    Public Class CommitOrderResponse
    End Class

    ''' <summary>The barcodes printed for the items of an order.</summary>
    Public Class UpdateBarcodeIdsRequest
        Public OrderId As String
        Public BarcodeIds As OrderItemBarcodeId()
    End Class

    Public Class OrderItemBarcodeId
        Public OrderItemId As String
        Public SerialNumber As String
        Public PermissionId As String
    End Class

    Public Class UpdateBarcodeIdsResponse
    End Class

    ''' <summary>The answer of the service to a data carrier or barcode that a product is to be issued on.</summary>
    Public Enum IdentificationValidationEnum
        Success
        UnknownChipId
        NoAuthorizedPool
        ChipIdDenied
        NoServiceForProduct
        ProductNotFound
        AlreadyIssuedProductOnMedia
    End Enum

End Namespace
