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
    End Class

    Public Class CreateOrderRequest
        Public Order As Order
    End Class

    ''' <summary>The id the service gave the order and its confirmation number.</summary>
    Public Class CreateOrderResponse
        Public OrderId As String
        Public ConfirmationNumber As String
    End Class

    Public Class GetOrderRequest
        Public OrderId As String
    End Class

    Public Class GetOrderResponse
        Public Order As Order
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
