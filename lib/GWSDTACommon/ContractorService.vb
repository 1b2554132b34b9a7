Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace GWSDTACommon

    ''' <summary>
    ''' The client of the ContractorService web service (001 GWSDTA): one call per web method, in
    ''' the same SOAP form as the service, with the AuthenticationHeader sent as SOAP header.
    ''' Url is the address of the service.
    ''' </summary>
    <WebServiceBinding(Name:="ContractorServiceSoap", [Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9/contractorservice")> _
    Public Class ContractorService
        Inherits SoapHttpClientProtocol

        Public AuthenticationHeaderValue As AuthenticationHeader

        <SoapHeader("AuthenticationHeaderValue")> _
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/GetProductCatalog", RequestElementName:="GetProductCatalogRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetProductCatalog() As <XmlElement("Catalog")> GWSDTACommon.Catalog
            Dim results() As Object = Me.Invoke("GetProductCatalog", New Object() {})
            Return CType(results(0), GWSDTACommon.Catalog)
        End Function

        <SoapHeader("AuthenticationHeaderValue")> _
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/GetContractorData", RequestElementName:="GetContractorDataRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetContractorData() As <XmlElement("Contractor")> GWSDTACommon.Contractor
            Dim results() As Object = Me.Invoke("GetContractorData", New Object() {})
            Return CType(results(0), GWSDTACommon.Contractor)
        End Function

        <SoapHeader("AuthenticationHeaderValue")> _
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/BookOrders", RequestElementName:="BookOrdersRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function BookOrders(<XmlArrayItem("OrderInformationItem", Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales", IsNullable:=False)> ByVal OrderInformations() As GWSDTACommon.OrderInformation) As <XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales", IsNullable:=False), XmlArray("OrderConfirmations")> GWSDTACommon.OrderConfirmation()
            Dim results() As Object = Me.Invoke("BookOrders", New Object() {OrderInformations})
            Return CType(results(0), GWSDTACommon.OrderConfirmation())
        End Function

        <SoapHeader("AuthenticationHeaderValue")> _
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/CancelItems", RequestElementName:="CancelItemsRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function CancelItems(<XmlArrayItem(IsNullable:=False)> ByVal ItemIdentifiers() As ItemIdentifier) As <XmlArray("CancelationErrorList"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False)> CancelationError()
            Dim results() As Object = Me.Invoke("CancelItems", New Object() {ItemIdentifiers})
            Return CType(results(0), CancelationError())
        End Function

        <SoapHeader("AuthenticationHeaderValue")> _
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/CancelTicketItems", RequestElementName:="CancelTicketItemsRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function CancelTicketItems(<XmlArrayItem(IsNullable:=False)> ByVal TicketItemIdentifiers() As TicketItemIdentifier) As <XmlArray("CancelationErrorList"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False)> CancelationError()
            Dim results() As Object = Me.Invoke("CancelTicketItems", New Object() {TicketItemIdentifiers})
            Return CType(results(0), CancelationError())
        End Function

        <SoapHeader("AuthenticationHeaderValue")> _
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/BlockIdentifications", RequestElementName:="BlockIdentificationsRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function BlockIdentifications(<XmlArrayItem(IsNullable:=False)> ByVal BlockIdentificationCallItems() As BlockIdentificationCallItem) As <XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False), XmlArray("IdentificationErrorList")> IdentificationError()
            Dim results() As Object = Me.Invoke("BlockIdentifications", New Object() {BlockIdentificationCallItems})
            Return CType(results(0), IdentificationError())
        End Function

        <SoapHeader("AuthenticationHeaderValue")> _
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/UnblockIdentifications", RequestElementName:="UnblockIdentificationsRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function UnblockIdentifications(<XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False)> ByVal Identifications() As Identification) As <XmlArray("IdentificationErrorList"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False)> IdentificationError()
            Dim results() As Object = Me.Invoke("UnblockIdentifications", New Object() {Identifications})
            Return CType(results(0), IdentificationError())
        End Function

        <SoapHeader("AuthenticationHeaderValue")> _
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/CheckOrderConsumptionStatus", RequestElementName:="CheckOrderConsumptionStatusRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function CheckOrderConsumptionStatus(<XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales", IsNullable:=False)> ByVal ConsumptionIdentifierList() As ConsumptionIdentifier) As <XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales", IsNullable:=False), XmlArray("ConsumptionList")> ConsumptionItem()
            Dim results() As Object = Me.Invoke("CheckOrderConsumptionStatus", New Object() {ConsumptionIdentifierList})
            Return CType(results(0), ConsumptionItem())
        End Function

        <SoapHeader("AuthenticationHeaderValue")> _
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/CheckOnlineStatus", RequestElementName:="CheckOnlineStatusRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function CheckOnlineStatus() As <XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractor", IsNullable:=False), XmlArray("SystemAvailabilities")> AccessLocationItem()
            Dim results() As Object = Me.Invoke("CheckOnlineStatus", New Object() {})
            Return CType(results(0), AccessLocationItem())
        End Function

        <SoapHeader("AuthenticationHeaderValue")> _
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/GetPermission", RequestElementName:="GetPermissionRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetPermission(ByVal PermissionSerialNumber As String) As <XmlElement("Permission")> GWSDTACommon.Permission
            Dim results() As Object = Me.Invoke("GetPermission", New Object() {PermissionSerialNumber})
            Return CType(results(0), GWSDTACommon.Permission)
        End Function

        <SoapHeader("AuthenticationHeaderValue")> _
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/GetPermissions", RequestElementName:="GetPermissionsRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetPermissions( _
            ByVal Identification As GWSDTACommon.Identification, _
            ByVal StartDate As Date, <XmlIgnore()> ByVal StartDateSpecified As Boolean, _
            ByVal EndDate As Date, <XmlIgnore()> ByVal EndDateSpecified As Boolean, _
            ByVal OnlyValidOnes As Boolean _
            ) As <XmlArray("Permissions"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/permission", IsNullable:=False)> GWSDTACommon.Permission()
            Dim results() As Object = Me.Invoke("GetPermissions", New Object() {Identification, StartDate, StartDateSpecified, EndDate, EndDateSpecified, OnlyValidOnes})
            Return CType(results(0), GWSDTACommon.Permission())
        End Function

        <SoapHeader("AuthenticationHeaderValue")> _
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/BlockPermissions", RequestElementName:="BlockPermissionsRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function BlockPermissions(<XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/permission", IsNullable:=False)> ByVal BlockPermissionCallItems() As BlockPermissionCallItem) As <XmlArray("PermissionErrorList"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False)> GWSDTACommon.PermissionError()
            Dim results() As Object = Me.Invoke("BlockPermissions", New Object() {BlockPermissionCallItems})
            Return CType(results(0), GWSDTACommon.PermissionError())
        End Function

        <SoapHeader("AuthenticationHeaderValue")> _
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/UnblockPermissions", RequestElementName:="UnblockPermissionsRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function UnblockPermissions(<XmlArrayItem("PermissionSerialNumber", Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/permission", IsNullable:=False)> ByVal PermissionSerialNumbers() As String) As <XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False), XmlArray("PermissionErrorList")> GWSDTACommon.PermissionError()
            Dim results() As Object = Me.Invoke("UnblockPermissions", New Object() {PermissionSerialNumbers})
            Return CType(results(0), GWSDTACommon.PermissionError())
        End Function

        <SoapHeader("AuthenticationHeaderValue")> _
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/GetVersion", RequestElementName:="GetVersionRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetVersion() As <XmlElement("Version")> GWSDTACommon.Version
            Dim results() As Object = Me.Invoke("GetVersion", New Object() {})
            Return CType(results(0), GWSDTACommon.Version)
        End Function
    End Class

    ''' <summary>
    ''' The login of a call, sent and read as the SOAP header of the web methods.
    ''' </summary>
    Partial Public Class AuthenticationHeader
        Inherits SoapHeader
    End Class

End Namespace
