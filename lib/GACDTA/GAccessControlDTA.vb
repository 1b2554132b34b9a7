Imports GBasic

Namespace GACDTA

    ''' <summary>
    ''' The DTA access-control driver (GSDControl.ini [Param] AccessControl=DTA). Products come from
    ''' the catalogues of the remote inventory service; their ExternalRef is "catalogue id|id".
    ''' Sales, contacts and prices go to the remote services that the sales channel configuration
    ''' (GCConfig) names.
    ''' </summary>
    Public Class GAccessControlDTA
        Inherits GSDControl.GAccessControl

        ''' <summary>The ExternalRef codes (after the company code) of the groups the import links
        ''' each DTA ticket to.</summary>
        Public Const Merchandize_Group As String = "DTA_MERCHANDIZE"
        Public Const PaperTicket_Group As String = "DTA_PAPERTICKET"
        Public Const Controlled_Group As String = "DTA_CONTROLLED"
        Public Const Package_Group As String = "DTA_PACKAGE"

        Public Enum ProductObjectTypeEnum
            Revenue_StandardProduct = 0
            DTA_Product = 1
            Merchandize = 2
            Controlled = 3
            Paper = 4
            Package = 5
        End Enum

        Friend Shared ReadOnly GroupTypes As New Dictionary(Of String, ProductObjectTypeEnum) From { _
            {Merchandize_Group, ProductObjectTypeEnum.Merchandize}, _
            {PaperTicket_Group, ProductObjectTypeEnum.Paper}, _
            {Controlled_Group, ProductObjectTypeEnum.Controlled}, _
            {Package_Group, ProductObjectTypeEnum.Package}}

        Public Sub New()
            m_AccessControlType = AccessControlTypeEnum.DTA
        End Sub

        Protected Overrides Function GetAccessControlFeatures() As Integer
            Return AccessControlFeaturesEnum.DTA
        End Function

        ''' <summary>The sales channel configuration, Nothing when DTA is not configured.</summary>
        Public Function FindConfig() As GCConfig
            Return GDataProxy.GetConfig()
        End Function

        Public Overrides Function EncodingMode() As EncodingModeEnum
            Dim config As GCConfig = GDataProxy.GetConfig()
            If config Is Nothing Then Return MyBase.EncodingMode()
            Return config.EncodingMode
        End Function

        ''' <summary>
        ''' A ticket coded on a data carrier: the sales service keeps the permissions (the order the
        ''' sale books with the carrier), so the carrier is not written; the service must accept the
        ''' product of each ticket of the request, in its price group, on the carrier. A refusal
        ''' ends the request with its reason.
        ''' </summary>
        Public Overrides Function EncodeKeycard(ByVal BLLDevice As GKDLibCS.IDataCarrierUpdater, ByVal dc As GKDLibCS.RFDataCarrier, ByVal request As GDevice.GRequest, ByVal AutoRecycle As Boolean, ByVal DeleteExpiredLevels As Boolean, ByVal IsBatch As Boolean) As GSDControl.EncodeKeycardResponseView
            Dim pg As GData.GPriceGroup = GData.GDataProxy.GetPriceGroup(request.CompanyCode, request.PriceGroupCode)
            For Each code As GDevice.GRTicketCode In request.RTicketsCodes
                Dim ticket As GData.GTicket = GData.GDataProxy.GetTicket(New GCodeAndCompany(request.PriceGroupCode.Value, request.CompanyCode.Value), New GTicketCodeUsage(request.CompanyCode.Value, code.TicketCode))
                Dim status As SalesService.IdentificationValidationEnum
                Dim validation As GSDControl.ValidationView = ValidateDataCarrier(request.CompanyCode.Value, dc, ticket, pg, False, status)
                If Not validation.Value OrElse status <> SalesService.IdentificationValidationEnum.Success Then
                    request.Status = GDevice.GDeclaration.ERequestStatus.ERSSDCodeError
                    request.StatusText = If(validation.Value, status.ToString(), validation.ErrorMessage)
                    Return New GSDControl.EncodeKeycardResponseView(False)
                End If
            Next
            Return New GSDControl.EncodeKeycardResponseView(True, False)
        End Function

#Region " Service clients "

        Private Shared Function Prepare(ByVal Client As System.Web.Services.Protocols.SoapHttpClientProtocol, ByVal Url As String, ByVal UserName As String, ByVal Password As String) As System.Web.Services.Protocols.SoapHttpClientProtocol
            Client.Url = Url
            If UserName <> "" Then
                Client.Credentials = New System.Net.NetworkCredential(UserName, Password)
                Client.PreAuthenticate = True
            End If
            Return Client
        End Function

        Private Shared Function Config() As GCConfig
            Dim c As GCConfig = GDataProxy.GetConfig()
            If c Is Nothing Then Throw New Exception("DTA is not configured")
            Return c
        End Function

        ''' <summary>The sales service; Timeout in milliseconds, -1 for none.</summary>
        Public Shared Function GetSalesService(Optional ByVal Timeout As Integer = 100000) As SalesService.TorvozoSalesService
            Dim c As GCConfig = Config()
            Dim s As New SalesService.TorvozoSalesService
            Prepare(s, c.SalesServiceURL, c.UserName, c.Password)
            s.Timeout = Timeout
            Return s
        End Function

        Public Shared Function GetContactService() As ContactService.TorvozoContactService
            Dim c As GCConfig = Config()
            Return CType(Prepare(New ContactService.TorvozoContactService, c.ContactServiceURL, c.UserName, c.Password), ContactService.TorvozoContactService)
        End Function

        Public Shared Function GetInventoryService() As GWSDTACommon.TorvozoInventoryService
            Dim c As GCConfig = Config()
            Return CType(Prepare(New GWSDTACommon.TorvozoInventoryService, c.InventoryServiceURL, c.UserName, c.Password), GWSDTACommon.TorvozoInventoryService)
        End Function

        ''' <summary>The configuration service of the notification configuration.</summary>
        Public Shared Function GetConfigurationService() As ConfigurationService.ConfigurationService
            Dim c As GNotificationConfig = GDataProxy.GetNotificationConfig()
            If c Is Nothing Then Throw New Exception("DTA notifications are not configured")
            Return CType(Prepare(New ConfigurationService.ConfigurationService, c.ConfigurationServiceURL, c.UserName, c.Password), ConfigurationService.ConfigurationService)
        End Function

#End Region

#Region " External references "

        ''' <summary>The id of a DTA object in its ExternalRef "catalogue id|id".</summary>
        Public Shared Function GetIdFromExternalRef(ByVal ExternalRef As String) As String
            Return Part(ExternalRef, 1)
        End Function

        Public Shared Function GetContractorCatalogueIdFromExternalRef(ByVal ExternalRef As String) As String
            Return Part(ExternalRef, 0)
        End Function

        ''' <summary>The ExternalRef of the more-info of a catalogue attribute: "catalogue id|attribute type id|key".</summary>
        Public Shared Function CreateExternalRefForMoreInfo(ByVal CatalogId As String, ByVal AttributeTypeId As String, ByVal Key As String) As GBString
            Return New GBString(GGBasic.FormatId(CatalogId, AttributeTypeId, Key))
        End Function

        Public Shared Sub DecodeMoreInfoExternalRef(ByVal ExternalRef As GBString, ByRef CatalogId As String, ByRef AttributeTypeId As String, ByRef Key As String)
            CatalogId = Part(ExternalRef.Value, 0)
            AttributeTypeId = Part(ExternalRef.Value, 1)
            Key = Part(ExternalRef.Value, 2)
        End Sub

        ''' <summary>Part Index of an id, Nothing when it has no such part.</summary>
        Private Shared Function Part(ByVal Id As String, ByVal Index As Integer) As String
            If String.IsNullOrEmpty(Id) Then Return Nothing
            Dim parts As String() = Id.Split(New String() {GGBasic.IdSeparator}, StringSplitOptions.None)
            If Index >= parts.Length Then Return Nothing
            Return parts(Index)
        End Function

#End Region

    End Class

End Namespace
