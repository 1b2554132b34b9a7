Imports GBasic

Namespace GACDTA

    ''' <summary>
    ''' A catalogue that a contractor offers to the company (table ContractorCatalogue): its name,
    ''' whether it is sold, and the version of the last import.
    ''' </summary>
    Public Class GContractorCatalogue
        Public CompanyCode As New GBString
        Public ContractorId As New GBString
        Public CatalogId As New GBString
        Public Name As New GBString
        Public SaleEnabled As New GBBoolean
        Public CatalogVersion As New GBString

        Public Sub New()
        End Sub

        Public Sub New(ByVal CompanyCode As String, ByVal ContractorId As String, ByVal CatalogId As String, ByVal Name As String, ByVal SaleEnabled As Boolean, ByVal CatalogVersion As String)
            Me.CompanyCode.Value = CompanyCode
            Me.ContractorId.Value = ContractorId
            Me.CatalogId.Value = CatalogId
            Me.Name.Value = Name
            Me.SaleEnabled.Value = SaleEnabled
            Me.CatalogVersion.Value = CatalogVersion
        End Sub

        Private Const Columns As String = "CompanyCode, ContractorId, CatalogId, Name, SaleEnabled, CatalogVersion"

        ''' <summary>The catalogue CatalogId of the company, Nothing when there is none.</summary>
        Public Shared Function GetContractor(ByVal CompanyCode As GBString, ByVal CatalogId As GBString) As GContractorCatalogue
            Dim list As List(Of GContractorCatalogue) = Read(" WHERE CompanyCode=? AND CatalogId=?", CompanyCode.Value, CatalogId.Value)
            If list Is Nothing OrElse list.Count = 0 Then Return Nothing
            Return list(0)
        End Function

        ''' <summary>All catalogues of the company, Nothing when the database can't be read.</summary>
        Public Shared Function GetAllContractors(ByVal CompanyCode As GBString) As List(Of GContractorCatalogue)
            Return Read(" WHERE CompanyCode=? ORDER BY CatalogId", CompanyCode.Value)
        End Function

        Private Shared Function Read(ByVal Where As String, ByVal ParamArray Values() As Object) As List(Of GContractorCatalogue)
            Dim rs As GMDBResultSet = Nothing
            If Not GGACDTA.Query("SELECT " & Columns & " FROM ContractorCatalogue" & Where, rs, Values) Then Return Nothing
            Dim list As New List(Of GContractorCatalogue)
            Do While Not rs.EOF
                list.Add(New GContractorCatalogue(GGACDTA.Col(rs, "CompanyCode"), GGACDTA.Col(rs, "ContractorId"), GGACDTA.Col(rs, "CatalogId"), _
                                                  GGACDTA.Col(rs, "Name"), Val(GGACDTA.Col(rs, "SaleEnabled")) <> 0, GGACDTA.Col(rs, "CatalogVersion")))
                rs.MoveNext()
            Loop
            Return list
        End Function

        Public Function AddNew() As Boolean
            Return GGACDTA.Execute("INSERT INTO ContractorCatalogue (" & Columns & ") VALUES (?, ?, ?, ?, ?, ?)", CompanyCode.Value, ContractorId.Value, CatalogId.Value, _
                                   Name.Value, If(SaleEnabled.Value, 1, 0), CatalogVersion.Value)
        End Function

        Public Function Update() As Boolean
            Return GGACDTA.Execute("UPDATE ContractorCatalogue SET ContractorId=?, Name=?, SaleEnabled=?, CatalogVersion=? WHERE CompanyCode=? AND CatalogId=?", _
                                   ContractorId.Value, Name.Value, If(SaleEnabled.Value, 1, 0), CatalogVersion.Value, CompanyCode.Value, CatalogId.Value)
        End Function
    End Class

    ''' <summary>
    ''' A fixed attribute of a catalogue product (table TicketAttributes), per consumer and price
    ''' category (empty for all): its attribute type, key, value as text and more-info type. The
    ''' import writes them; the cash desk sends them with the order items.
    ''' </summary>
    Public Class GTicketAttributes
        Public CatalogId As New GBString
        Public ProductId As New GBString
        Public Key As New GBString
        Public ConsumerCategoryId As New GBString
        Public PriceCategoryId As New GBString
        Public AttributeTypeId As New GBString
        Public StrValue As New GBString
        Public type As GData.GDeclaration.EMoreInfoType

        Private Const Columns As String = "CatalogId, ProductId, AttrKey, ConsumerCategoryId, PriceCategoryId, AttributeTypeId, StrValue, MIType"

        Public Sub New()
        End Sub

        Public Sub New(ByVal CatalogId As String, ByVal ProductId As String, ByVal Key As String, ByVal ConsumerCategoryId As String, ByVal PriceCategoryId As String)
            Me.CatalogId.Value = CatalogId
            Me.ProductId.Value = ProductId
            Me.Key.Value = Key
            Me.ConsumerCategoryId.Value = If(ConsumerCategoryId, "")
            Me.PriceCategoryId.Value = If(PriceCategoryId, "")
        End Sub

        Public Function AddNew() As Boolean
            Return GGACDTA.Execute("INSERT INTO TicketAttributes (" & Columns & ") VALUES (?, ?, ?, ?, ?, ?, ?, ?)", CatalogId.Value, ProductId.Value, Key.Value, _
                                   ConsumerCategoryId.Value, PriceCategoryId.Value, AttributeTypeId.Value, StrValue.Value, CInt(type))
        End Function

        ''' <summary>Reads the stored attribute of this catalogue, product, key and categories.</summary>
        Public Function Find() As Boolean
            Dim list As List(Of GTicketAttributes) = Read(" WHERE CatalogId=? AND ProductId=? AND AttrKey=? AND ConsumerCategoryId=? AND PriceCategoryId=?", _
                                                          CatalogId.Value, ProductId.Value, Key.Value, ConsumerCategoryId.Value, PriceCategoryId.Value)
            If list Is Nothing OrElse list.Count = 0 Then Return False
            AttributeTypeId.Value = list(0).AttributeTypeId.Value
            StrValue.Value = list(0).StrValue.Value
            type = list(0).type
            Return True
        End Function

        Public Shared Function DeleteAll(ByVal CatalogId As String) As Boolean
            Return GGACDTA.Execute("DELETE FROM TicketAttributes WHERE CatalogId=?", CatalogId)
        End Function

        ''' <summary>
        ''' The attributes of a product that hold for the consumer and price category: those stored
        ''' for them and those stored for all (empty category).
        ''' </summary>
        Public Shared Function GetAllAttributes(ByVal CatalogId As String, ByVal ProductId As String, ByVal ConsumerCategoryId As String, ByVal PriceCategoryId As String) As List(Of GTicketAttributes)
            Dim list As List(Of GTicketAttributes) = Read(" WHERE CatalogId=? AND ProductId=? AND (ConsumerCategoryId=? OR ConsumerCategoryId='') AND (PriceCategoryId=? OR PriceCategoryId='')", _
                                                          CatalogId, ProductId, If(ConsumerCategoryId, ""), If(PriceCategoryId, ""))
            If list Is Nothing Then Return New List(Of GTicketAttributes)
            Return list
        End Function

        Private Shared Function Read(ByVal Where As String, ByVal ParamArray Values() As Object) As List(Of GTicketAttributes)
            Dim rs As GMDBResultSet = Nothing
            If Not GGACDTA.Query("SELECT " & Columns & " FROM TicketAttributes" & Where, rs, Values) Then Return Nothing
            Dim list As New List(Of GTicketAttributes)
            Do While Not rs.EOF
                Dim a As New GTicketAttributes(GGACDTA.Col(rs, "CatalogId"), GGACDTA.Col(rs, "ProductId"), GGACDTA.Col(rs, "AttrKey"), _
                                               GGACDTA.Col(rs, "ConsumerCategoryId"), GGACDTA.Col(rs, "PriceCategoryId"))
                a.AttributeTypeId.Value = GGACDTA.Col(rs, "AttributeTypeId")
                a.StrValue.Value = GGACDTA.Col(rs, "StrValue")
                a.type = CType(Val(GGACDTA.Col(rs, "MIType")), GData.GDeclaration.EMoreInfoType)
                list.Add(a)
                rs.MoveNext()
            Loop
            Return list
        End Function
    End Class

End Namespace
