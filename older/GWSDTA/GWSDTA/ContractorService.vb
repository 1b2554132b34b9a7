' Exposes the contractor operations as SOAP web methods that all follow one pattern: create a
' session through GGlobal, open it with the operation's enum value and the authentication header
' from the request, get a service from GGlobal.GetService and return its result unchanged.
' GetService starts the application on first use and picks the 370 or PELVEVO implementation from
' the session's control type, so this class holds no business logic of its own. Any exception is
' written to the session's audit log as an exception entry and then rethrown, and the session is
' closed whether the call succeeds or fails. The only per-request state is the authentication
' header field.
Imports System.Web.Services
Imports GDta
Imports GWSDTACommon
Imports GWSDTAService

Namespace GWSDTA
''' <summary>
''' The wire contract comes from these attributes: document/literal wrapped messages under one fixed
''' XML namespace, declared as conforming to WS-I Basic Profile 1.1. Changing the namespace, a
''' SoapAction or a RequestElementName below changes the generated WSDL that clients are built
''' against.
''' </summary>
<WebService(Namespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractorservice"), _
 WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1), _
 Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class ContractorService
    Inherits System.Web.Services.WebService
    Implements IContractorService

    ''' <summary>
    ''' Starts as an empty header, so the property getter never returns Nothing even before anything
    ''' is assigned. The SOAP layer writes an incoming header through the member named in each
    ''' SoapHeader attribute, so the property name must stay in step with those attributes.
    ''' </summary>
    Private _AuthenticationHeaderValue As AuthenticationHeader = New AuthenticationHeader

    ''' <summary>
    ''' 9.4.1 Method GetProductCatalog
    ''' </summary>
    <System.Web.Services.WebMethod(), _
     System.Web.Services.Protocols.SoapHeader("AuthenticationHeaderValue"), _
     System.Web.Services.Protocols.SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v8/contractorservice/GetProductCatalog", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped, RequestElementName:="GetProductCatalogRequest")> _
    Public Overridable Function GetProductCatalog() As <System.Xml.Serialization.XmlElement("Catalog")> Catalog Implements GWSDTAService.IContractorService.GetProductCatalog
        Dim catalog As Catalog = Nothing
        ' A new session is made for every call. It is created outside the Try, so the Finally
        ' block only ever closes a session that exists.
        Dim session As GWSDTAService.ISession = GGlobal.GetSession

        Try
            ' Open gets the operation identifier and the header the SOAP layer filled in before
            ' the method ran. If Open throws, the Catch still logs the error and the Finally still
            ' closes the session.
            Call session.Open(GDeclaration.EContractorService.GetProductCatalog, AuthenticationHeaderValue)
            ' GetService makes callers wait on a monitor keyed by a string. Inside it, it starts
            ' the application if it is not initialised and throws "System not initialized" if it
            ' still is not. It then returns the 370 service for control type C370 and the PELVEVO
            ' service for any other value, reading session.ControlType after Open has run.
            Return GGlobal.GetService(session).GetProductCatalog

        Catch ex As Exception
            ' Every exception raised in the Try, including the initialisation failure from
            ' GetService, is recorded against this session with log type Exception before it
            ' leaves the method.
            Call session.AddNewAuditLog(GDeclaration.ELogType.Exception, ex)
            ' Rethrown so the SOAP layer reports the failure to the client as a fault rather than
            ' as an empty result.
            Throw ex

        Finally
            ' Runs after a successful return, after logging on failure, and also when Open itself
            ' throws, so each session created above is closed exactly once per request.
            Call session.Close()
        End Try

    End Function

    ''' <summary>
    ''' 9.4.2 Method GetContractorData
    ''' </summary>
    <System.Web.Services.WebMethod(), _
     System.Web.Services.Protocols.SoapHeader("AuthenticationHeaderValue"), _
     System.Web.Services.Protocols.SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v8/contractorservice/GetContractorData", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped, RequestElementName:="GetContractorDataRequest")> _
    Public Overridable Function GetContractorData() As <System.Xml.Serialization.XmlElement("Contractor")> Contractor Implements GWSDTAService.IContractorService.GetContractorData
        Dim contractor As Contractor = Nothing
        ' Same session lifecycle as GetProductCatalog: open, delegate to the chosen service, log
        ' and rethrow on error, close.
        Dim session As GWSDTAService.ISession = GGlobal.GetSession

        Try
            Call session.Open(GDeclaration.EContractorService.GetProductCatalog, AuthenticationHeaderValue)
            ' The returned Contractor is serialised as the Contractor element declared on the
            ' return type; nothing is added or filtered here.
            Return GGlobal.GetService(session).GetContractorData

        Catch ex As Exception
            Call session.AddNewAuditLog(GDeclaration.ELogType.Exception, ex)
            Throw ex

        Finally
            Call session.Close()
        End Try

    End Function

    ''' <summary>
    ''' 9.3.5 Method BookOrders
    ''' </summary>
    <System.Web.Services.WebMethod(), _
     System.Web.Services.Protocols.SoapHeader("AuthenticationHeaderValue"), _
     System.Web.Services.Protocols.SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v8/contractorservice/BookOrders", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped, RequestElementName:="BookOrdersRequest")> _
    Public Overridable Function BookOrders(<System.Xml.Serialization.XmlArrayItem("OrderInformationItem", Namespace:="http://www.torvozo.com/contractor/dtaservice/v8/sales", IsNullable:=False)> ByVal OrderInformations() As OrderInformation) _
                                    As <System.Xml.Serialization.XmlArray("OrderConfirmations"), _
                                        System.Xml.Serialization.XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v8/sales", IsNullable:=False)> _
                                    OrderConfirmation() Implements GWSDTAService.IContractorService.BookOrders
        ' Each web method builds its own session, so concurrent requests do not share session
        ' state; they meet only at the lock inside GetService.
        Dim session As GWSDTAService.ISession = GGlobal.GetSession

        Try
            Call session.Open(GDeclaration.EContractorService.BookOrders, AuthenticationHeaderValue)
            ' The order array is passed on without any null or length check. Null entries are left
            ' out of the XML because of IsNullable False, and the confirmations come back as items
            ' in the sales namespace under OrderConfirmations.
            Return GGlobal.GetService(session).BookOrders(OrderInformations)

        Catch ex As Exception
            ' The log entry is written through the same session that was opened for BookOrders, so
            ' it is tied to that operation's context.
            Call session.AddNewAuditLog(GDeclaration.ELogType.Exception, ex)
            Throw ex

        Finally
            Call session.Close()
        End Try

    End Function

    ''' <summary>
    ''' 9.3.4 Method CancelItems
    ''' </summary>
    <System.Web.Services.WebMethod(), _
     System.Web.Services.Protocols.SoapHeader("AuthenticationHeaderValue"), _
     System.Web.Services.Protocols.SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v8/contractorservice/CancelItems", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped, RequestElementName:="CancelItemsRequest")> _
    Public Overridable Function CancelItems(<System.Xml.Serialization.XmlArrayItem(IsNullable:=False)> ByVal ItemIdentifiers() As ItemIdentifier) _
                                    As <System.Xml.Serialization.XmlArray("CancelationErrorList"), _
                                        System.Xml.Serialization.XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v8/common", IsNullable:=False)> _
                                    CancelationError() Implements GWSDTAService.IContractorService.CancelItems
        ' Session and service are obtained in the same order as in every other method here. Only
        ' the operation enum and the array type differ.
        Dim session As GWSDTAService.ISession = GGlobal.GetSession

        Try
            Call session.Open(GDeclaration.EContractorService.CancelItems, AuthenticationHeaderValue)
            ' Problems with single items are returned in the CancelationErrorList array. Only
            ' exceptions take the audit-log path below.
            Return GGlobal.GetService(session).CancelItems(ItemIdentifiers)

        Catch ex As Exception
            Call session.AddNewAuditLog(GDeclaration.ELogType.Exception, ex)
            Throw ex

        Finally
            Call session.Close()
        End Try

    End Function

    ''' <summary>
    ''' 9.3.7 Method CancelTicketItems
    ''' </summary>
    <System.Web.Services.WebMethod(), _
     System.Web.Services.Protocols.SoapHeader("AuthenticationHeaderValue"), _
     System.Web.Services.Protocols.SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v8/contractorservice/CancelTicketItems", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped, RequestElementName:="CancelTicketItemsRequest")> _
    Public Overridable Function CancelTicketItems(<System.Xml.Serialization.XmlArrayItem(IsNullable:=False)> ByVal TicketItemIdentifiers() As TicketItemIdentifier) _
                                    As <System.Xml.Serialization.XmlArray("CancelationErrorList"), _
                                        System.Xml.Serialization.XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v8/common", IsNullable:=False)> _
                                    CancelationError() Implements GWSDTAService.IContractorService.CancelTicketItems
        Dim session As GWSDTAService.ISession = GGlobal.GetSession

        Try
            Call session.Open(GDeclaration.EContractorService.CancelTicketItems, AuthenticationHeaderValue)
            ' Ticket item identifiers go to their own service method, but the result has the same
            ' CancelationErrorList shape as CancelItems.
            Return GGlobal.GetService(session).CancelTicketItems(TicketItemIdentifiers)

        Catch ex As Exception
            Call session.AddNewAuditLog(GDeclaration.ELogType.Exception, ex)
            Throw ex

        Finally
            Call session.Close()
        End Try

    End Function

    ''' <summary>
    ''' 9.3.1 Method BlockIdentifications
    ''' </summary>
    <System.Web.Services.WebMethod(), _
     System.Web.Services.Protocols.SoapHeader("AuthenticationHeaderValue"), _
     System.Web.Services.Protocols.SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v8/contractorservice/BlockIdentifications", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped, RequestElementName:="BlockIdentificationsRequest")> _
    Public Overridable Function BlockIdentifications( _
                                    <System.Xml.Serialization.XmlArrayItem(IsNullable:=False)> ByVal BlockIdentificationCallItems() As BlockIdentificationCallItem) _
                                    As <System.Xml.Serialization.XmlArray("IdentificationErrorList"), _
                                        System.Xml.Serialization.XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v8/common", IsNullable:=False)> _
                                    IdentificationError() Implements GWSDTAService.IContractorService.BlockIdentifications
        ' Blocking takes call items, whose element name in the request is
        ' BlockIdentificationCallItems.
        Dim session As GWSDTAService.ISession = GGlobal.GetSession

        Try
            Call session.Open(GDeclaration.EContractorService.BlockIdentifications, AuthenticationHeaderValue)
            ' The array goes to the service as received. Errors come back as IdentificationError
            ' items in the common namespace under IdentificationErrorList.
            Return GGlobal.GetService(session).BlockIdentifications(BlockIdentificationCallItems)

        Catch ex As Exception
            Call session.AddNewAuditLog(GDeclaration.ELogType.Exception, ex)
            Throw ex

        Finally
            Call session.Close()
        End Try

    End Function

    ''' <summary>
    ''' 9.3.8 Method UnblockIdentifications
    ''' </summary>
    <System.Web.Services.WebMethod(), _
     System.Web.Services.Protocols.SoapHeader("AuthenticationHeaderValue"), _
     System.Web.Services.Protocols.SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v8/contractorservice/UnblockIdentifications", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped, RequestElementName:="UnblockIdentificationsRequest")> _
    Public Overridable Function UnblockIdentifications(<System.Xml.Serialization.XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v8/common", IsNullable:=False)> ByVal Identifications() As Identification) _
                                    As <System.Xml.Serialization.XmlArray("IdentificationErrorList"), _
                                        System.Xml.Serialization.XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v8/common", IsNullable:=False)> _
                                    IdentificationError() Implements GWSDTAService.IContractorService.UnblockIdentifications
        Dim session As GWSDTAService.ISession = GGlobal.GetSession

        Try
            Call session.Open(GDeclaration.EContractorService.UnblockIdentifications, AuthenticationHeaderValue)
            ' Unblocking takes plain Identification items in the common namespace, while blocking
            ' takes call items, yet both return the same IdentificationErrorList shape.
            Return GGlobal.GetService(session).UnblockIdentifications(Identifications)

        Catch ex As Exception
            Call session.AddNewAuditLog(GDeclaration.ELogType.Exception, ex)
            Throw ex

        Finally
            Call session.Close()
        End Try

    End Function

    ''' <summary>
    ''' 9.3.3 Method CheckOrderConsumptionStatus
    ''' </summary>
    <System.Web.Services.WebMethod(), _
     System.Web.Services.Protocols.SoapHeader("AuthenticationHeaderValue"), _
     System.Web.Services.Protocols.SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v8/contractorservice/CheckOrderConsumptionStatus", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped, RequestElementName:="CheckOrderConsumptionStatusRequest")> _
    Public Overridable Function CheckOrderConsumptionStatus( _
                            <System.Xml.Serialization.XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v8/sales", IsNullable:=False)> _
                            ByVal ConsumptionIdentifierList() As ConsumptionIdentifier) _
                            As <System.Xml.Serialization.XmlArray("ConsumptionList"), _
                                System.Xml.Serialization.XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v8/sales", IsNullable:=False)> _
                            ConsumptionItem() Implements GWSDTAService.IContractorService.CheckOrderConsumptionStatus
        Dim session As GWSDTAService.ISession = GGlobal.GetSession

        Try
            Call session.Open(GDeclaration.EContractorService.CheckOrderConsumptionStatus, AuthenticationHeaderValue)
            ' Consumption identifiers and the returned ConsumptionItem entries both use the sales
            ' namespace. The list is forwarded unchanged to the implementation chosen for this
            ' session's control type.
            Return GGlobal.GetService(session).CheckOrderConsumptionStatus(ConsumptionIdentifierList)

        Catch ex As Exception
            Call session.AddNewAuditLog(GDeclaration.ELogType.Exception, ex)
            Throw ex

        Finally
            Call session.Close()
        End Try

    End Function

    ''' <summary>
    ''' 9.1.3 Method CheckOnlineStatus
    ''' </summary>
    <System.Web.Services.WebMethod(), _
     System.Web.Services.Protocols.SoapHeader("AuthenticationHeaderValue"), _
     System.Web.Services.Protocols.SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v8/contractorservice/CheckOnlineStatus", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped, RequestElementName:="CheckOnlineStatusRequest")> _
    Public Overridable Function CheckOnlineStatus() _
                            As <System.Xml.Serialization.XmlArray("SystemAvailabilities"), _
                                System.Xml.Serialization.XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractor", IsNullable:=False)> _
                            AccessLocationItem() Implements GWSDTAService.IContractorService.CheckOnlineStatus
        Dim session As GWSDTAService.ISession = GGlobal.GetSession

        Try
            Call session.Open(GDeclaration.EContractorService.CheckOnlineStatus, AuthenticationHeaderValue)
            ' Takes no input. The service's AccessLocationItem array is serialised under
            ' SystemAvailabilities in the contractor namespace.
            Return GGlobal.GetService(session).CheckOnlineStatus

        Catch ex As Exception
            Call session.AddNewAuditLog(GDeclaration.ELogType.Exception, ex)
            Throw ex

        Finally
            Call session.Close()
        End Try

    End Function

    ''' <summary>
    ''' 9.5.1 Method GetPermission
    ''' </summary>
    <System.Web.Services.WebMethod(), _
     System.Web.Services.Protocols.SoapHeader("AuthenticationHeaderValue"), _
     System.Web.Services.Protocols.SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v8/contractorservice/GetPermission", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped, RequestElementName:="GetPermissionRequest")> _
    Public Overridable Function GetPermission(ByVal PermissionSerialNumber As String) As <System.Xml.Serialization.XmlElement("Permission")> Permission Implements GWSDTAService.IContractorService.GetPermission
        Dim session As GWSDTAService.ISession = GGlobal.GetSession

        Try
            Call session.Open(GDeclaration.EContractorService.GetPermission, AuthenticationHeaderValue)
            ' The serial number is forwarded as a plain string. A missing element arrives as
            ' Nothing and is not checked here.
            Return GGlobal.GetService(session).GetPermission(PermissionSerialNumber)

        Catch ex As Exception
            Call session.AddNewAuditLog(GDeclaration.ELogType.Exception, ex)
            Throw ex

        Finally
            Call session.Close()
        End Try

    End Function

    ''' <summary>
    ''' 9.5.2 Method GetPermissions
    ''' </summary>
    <System.Web.Services.WebMethod(), _
     System.Web.Services.Protocols.SoapHeader("AuthenticationHeaderValue"), _
     System.Web.Services.Protocols.SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v8/contractorservice/GetPermissions", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped, RequestElementName:="GetPermissionsRequest")> _
    Public Overridable Function GetPermissions(ByVal Identification As Identification, _
                                   ByVal StartDate As DateTime, <System.Xml.Serialization.XmlIgnore()> ByVal StartDateSpecified As Boolean, _
                                   ByVal EndDate As DateTime, <System.Xml.Serialization.XmlIgnore()> ByVal EndDateSpecified As Boolean, _
                                   ByVal OnlyValidOnes As Boolean) _
                                   As <System.Xml.Serialization.XmlArray("Permissions"), _
                                       System.Xml.Serialization.XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v8/permission", IsNullable:=False)> _
                                   Permission() Implements GWSDTAService.IContractorService.GetPermissions
        Dim session As GWSDTAService.ISession = GGlobal.GetSession

        Try
            Call session.Open(GDeclaration.EContractorService.GetPermissions, AuthenticationHeaderValue)
            ' StartDateSpecified and EndDateSpecified are excluded from the XML by XmlIgnore and
            ' follow the XmlSerializer convention for optional value elements. They let the
            ' service tell an absent date from the DateTime default value, so they must travel
            ' together with their dates.
            Return GGlobal.GetService(session).GetPermissions(Identification, StartDate, StartDateSpecified, EndDate, EndDateSpecified, OnlyValidOnes)

        Catch ex As Exception
            Call session.AddNewAuditLog(GDeclaration.ELogType.Exception, ex)
            Throw ex

        Finally
            Call session.Close()
        End Try

    End Function

    ''' <summary>
    ''' 9.5.3 Method BlockPermissions
    ''' </summary>
    <System.Web.Services.WebMethod(), _
     System.Web.Services.Protocols.SoapHeader("AuthenticationHeaderValue"), _
     System.Web.Services.Protocols.SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v8/contractorservice/BlockPermissions", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped, RequestElementName:="BlockPermissionsRequest")> _
    Public Overridable Function BlockPermissions(<System.Xml.Serialization.XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v8/permission", IsNullable:=False)> _
                                     ByVal BlockPermissionCallItems() As BlockPermissionCallItem) _
                                     As <System.Xml.Serialization.XmlArray("PermissionErrorList"), _
                                         System.Xml.Serialization.XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v8/common", IsNullable:=False)> _
                                     PermissionError() Implements GWSDTAService.IContractorService.BlockPermissions
        Dim session As GWSDTAService.ISession = GGlobal.GetSession

        Try
            Call session.Open(GDeclaration.EContractorService.BlockPermissions, AuthenticationHeaderValue)
            ' Block call items in the permission namespace are forwarded unchanged. Failures for
            ' single permissions come back as PermissionError items under PermissionErrorList.
            Return GGlobal.GetService(session).BlockPermissions(BlockPermissionCallItems)

        Catch ex As Exception
            Call session.AddNewAuditLog(GDeclaration.ELogType.Exception, ex)
            Throw ex

        Finally
            Call session.Close()
        End Try

    End Function

    ''' <summary>
    ''' 9.5.4 Method UnblockPermissions
    ''' </summary>
    <System.Web.Services.WebMethod(), _
     System.Web.Services.Protocols.SoapHeader("AuthenticationHeaderValue"), _
     System.Web.Services.Protocols.SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v8/contractorservice/UnblockPermissions", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped, RequestElementName:="UnblockPermissionsRequest")> _
    Public Overridable Function UnblockPermissions(<System.Xml.Serialization.XmlArrayItem("PermissionSerialNumber", Namespace:="http://www.torvozo.com/contractor/dtaservice/v8/permission", IsNullable:=False)> _
                                       ByVal PermissionSerialNumbers() As String) _
                                       As <System.Xml.Serialization.XmlArray("PermissionErrorList"), _
                                           System.Xml.Serialization.XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v8/common", IsNullable:=False)> _
                                       PermissionError() Implements GWSDTAService.IContractorService.UnblockPermissions
        Dim session As GWSDTAService.ISession = GGlobal.GetSession

        Try
            Call session.Open(GDeclaration.EContractorService.UnblockPermissions, AuthenticationHeaderValue)
            ' Serial numbers arrive as PermissionSerialNumber elements in the permission namespace
            ' and are passed on as a plain string array.
            Return GGlobal.GetService(session).UnblockPermissions(PermissionSerialNumbers)

        Catch ex As Exception
            Call session.AddNewAuditLog(GDeclaration.ELogType.Exception, ex)
            Throw ex

        Finally
            Call session.Close()
        End Try

    End Function

    ''' <summary>
    ''' 9.4.3 Method GetVersion
    ''' </summary>
    <System.Web.Services.WebMethod(), _
     System.Web.Services.Protocols.SoapHeader("AuthenticationHeaderValue"), _
     System.Web.Services.Protocols.SoapDocumentMethod("http://www.torvozo.com/contractor/dtaservice/v8/contractorservice/GetVersion", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v8/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped, RequestElementName:="GetVersionRequest")> _
    Public Overridable Function GetVersion() As <System.Xml.Serialization.XmlElement("Version")> Version Implements GWSDTAService.IContractorService.GetVersion
        Dim dummy As Version = Nothing
        Dim session As GWSDTAService.ISession = GGlobal.GetSession

        Try
            ' The only Open call in this class that does not pass the authentication header. The
            ' header is still bound to the method by its SoapHeader attribute.
            Call session.Open(GDeclaration.EContractorService.GetVersion)
            ' The same GetService choice applies here, so the version returned depends on the
            ' control type of this session.
            Return GGlobal.GetService(session).GetVersion

        Catch ex As Exception
            Call session.AddNewAuditLog(GDeclaration.ELogType.Exception, ex)
            Throw ex

        Finally
            Call session.Close()
        End Try

    End Function

    ''' <summary>
    ''' The setter below is what the SOAP layer uses to store the header from each request.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="AuthenticationHeaderValue")> _
    Public Property AuthenticationHeaderValue() As AuthenticationHeader
        Get
            Return _AuthenticationHeaderValue
        End Get
        Set(ByVal value As AuthenticationHeader)
            ' Rejecting Nothing keeps the rule that every method can pass this property to
            ' session.Open without a null check.
            If value Is Nothing Then
                Throw New ArgumentNullException("AuthenticationHeaderValue")
            End If
            _AuthenticationHeaderValue = value
        End Set
    End Property

End Class
End Namespace
