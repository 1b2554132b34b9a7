' Caches published tickets for one session so that repeated lookups for the same product, consumer
' category and price category reach the database only once. SessionProxy forwards both overloads
' to a nested PublishedTicketProxy. That proxy builds a composite key from the session's partner
' and contract plus the three ids, and calls the persistence layer only when the key is not yet
' cached.
Imports GDta
Imports GDta.GDTAPersist

Public Class SessionProxy

    Private ReadOnly _publishedTicketProxy As PublishedTicketProxy

    Public Sub New(session As GSession)
        _publishedTicketProxy = New PublishedTicketProxy(session)
    End Sub

    Public Function GetPublishedTicket(ticketOrderItem As TicketOrderItem, depth As PersistenceDepthEnum) As PublishedTicket
        Return _publishedTicketProxy.GetPublishedTicket(
            ticketOrderItem.ProductId, ticketOrderItem.ConsumerCategoryId, ticketOrderItem.PriceCategoryId, depth)
    End Function

    Public Function GetPublishedTicket(productId As String, consumerCategoryId As String, priceCategoryId As String, depth As PersistenceDepthEnum) As PublishedTicket
        Return _publishedTicketProxy.GetPublishedTicket(
            productId, consumerCategoryId, priceCategoryId, depth)
    End Function

    Private Class PublishedTicketProxy
        ''' <summary>
        ''' Cache lives as long as this proxy, so entries are shared by every lookup made through
        ''' the same SessionProxy.
        ''' </summary>
        Private ReadOnly _index As New Dictionary(Of PublishedTicketKey, PublishedTicket)
        Private ReadOnly _session As GSession

        Public Sub New(session As GSession)
            _session = session
        End Sub

        Public Function GetPublishedTicket(ProductId As String, ConsumerCategoryId As String, PriceCategoryId As String, depth As PersistenceDepthEnum) As PublishedTicket
            ' Partner and contract are read from the session on each call, so they must be set
            ' before the first lookup.
            Dim key = New PublishedTicketKey(_session.partner, _session.pc, ProductId, ConsumerCategoryId, PriceCategoryId)
            If Not _index.ContainsKey(key) Then
                ' Depth is not part of the key, so a later call asking for a different depth gets
                ' the object stored by the first retrieval.
                Dim pt = GDTAPersist.PublishedTicket.Retrieve(_session.pc, key.ProductId, key.ConsumerCategoryId, key.PriceCategoryId, depth, _session.mdb)
                ' A miss is not cached, so each later request for the same absent ticket queries
                ' the database again.
                If pt Is Nothing Then Return Nothing
                _index(key) = pt
            End If

            Return _index(key)
        End Function

        ''' <summary>
        ''' Dictionary lookups compare these keys by the default value-type equality, which matches
        ''' field by field, and strings compare by content.
        ''' </summary>
        Private Structure PublishedTicketKey
            Public ReadOnly PartnerCode As String
            Public ReadOnly PartnerCompanyCode As String
            Public ReadOnly ContractCode As String
            Public ReadOnly ContractCompanyCode As String
            Public ReadOnly ProductId As String
            Public ReadOnly PriceCategoryId As String
            Public ReadOnly ConsumerCategoryId As String

            Public Sub New(partner As GPartner, contract As GPartnerContract, productIdValue As String, consumerCategoryIdValue As String, priceCategoryIdValue As String)
                PartnerCompanyCode = partner.CompanyCode.Value
                PartnerCode = partner.Code.Value
                ContractCompanyCode = contract.Contract_CompanyCode.Value
                ContractCode = contract.Contract_Code.Value

                ProductId = productIdValue
                PriceCategoryId = priceCategoryIdValue
                ConsumerCategoryId = consumerCategoryIdValue
            End Sub
        End Structure
    End Class
End Class
