''' <summary>
''' A ticket published in the catalogue of a partner contract (table PublishedTicket): the G7
''' ticket and price group behind the product and categories that the catalogue names, which the
''' web service books.
''' </summary>
Public Class GPublishedTicket

    Public CompanyCode As New GBString
    Public InternalRef As New GBString
    Public Partner_CompanyCode As New GBString
    Public Partner_Code As New GBString
    Public Contract_CompanyCode As New GBString
    Public Contract_Code As New GBString
    Public ProductID As New GBString
    Public ConsumerCategoryID As New GBString
    Public PriceCategoryID As New GBString
    Public ProductCategoryID As New GBString
    Public ValidityCategoryID As New GBString
    Public TicketCompanyCode As New GBString
    Public TicketCode As New GBString
    Public TicketMinUnit As Short
    Public TicketUsage As Short
    Public PriceGroupCompanyCode As New GBString
    Public PriceGroupCode As New GBString
    Public IsControlled As New GBBoolean

    Public Function AddNew(ByVal WithTransaction As Boolean) As Boolean
        Return GGDta.Execute(GGDta.MDB, WithTransaction, New Object() { _
            "INSERT INTO PublishedTicket (CompanyCode, InternalRef, Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, " & _
            "ProductID, ConsumerCategoryID, PriceCategoryID, ProductCategoryID, ValidityCategoryID, TicketCompanyCode, TicketCode, TicketMinUnit, TicketUsage, " & _
            "PriceGroupCompanyCode, PriceGroupCode, IsControlled) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", _
            CompanyCode.Value, InternalRef.Value, Partner_CompanyCode.Value, Partner_Code.Value, Contract_CompanyCode.Value, Contract_Code.Value, _
            ProductID.Value, ConsumerCategoryID.Value, PriceCategoryID.Value, ProductCategoryID.Value, ValidityCategoryID.Value, TicketCompanyCode.Value, TicketCode.Value, _
            TicketMinUnit, TicketUsage, PriceGroupCompanyCode.Value, PriceGroupCode.Value, IsControlled.Value})
    End Function

End Class

''' <summary>
''' A property of the access control for a published controlled ticket (table PublishedProperty).
''' </summary>
Public Class GPublishedProperty

    Public PublishedTicket_CompanyCode As New GBString
    Public PublishedTicket_InternalRef As New GBString
    Public PKey As New GBString
    Public PValue As New GBString

    Public Function AddNew(ByVal WithTransaction As Boolean) As Boolean
        Return GGDta.Execute(GGDta.MDB, WithTransaction, New Object() { _
            "INSERT INTO PublishedProperty (PublishedTicket_CompanyCode, PublishedTicket_InternalRef, PKey, PValue) VALUES (?, ?, ?, ?)", _
            PublishedTicket_CompanyCode.Value, PublishedTicket_InternalRef.Value, PKey.Value, PValue.Value})
    End Function

End Class
