#Region " File Description "
' =================================================================================================
'
'   File: GWSDTA.VB
'
'   Description:
'       GWSDTA - Web Service Class
'
' -------------------------------------------------------------------------------------------------
#End Region


Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports GDta.GDeclaration
Imports GWSDTAService
Imports GWSDTACommon
Imports GWSDTA.GGlobal
Imports System.Xml.Serialization

Namespace GWSDTA
''' <summary>
''' Every web method has the same shape. It creates a session, opens it with the operation's service
''' kind and the SOAP header, and forwards to the implementation from GetService. On failure it
''' writes an audit log entry and rethrows, and it always closes the session. Keep that order when
''' adding methods.
''' </summary>
<WebServiceBindingAttribute(ConformsTo:=WsiProfiles.BasicProfile1_1), _
WebServiceAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractorservice")> _
Public Class ContractorService
    Inherits System.Web.Services.WebService
    Implements IContractorService

#Region " Constructor & Destructor "
    ''' <summary>
    ''' ASMX needs a public parameterless constructor and creates a new instance per request, so the
    ''' header field below belongs to a single call.
    ''' </summary>
    Public Sub New()
        ' Only the base WebService constructor runs here. The header field initializer below runs
        ' right after it, so every instance starts with an empty header before ASMX binds the
        ' incoming one.
        MyBase.New()
    End Sub
#End Region

#Region " Delegate Function "
    ''' <summary>
    ''' ASMX copies the incoming AuthenticationHeaderValue SOAP header into the property of that
    ''' name before the method body runs.
    ''' </summary>
    <SoapHeader("AuthenticationHeaderValue")> _
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/GetProductCatalog", RequestElementName:="GetProductCatalogRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    <WebMethod()> _
    Public Overridable Function GetProductCatalog() As <XmlElement("Catalog")> GWSDTACommon.Catalog Implements IContractorService.GetProductCatalog
        ' This stays Nothing only when an exception occurs, and then the Catch rethrows, so
        ' Nothing is never returned.
        Dim value As Catalog = Nothing
        ' Created outside the Try so that Catch and Finally always have a session to log to and
        ' close.
        Dim Session As ISession = GetSession()
        Try
            ' Open is inside the Try, so a failure while opening is also audit-logged and the
            ' session is still closed.
            Session.Open(EContractorService.ECatalog, AuthenticationHeaderValue)
            ' The first call may run Application_Start through GetService. An initialization
            ' failure throws here and is logged like any other error.
            value = GGlobal.GetService(Session).GetProductCatalog
        Catch Exc As Exception
            ' Logged through the session while it is still open; Finally runs after this block.
            Session.AddNewAuditLog(LogLevel.Error, Exc)
            ' Rethrown so ASMX returns a SOAP fault to the caller instead of an empty result.
            Throw Exc
        Finally
            ' Runs on success and on failure alike.
            Session.Close()
        End Try
        ' This is reached only after Finally has closed the session, so the session is already
        ' closed when ASMX serializes the returned Catalog.
        Return value
    End Function
    ''' <summary>
    ''' GetContractorData uses the same wrapped literal binding as GetProductCatalog. The body
    ''' arrives as a GetContractorDataRequest element in the contractormessages namespace, and the
    ''' result is written as a single Contractor element.
    ''' </summary>
    <SoapHeader("AuthenticationHeaderValue")> _
    <WebMethod()> _
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/GetContractorData", RequestElementName:="GetContractorDataRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Overridable Function GetContractorData() As <XmlElement("Contractor")> GWSDTACommon.Contractor Implements IContractorService.GetContractorData
        ' Like GetProductCatalog, the result is held outside the Try so it can be returned after
        ' Finally has closed the session.
        Dim value As GWSDTACommon.Contractor = Nothing
        Dim Session As ISession = GetSession()
        Try
            ' The session is opened under ECatalog, the same service kind GetProductCatalog
            ' passes, together with the header ASMX bound for this request.
            Session.Open(EContractorService.ECatalog, AuthenticationHeaderValue)
            ' The implementation is obtained for the session opened on the line above, so Open
            ' must succeed first. If Open throws, GetService is never reached.
            value = GGlobal.GetService(Session).GetContractorData
        Catch Exc As Exception
            Session.AddNewAuditLog(LogLevel.Error, Exc)
            Throw Exc
        Finally
            Session.Close()
        End Try
        ' The session has already been closed by Finally when this value is handed to the
        ' serializer.
        Return value
    End Function
    ''' <summary>
    ''' When the request omits the array, OrderInformations arrives as Nothing and is forwarded
    ''' unchanged.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/BookOrders", RequestElementName:="BookOrdersRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    <WebMethod()> _
    <SoapHeader("AuthenticationHeaderValue")> _
    Public Overridable Function BookOrders(<XmlArrayItem("OrderInformationItem", Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales", IsNullable:=False)> ByVal OrderInformations() As GWSDTACommon.OrderInformation) As <XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales", IsNullable:=False), XmlArray("OrderConfirmations")> GWSDTACommon.OrderConfirmation() Implements IContractorService.BookOrders
        ' Unlike the two getters above, there is no local result. The Return inside the Try hands
        ' back the service result directly.
        Dim Session As ISession = GetSession()
        Try
            ' EOrderTicket is the service kind for booking. The header is passed as bound, which
            ' is the empty default instance when the request carried none.
            Session.Open(EContractorService.EOrderTicket, AuthenticationHeaderValue)
            ' Returning inside the Try still runs Finally, so the session is closed before the
            ' result is serialized.
            Return GGlobal.GetService(Session).BookOrders(OrderInformations)
        Catch Exc As Exception
            ' The exception is recorded before it propagates, so a failed booking leaves an audit
            ' entry even though the caller only receives a SOAP fault.
            Session.AddNewAuditLog(LogLevel.Error, Exc)
            Throw Exc
        Finally
            Session.Close()
        End Try
    End Function
    ''' <summary>
    ''' Incoming items use the default element name, which is the ItemIdentifier type name. On the
    ''' response, IsNullable False means a Nothing entry in the returned array is left out rather
    ''' than written as a nil element inside CancelationErrorList.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/CancelItems", RequestElementName:="CancelItemsRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    <WebMethod()> _
    <SoapHeader("AuthenticationHeaderValue")> _
    Public Overridable Function CancelItems(<XmlArrayItem(IsNullable:=False)> ByVal ItemIdentifiers() As ItemIdentifier) As <XmlArray("CancelationErrorList"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False)> CancelationError() Implements IContractorService.CancelItems
        Dim Session As ISession = GetSession()
        Try
            ' EOrderCancelation is a different service kind from ETicketCancelation in
            ' CancelTicketItems, so the two cancel operations are opened separately.
            Session.Open(EContractorService.EOrderCancelation, AuthenticationHeaderValue)
            ' The identifier array is forwarded unchanged. When the request omits it, that
            ' includes Nothing.
            Return GGlobal.GetService(Session).CancelItems(ItemIdentifiers)
        Catch Exc As Exception
            Session.AddNewAuditLog(LogLevel.Error, Exc)
            Throw Exc
        Finally
            ' The session is closed even when CancelItems returns normally from inside the Try.
            Session.Close()
        End Try
    End Function
    ''' <summary>
    ''' CancelTicketItems is shaped like CancelItems. It takes TicketItemIdentifier items and
    ''' answers with the same CancelationErrorList element, in the common namespace.
    ''' </summary>
    <SoapHeader("AuthenticationHeaderValue")> _
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/CancelTicketItems", RequestElementName:="CancelTicketItemsRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    <WebMethod()> _
    Public Overridable Function CancelTicketItems(<XmlArrayItem(IsNullable:=False)> ByVal TicketItemIdentifiers() As TicketItemIdentifier) As <XmlArray("CancelationErrorList"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False)> CancelationError() Implements IContractorService.CancelTicketItems
        Dim Session As ISession = GetSession()
        Try
            ' ETicketCancelation selects ticket-item cancellation for this session. Open receives
            ' the same header instance every other authenticated method uses.
            Session.Open(EContractorService.ETicketCancelation, AuthenticationHeaderValue)
            ' The ticket identifiers are passed through as received, with no checks here for an
            ' empty or absent array.
            Return GGlobal.GetService(Session).CancelTicketItems(TicketItemIdentifiers)
        Catch Exc As Exception
            Session.AddNewAuditLog(LogLevel.Error, Exc)
            Throw Exc
        Finally
            Session.Close()
        End Try
    End Function
    ''' <summary>
    ''' BlockIdentifications reads BlockIdentificationCallItem entries and returns any per-item
    ''' problems as an IdentificationErrorList in the common namespace.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/BlockIdentifications", RequestElementName:="BlockIdentificationsRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    <WebMethod()> _
    <SoapHeader("AuthenticationHeaderValue")> _
    Public Overridable Function BlockIdentifications(<XmlArrayItem(IsNullable:=False)> ByVal BlockIdentificationCallItems() As BlockIdentificationCallItem) As <XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False), XmlArray("IdentificationErrorList")> IdentificationError() Implements IContractorService.BlockIdentifications
        Dim Session As ISession = GetSession()
        Try
            ' EIdentificationBlockage is opened here. Its counterpart, EIdentificationUnblockage,
            ' belongs to UnblockIdentifications.
            Session.Open(EContractorService.EIdentificationBlockage, AuthenticationHeaderValue)
            ' The call items are forwarded as a whole. How many errors come back, if any, depends
            ' only on the implementation.
            Return GGlobal.GetService(Session).BlockIdentifications(BlockIdentificationCallItems)
        Catch Exc As Exception
            Session.AddNewAuditLog(LogLevel.Error, Exc)
            Throw Exc
        Finally
            Session.Close()
        End Try
    End Function
    ''' <summary>
    ''' Unlike blocking, unblocking takes plain Identification entries in the common namespace
    ''' rather than call items. The response element name is also IdentificationErrorList.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/UnblockIdentifications", RequestElementName:="UnblockIdentificationsRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    <SoapHeader("AuthenticationHeaderValue")> _
    <WebMethod()> _
    Public Overridable Function UnblockIdentifications(<XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False)> ByVal Identifications() As Identification) As <XmlArray("IdentificationErrorList"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False)> IdentificationError() Implements IContractorService.UnblockIdentifications
        Dim Session As ISession = GetSession()
        Try
            ' The session is opened under EIdentificationUnblockage, separate from the blockage
            ' kind above.
            Session.Open(EContractorService.EIdentificationUnblockage, AuthenticationHeaderValue)
            Return GGlobal.GetService(Session).UnblockIdentifications(Identifications)
        Catch Exc As Exception
            Session.AddNewAuditLog(LogLevel.Error, Exc)
            Throw Exc
        Finally
            Session.Close()
        End Try
    End Function
    ''' <summary>
    ''' Both the ConsumptionIdentifier input items and the ConsumptionItem output items are in the
    ''' sales namespace. The result is wrapped as ConsumptionList.
    ''' </summary>
    <SoapHeader("AuthenticationHeaderValue")> _
    <WebMethod()> _
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/CheckOrderConsumptionStatus", RequestElementName:="CheckOrderConsumptionStatusRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Overridable Function CheckOrderConsumptionStatus(<XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales", IsNullable:=False)> ByVal ConsumptionIdentifierList() As ConsumptionIdentifier) As <XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales", IsNullable:=False), XmlArray("ConsumptionList")> ConsumptionItem() Implements IContractorService.CheckOrderConsumptionStatus
        Dim Session As ISession = GetSession()
        Try
            ' EConsumptionState is the service kind used only by this consumption status check.
            Session.Open(EContractorService.EConsumptionState, AuthenticationHeaderValue)
            ' The identifier list is forwarded unchanged, so an omitted list reaches the
            ' implementation as Nothing.
            Return GGlobal.GetService(Session).CheckOrderConsumptionStatus(ConsumptionIdentifierList)
        Catch Exc As Exception
            Session.AddNewAuditLog(LogLevel.Error, Exc)
            Throw Exc
        Finally
            Session.Close()
        End Try
    End Function
    ''' <summary>
    ''' CheckOnlineStatus has no parameters. Its result is the SystemAvailabilities array, with
    ''' AccessLocationItem entries in the contractor namespace.
    ''' </summary>
    <WebMethod()> _
    <SoapHeader("AuthenticationHeaderValue")> _
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/CheckOnlineStatus", RequestElementName:="CheckOnlineStatusRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Overridable Function CheckOnlineStatus() As <XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractor", IsNullable:=False), XmlArray("SystemAvailabilities")> AccessLocationItem() Implements IContractorService.CheckOnlineStatus
        Dim Session As ISession = GetSession()
        Try
            ' This operation still authenticates. Open receives the bound header under
            ' ESystemAvailability.
            Session.Open(EContractorService.ESystemAvailability, AuthenticationHeaderValue)
            ' The implementation method takes no arguments, so it is invoked without parentheses.
            Return GGlobal.GetService(Session).CheckOnlineStatus
        Catch Exc As Exception
            Session.AddNewAuditLog(LogLevel.Error, Exc)
            Throw Exc
        Finally
            Session.Close()
        End Try
    End Function
    ''' <summary>
    ''' GetPermission takes a single serial number string as its own element inside
    ''' GetPermissionRequest, and answers with one Permission element.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/GetPermission", RequestElementName:="GetPermissionRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    <WebMethod()> _
    <SoapHeader("AuthenticationHeaderValue")> _
    Public Overridable Function GetPermission(ByVal PermissionSerialNumber As String) As <XmlElement("Permission")> GWSDTACommon.Permission Implements IContractorService.GetPermission
        Dim Session As ISession = GetSession()
        Try
            ' EPermissionAccess covers single-permission reads. The list read in GetPermissions
            ' uses EPermissionListAccess instead.
            Session.Open(EContractorService.EPermissionAccess, AuthenticationHeaderValue)
            ' The serial number is passed as received, so Nothing or an empty string reaches the
            ' implementation without a check here.
            Return GGlobal.GetService(Session).GetPermission(PermissionSerialNumber)
        Catch Exc As Exception
            Session.AddNewAuditLog(LogLevel.Error, Exc)
            Throw Exc
        Finally
            Session.Close()
        End Try
    End Function
    ''' <summary>
    ''' The Specified flags are serializer companions and are not read as elements. If the request
    ''' omits StartDate, StartDate is Date.MinValue and StartDateSpecified is False. Both are
    ''' forwarded so the implementation can tell an absent date from a sent one.
    ''' </summary>
    <WebMethod()> _
    <SoapHeader("AuthenticationHeaderValue")> _
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/GetPermissions", RequestElementName:="GetPermissionsRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Overridable Function GetPermissions( _
        ByVal Identification As GWSDTACommon.Identification, _
        ByVal StartDate As Date, <XmlIgnore()> ByVal StartDateSpecified As Boolean, _
        ByVal EndDate As Date, <XmlIgnore()> ByVal EndDateSpecified As Boolean, _
        ByVal OnlyValidOnes As Boolean _
    ) As <XmlArray("Permissions"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/permission", IsNullable:=False)> GWSDTACommon.Permission() Implements IContractorService.GetPermissions
        ' The same session pattern applies: GetSession before the Try, and Open inside the Try, so
        ' failures are logged and the session is closed.
        Dim Session As ISession = GetSession()
        Try
            ' EPermissionListAccess is the service kind for list reads, separate from the single
            ' read in GetPermission.
            Session.Open(EContractorService.EPermissionListAccess, AuthenticationHeaderValue)
            ' The argument order matches the implementation: each date is followed by its
            ' Specified flag, and OnlyValidOnes comes last.
            Return GGlobal.GetService(Session).GetPermissions(Identification, StartDate, StartDateSpecified, EndDate, EndDateSpecified, OnlyValidOnes)
        Catch Exc As Exception
            Session.AddNewAuditLog(LogLevel.Error, Exc)
            Throw Exc
        Finally
            Session.Close()
        End Try
    End Function
    ''' <summary>
    ''' BlockPermissions reads BlockPermissionCallItem entries in the permission namespace and
    ''' returns a PermissionErrorList whose items are in the common namespace.
    ''' </summary>
    <WebMethod()> _
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/BlockPermissions", RequestElementName:="BlockPermissionsRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    <SoapHeader("AuthenticationHeaderValue")> _
    Public Overridable Function BlockPermissions(<XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/permission", IsNullable:=False)> ByVal BlockPermissionCallItems() As BlockPermissionCallItem) As <XmlArray("PermissionErrorList"), XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False)> GWSDTACommon.PermissionError() Implements IContractorService.BlockPermissions
        Dim Session As ISession = GetSession()
        Try
            ' EPermissionBlockage is opened here. UnblockPermissions opens EPermissionUnblockage.
            Session.Open(EContractorService.EPermissionBlockage, AuthenticationHeaderValue)
            ' The call items are forwarded as one array. Any per-item outcome comes back only
            ' through the returned error list.
            Return GGlobal.GetService(Session).BlockPermissions(BlockPermissionCallItems)
        Catch Exc As Exception
            Session.AddNewAuditLog(LogLevel.Error, Exc)
            Throw Exc
        Finally
            Session.Close()
        End Try
    End Function
    ''' <summary>
    ''' Each serial number arrives as a PermissionSerialNumber element in the permission namespace.
    ''' </summary>
    <WebMethod()> _
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/UnblockPermissions", RequestElementName:="UnblockPermissionsRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    <SoapHeader("AuthenticationHeaderValue")> _
    Public Overridable Function UnblockPermissions(<XmlArrayItem("PermissionSerialNumber", Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/permission", IsNullable:=False)> ByVal PermissionSerialNumbers() As String) As <XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common", IsNullable:=False), XmlArray("PermissionErrorList")> GWSDTACommon.PermissionError() Implements IContractorService.UnblockPermissions
        ' The session is acquired before the Try, so both the audit log and Close in Finally can
        ' reach it.
        Dim Session As ISession = GetSession()
        Try
            ' EPermissionUnblockage selects the unblock operation for this session.
            Session.Open(EContractorService.EPermissionUnblockage, AuthenticationHeaderValue)
            ' The serial numbers go through as a string array, unchanged. Duplicates or empty
            ' strings are not filtered here.
            Return GGlobal.GetService(Session).UnblockPermissions(PermissionSerialNumbers)
        Catch Exc As Exception
            Session.AddNewAuditLog(LogLevel.Error, Exc)
            Throw Exc
        Finally
            Session.Close()
        End Try
    End Function
    ''' <summary>
    ''' GetVersion still declares SoapHeader, so a header sent with the request is bound to the
    ''' property, even though Open below does not receive it.
    ''' </summary>
    <WebMethod()> _
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torvozo.com/contractor/dtaservice/v9/contractorservice/GetVersion", RequestElementName:="GetVersionRequest", RequestNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", ResponseNamespace:="http://www.torvozo.com/contractor/dtaservice/v9/contractormessages", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    <SoapHeader("AuthenticationHeaderValue")> _
    Public Overridable Function GetVersion() As <XmlElement("Version")> GWSDTACommon.Version Implements IContractorService.GetVersion
        ' As in the other getters, the result is held outside the Try and returned only after
        ' Finally runs.
        Dim value As GWSDTACommon.Version = Nothing
        Dim Session As ISession = GetSession()
        Try
            ' Unlike the other methods, the session is opened without the authentication header.
            Session.Open(EContractorService.EVersion)
            ' GetService is given the session opened under EVersion, so the version comes from the
            ' same service lookup as every other operation.
            value = GGlobal.GetService(Session).GetVersion
        Catch Exc As Exception
            Session.AddNewAuditLog(LogLevel.Error, Exc)
            Throw Exc
        Finally
            Session.Close()
        End Try
        ' The session is already closed when the Version is returned for serialization.
        Return value
    End Function
#End Region

#Region " Authentication Header "
    ''' <summary>
    ''' Starts as an empty header, so the property is never Nothing, even for a request that carries
    ''' no header.
    ''' </summary>
    Private _AuthenticationHeaderValue As AuthenticationHeader = New AuthenticationHeader
    ''' <summary>
    ''' The SoapHeader attribute on every web method refers to this property by name, so renaming it
    ''' means changing all of those attributes as well.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("AuthenticationHeaderValue")> _
    Public Property AuthenticationHeaderValue() As AuthenticationHeader
        Get
            ' The getter returns the stored instance itself, so any change made through it is seen
            ' by later reads in the same request.
            Return Me._AuthenticationHeaderValue
        End Get
        Set(ByVal value As AuthenticationHeader)
            ' Rejecting Nothing keeps that invariant for the methods that pass this value to
            ' Session.Open.
            If value Is Nothing Then
                ' The property name is given as the parameter name, because the setter's own
                ' parameter is only called value.
                Throw New ArgumentNullException("AuthenticationHeaderValue")
            End If
            ' Replaces the empty default with the header instance ASMX deserialized from the
            ' request.
            Me._AuthenticationHeaderValue = value
        End Set
    End Property
#End Region

End Class
End Namespace
