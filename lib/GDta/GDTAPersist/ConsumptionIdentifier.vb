Namespace GDTAPersist

    ''' <summary>
    ''' A booked ticket as the consumption check reads it: its reservation numbers (the partner's
    ''' and the access control's), its permission, its integration state and, for a ticket of a
    ''' sub item, the ticket of the main item that it follows.
    ''' </summary>
    Public Class ConsumptionIdentifier

        Public TicketItemId As String = ""
        Public ReservationId As String = ""
        Public ACReservationId As String = ""
        Public PermissionSerialNumber As String = ""
        Public IntegrationStatus As GDeclaration.EIntegrationStatus
        Public Identification As AbstractIdentification
        Public ProductId As String = ""
        Public ConsumerCategoryId As String = ""
        Public PriceCategoryId As String = ""
        Public MainIdentifier As ConsumptionIdentifier

        ''' <summary>
        ''' The ticket TicketItemId booked by partner (not canceled); Nothing when there is none.
        ''' </summary>
        Public Shared Function Retrieve(ByVal partner As GPartner, ByVal TicketItemId As String, ByVal mdb As GMDB) As ConsumptionIdentifier
            Dim rs As GMDBResultSet = Nothing
            If Not GGDta.Query(mdb, "SELECT t.OrderItem_Id FROM TicketItem t INNER JOIN [Order] o ON o.Id=t.Order_Id WHERE o.Partner_CompanyCode=? AND o.Partner_Code=? " & _
                               "AND o.CanceledId='' AND t.Id=? AND t.IsCanceled=?", rs, partner.CompanyCode.Value, partner.Code.Value, TicketItemId, False) OrElse rs.EOF Then Return Nothing
            Dim toi As TicketOrderItem = TryCast(AbstractOrderItem.Retrieve(partner, GBString.ConvertFromSQL(GGDta.Col(rs, "OrderItem_Id")), PersistenceDepthEnum.None, mdb), TicketOrderItem)
            If toi Is Nothing Then Return Nothing
            Dim ti As TicketItem = toi.TicketItems.Find(Function(t) t.Id = TicketItemId)
            If ti Is Nothing Then Return Nothing
            Dim ci As ConsumptionIdentifier = FromTicket(toi, ti)
            If toi.IsSubItem Then
                ' The ticket at the same place in the main item, or its first one.
                Dim main As TicketOrderItem = TryCast(AbstractOrderItem.Retrieve(partner, toi.ParentId, PersistenceDepthEnum.None, mdb), TicketOrderItem)
                If main IsNot Nothing AndAlso main.TicketItems.Count > 0 Then
                    Dim i As Integer = toi.TicketItems.IndexOf(ti)
                    If i >= main.TicketItems.Count Then i = 0
                    ci.MainIdentifier = FromTicket(main, main.TicketItems(i))
                End If
            End If
            Return ci
        End Function

        Private Shared Function FromTicket(ByVal toi As TicketOrderItem, ByVal ti As TicketItem) As ConsumptionIdentifier
            Dim ci As New ConsumptionIdentifier
            ci.TicketItemId = ti.Id
            ci.ReservationId = ti.ReservationNumber
            ci.ACReservationId = ti.ACReservationNumber
            ci.PermissionSerialNumber = ti.PermissionSerialNumber
            ci.IntegrationStatus = ti.IntegrationStatus
            ci.Identification = ti.Identification
            ci.ProductId = toi.ProductId
            ci.ConsumerCategoryId = toi.ConsumerCategoryId
            ci.PriceCategoryId = toi.PriceCategoryId
            Return ci
        End Function

    End Class

End Namespace
