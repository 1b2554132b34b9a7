Imports GBasic

Namespace GACDTA

    ''' <summary>
    ''' Memory cache of the DTA configuration and of the DTA kind of the tickets.
    ''' </summary>
    Public Class GDataProxy
        Private Shared _config As GCConfig
        Private Shared _notificationConfig As GNotificationConfig
        Private Shared _productTypes As New Dictionary(Of String, GAccessControlDTA.ProductObjectTypeEnum)

        Friend Shared Sub Reset()
            _config = Nothing
            _notificationConfig = Nothing
        End Sub

        ''' <summary>The sales channel configuration, Nothing when there is none.</summary>
        Public Shared Function GetConfig() As GCConfig
            If _config Is Nothing Then
                Dim c As New GCConfig
                If c.Find() Then _config = c
            End If
            Return _config
        End Function

        Public Shared Function GetNotificationConfig() As GNotificationConfig
            If _notificationConfig Is Nothing Then
                Dim c As New GNotificationConfig
                If c.Find() Then _notificationConfig = c
            End If
            Return _notificationConfig
        End Function

        ''' <summary>The cash desk of this computer (by its lock key), Nothing when none.</summary>
        Public Shared Function GetThisComputerCashDesk() As GData.GCashDesk
            Dim cd As New GData.GCashDesk
            If GData.GDGlobal.GD.FindMyLocalCashDesk(GData.GDGlobal.GD.CompanyCode, cd) Then Return cd
            Return Nothing
        End Function

        Public Shared Function GetProductObjectType(ByVal Ticket As GTicketCodeUsage) As GAccessControlDTA.ProductObjectTypeEnum
            Return GetProductObjectType(GData.GDataProxy.GetTicket(Ticket))
        End Function

        ''' <summary>
        ''' The DTA group that the import linked the ticket to (merchandize, controlled, paper ticket
        ''' or package); a ticket of a catalogue in none of them is a DTA product. A ticket that no
        ''' catalogue holds is merchandize of the cash desk alone: 036 sends no order item for it, as
        ''' it has no DTA id.
        ''' </summary>
        Public Shared Function GetProductObjectType(ByVal Ticket As GData.GTicket) As GAccessControlDTA.ProductObjectTypeEnum
            If Ticket Is Nothing Then Return GAccessControlDTA.ProductObjectTypeEnum.Revenue_StandardProduct
            Dim key As String = GGBasic.FormatId(Ticket.CompanyCode, Ticket.Code, Ticket.MinUnit)
            If Not _productTypes.ContainsKey(key) Then
                Dim t As GAccessControlDTA.ProductObjectTypeEnum = GAccessControlDTA.ProductObjectTypeEnum.Merchandize
                If Ticket.ExternalRef.Value <> "" Then t = GAccessControlDTA.ProductObjectTypeEnum.DTA_Product
                For Each g As KeyValuePair(Of String, GAccessControlDTA.ProductObjectTypeEnum) In GAccessControlDTA.GroupTypes
                    Dim groups As GGenericCollection(Of GData.GGroup) = GData.GGroup.FindByExternalRef(New GBString(GGBasic.FormatId(Ticket.CompanyCode, g.Key)))
                    If groups IsNot Nothing AndAlso groups.Count = 1 AndAlso groups.Item(1).FindLinkTicket(Ticket) Then
                        t = g.Value
                        Exit For
                    End If
                Next
                _productTypes(key) = t
            End If
            Return _productTypes(key)
        End Function
    End Class

End Namespace
