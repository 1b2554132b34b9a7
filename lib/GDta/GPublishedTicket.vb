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

    ''' <summary>
    ''' The ticket TicketCode (usage TicketUsage) of price group PriceGroupCode as published for the
    ''' contract of the partner.
    ''' </summary>
    Public Function Find(ByVal CompanyCode As GBString, ByVal Partner_CompanyCode As GBString, ByVal Partner_Code As GBString, ByVal Contract_CompanyCode As GBString, ByVal Contract_Code As GBString, _
                         ByVal TicketCompanyCode As GBString, ByVal TicketCode As GBString, ByVal TicketUsage As Short, ByVal PriceGroupCompanyCode As GBString, ByVal PriceGroupCode As GBString) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not GGDta.Query(GGDta.MDB, "SELECT CompanyCode, InternalRef, Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, ProductID, ConsumerCategoryID, PriceCategoryID, " & _
                           "ProductCategoryID, ValidityCategoryID, TicketCompanyCode, TicketCode, TicketMinUnit, TicketUsage, PriceGroupCompanyCode, PriceGroupCode, IsControlled FROM PublishedTicket " & _
                           "WHERE CompanyCode=? AND Partner_CompanyCode=? AND Partner_Code=? AND Contract_CompanyCode=? AND Contract_Code=? AND TicketCompanyCode=? AND TicketCode=? AND TicketUsage=? " & _
                           "AND PriceGroupCompanyCode=? AND PriceGroupCode=?", rs, CompanyCode.Value, Partner_CompanyCode.Value, Partner_Code.Value, Contract_CompanyCode.Value, Contract_Code.Value, _
                           TicketCompanyCode.Value, TicketCode.Value, TicketUsage, PriceGroupCompanyCode.Value, PriceGroupCode.Value) Then Return False
        If rs.EOF Then Return False
        Me.CompanyCode.SQLToVB(GGDta.Col(rs, "CompanyCode"))
        InternalRef.SQLToVB(GGDta.Col(rs, "InternalRef"))
        Me.Partner_CompanyCode.SQLToVB(GGDta.Col(rs, "Partner_CompanyCode"))
        Me.Partner_Code.SQLToVB(GGDta.Col(rs, "Partner_Code"))
        Me.Contract_CompanyCode.SQLToVB(GGDta.Col(rs, "Contract_CompanyCode"))
        Me.Contract_Code.SQLToVB(GGDta.Col(rs, "Contract_Code"))
        ProductID.SQLToVB(GGDta.Col(rs, "ProductID"))
        ConsumerCategoryID.SQLToVB(GGDta.Col(rs, "ConsumerCategoryID"))
        PriceCategoryID.SQLToVB(GGDta.Col(rs, "PriceCategoryID"))
        ProductCategoryID.SQLToVB(GGDta.Col(rs, "ProductCategoryID"))
        ValidityCategoryID.SQLToVB(GGDta.Col(rs, "ValidityCategoryID"))
        Me.TicketCompanyCode.SQLToVB(GGDta.Col(rs, "TicketCompanyCode"))
        Me.TicketCode.SQLToVB(GGDta.Col(rs, "TicketCode"))
        TicketMinUnit = CShort(GGDta.Col(rs, "TicketMinUnit"))
        Me.TicketUsage = CShort(GGDta.Col(rs, "TicketUsage"))
        Me.PriceGroupCompanyCode.SQLToVB(GGDta.Col(rs, "PriceGroupCompanyCode"))
        Me.PriceGroupCode.SQLToVB(GGDta.Col(rs, "PriceGroupCode"))
        IsControlled.SQLToVB(GGDta.Col(rs, "IsControlled"))
        rs.Close()
        Return True
    End Function

    Friend Const Columns As String = "CompanyCode, InternalRef, Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, ProductID, ConsumerCategoryID, PriceCategoryID, " & _
        "ProductCategoryID, ValidityCategoryID, TicketCompanyCode, TicketCode, TicketMinUnit, TicketUsage, PriceGroupCompanyCode, PriceGroupCode, IsControlled"

    Friend Sub Read(ByVal rs As GMDBResultSet)
        CompanyCode.SQLToVB(GGDta.Col(rs, "CompanyCode"))
        InternalRef.SQLToVB(GGDta.Col(rs, "InternalRef"))
        Partner_CompanyCode.SQLToVB(GGDta.Col(rs, "Partner_CompanyCode"))
        Partner_Code.SQLToVB(GGDta.Col(rs, "Partner_Code"))
        Contract_CompanyCode.SQLToVB(GGDta.Col(rs, "Contract_CompanyCode"))
        Contract_Code.SQLToVB(GGDta.Col(rs, "Contract_Code"))
        ProductID.SQLToVB(GGDta.Col(rs, "ProductID"))
        ConsumerCategoryID.SQLToVB(GGDta.Col(rs, "ConsumerCategoryID"))
        PriceCategoryID.SQLToVB(GGDta.Col(rs, "PriceCategoryID"))
        ProductCategoryID.SQLToVB(GGDta.Col(rs, "ProductCategoryID"))
        ValidityCategoryID.SQLToVB(GGDta.Col(rs, "ValidityCategoryID"))
        TicketCompanyCode.SQLToVB(GGDta.Col(rs, "TicketCompanyCode"))
        TicketCode.SQLToVB(GGDta.Col(rs, "TicketCode"))
        TicketMinUnit = CShort(GGDta.Col(rs, "TicketMinUnit"))
        TicketUsage = CShort(GGDta.Col(rs, "TicketUsage"))
        PriceGroupCompanyCode.SQLToVB(GGDta.Col(rs, "PriceGroupCompanyCode"))
        PriceGroupCode.SQLToVB(GGDta.Col(rs, "PriceGroupCode"))
        IsControlled.SQLToVB(GGDta.Col(rs, "IsControlled"))
    End Sub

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

    ''' <summary>The property PKey of a published ticket; False when it has none.</summary>
    Public Function Find(ByVal CompanyCode As GBString, ByVal InternalRef As GBString, ByVal PKey As GBString) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not GGDta.Query(GGDta.MDB, "SELECT PValue FROM PublishedProperty WHERE PublishedTicket_CompanyCode=? AND PublishedTicket_InternalRef=? AND PKey=?", rs, _
                           CompanyCode.Value, InternalRef.Value, PKey.Value) OrElse rs.EOF Then Return False
        PublishedTicket_CompanyCode.Value = CompanyCode.Value
        PublishedTicket_InternalRef.Value = InternalRef.Value
        Me.PKey.Value = PKey.Value
        PValue.SQLToVB(GGDta.Col(rs, "PValue"))
        rs.Close()
        Return True
    End Function

End Class

''' <summary>
''' A web cash desk of the 370 access control (table WebCashDesk370): the client id that the
''' access control knows the bookings of a domain (ContractorId) under.
''' </summary>
Public Class G370WebCashDesk

    Public CompanyCode As New GBString
    Public ContractorId As Integer
    Public ClientID As New GBString

    ''' <summary>The first web cash desk of the domain; False when it has none.</summary>
    Public Function Find(ByVal CompanyCode As GBString, ByVal ContractorId As Integer) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not GGDta.Query(GGDta.MDB, "SELECT TOP 1 ClientID FROM WebCashDesk370 WHERE CompanyCode=? AND ContractorId=? ORDER BY TicketSellerId", rs, CompanyCode.Value, ContractorId) OrElse rs.EOF Then Return False
        Me.CompanyCode.Value = CompanyCode.Value
        Me.ContractorId = ContractorId
        ClientID.SQLToVB(GGDta.Col(rs, "ClientID"))
        rs.Close()
        Return True
    End Function

End Class
