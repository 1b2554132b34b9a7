Imports GACDTA
''' <summary>
''' Opens the remote DTA services with the sales channel configuration (GACDTA.GCConfig) and
''' fills the service clients and the catalogue list of GGlobal. Each Connect returns False,
''' with GDTAI.Error set and traced, when the service cannot be reached.
''' </summary>
Friend Class GConnecter
    ''' <summary>The point of sale name of the configuration, "" when there is none.</summary>
    Public ReadOnly Property PointOfSale As String
        Get
            Dim c As GCConfig = GDataProxy.GetConfig()
            If c Is Nothing Then Return ""
            Return c.PointOfSaleName
        End Get
    End Property

    ''' <summary>The sales channel name of the configuration, "" when there is none.</summary>
    Public Function SaleChannel() As String
        Dim c As GCConfig = GDataProxy.GetConfig()
        If c Is Nothing Then Return ""
        Return c.ShortName
    End Function

    ''' <summary>
    ''' Connects the inventory service and loads the catalogues it offers to the sales channel,
    ''' each with its contractor.
    ''' </summary>
    Public Function ConnectInventory() As Boolean
        Try
            GGlobal.InvServ = GAccessControlDTA.GetInventoryService()
            Dim resp As InventoryService.GetCatalogInfosResponse = GGlobal.InvServ.GetCatalogInfos(New InventoryService.GetCatalogInfosRequest With {.SalesChannelName = SaleChannel()})
            Dim list As New List(Of ContractorCatalogue)
            If resp IsNot Nothing AndAlso resp.CatalogInfos IsNot Nothing Then
                For Each ci As InventoryService.CatalogInfo In resp.CatalogInfos
                    Dim cc As New ContractorCatalogue
                    cc.CatalogId = ci.CatalogId
                    cc.CatalogName = ci.Name
                    cc.Name = ci.Name
                    If resp.Contractors IsNot Nothing Then
                        cc.contractor = Array.Find(resp.Contractors, Function(c As InventoryService.Contractor) c.Id = ci.ContractorId)
                    End If
                    list.Add(cc)
                Next
            End If
            GGlobal.catalogInfoList = list
            Return True
        Catch ex As Exception
            Return Failed(ex)
        End Try
    End Function

    Public Function ConnectContact() As Boolean
        Try
            GGlobal.ContactServ = GAccessControlDTA.GetContactService()
            Return True
        Catch ex As Exception
            Return Failed(ex)
        End Try
    End Function

    Public Function ConnectConfiguration() As Boolean
        Try
            GGlobal.ConfigServ = GAccessControlDTA.GetConfigurationService()
            Return True
        Catch ex As Exception
            Return Failed(ex)
        End Try
    End Function

    Private Function Failed(ByVal ex As Exception) As Boolean
        GGlobal.GDTAI.Error.InitWithString(ex.Message, GBasic.GDeclaration.EErrorLevel.FATAL, Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
        GGlobal.Trace.Print(SelraLia.TraceLevel.Error, ex.ToString)
        Return False
    End Function
End Class
