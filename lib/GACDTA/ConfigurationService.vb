Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace GACDTA.ConfigurationService

    ''' <summary>The client of the remote configuration service: sales channels and points of sale.</summary>
    <WebServiceBinding(Name:="ConfigurationService", [Namespace]:=ConfigurationService.Ns)> _
    Public Class ConfigurationService
        Inherits SoapHttpClientProtocol

        Public Const Ns As String = "http://www.torvozo.com/dtaservice/v9_1/configurationservice"

        <SoapDocumentMethod(Ns & "/GetSalesChannels", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Bare)> _
        Public Function GetSalesChannels(<XmlElement([Namespace]:=Ns)> ByVal SalesChannelSearchCriteria As SalesChannelSearchCriteria) As <XmlArray([Namespace]:=Ns)> SalesChannel()
            Return CType(Invoke("GetSalesChannels", New Object() {SalesChannelSearchCriteria})(0), SalesChannel())
        End Function

        <SoapDocumentMethod(Ns & "/GetPointOfSales", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Bare)> _
        Public Function GetPointOfSales(<XmlElement([Namespace]:=Ns)> ByVal PointOfSaleSearchCriteria As PointOfSaleSearchCriteria) As <XmlArray([Namespace]:=Ns)> PointOfSale()
            Return CType(Invoke("GetPointOfSales", New Object() {PointOfSaleSearchCriteria})(0), PointOfSale())
        End Function
    End Class

    Public Class SalesChannelSearchCriteria
        Public Name As String
        Public Active As Boolean
        <XmlIgnore()> Public ActiveSpecified As Boolean
    End Class

    Public Class SalesChannel
        Public Id As String
        Public Name As String
    End Class

    Public Class PointOfSaleSearchCriteria
        Public Name As String
        Public SalesChannelIds As String()
    End Class

    Public Class PointOfSale
        Public Id As String
        Public Name As String
        Public Properties As [Property]()
    End Class

    Public Class [Property]
        Public Key As String
        Public Value As String
    End Class

End Namespace
