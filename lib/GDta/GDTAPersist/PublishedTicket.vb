Namespace GDTAPersist

    ''' <summary>
    ''' A ticket published in the catalogue of a partner contract (table PublishedTicket), as the
    ''' web service reads it to book an order item, with its access control properties (table
    ''' PublishedProperty).
    ''' </summary>
    Public Class PublishedTicket

        Public CompanyCode As String = ""
        Public InternalRef As String = ""
        Public ProductId As String = ""
        Public ConsumerCategoryId As String = ""
        Public PriceCategoryId As String = ""
        Public ValidityCategoryId As String = ""
        Public IsControlled As Boolean
        Public Properties As New List(Of PublishedProperty)

        ''' <summary>
        ''' The ticket that the contract pc publishes for the product and categories; Nothing when
        ''' there is none. Its properties are always read.
        ''' </summary>
        Public Shared Function Retrieve(ByVal pc As GPartnerContract, ByVal ProductId As String, ByVal ConsumerCategoryId As String, ByVal PriceCategoryId As String, ByVal depth As PersistenceDepthEnum, ByVal mdb As GMDB) As PublishedTicket
            Dim rs As GMDBResultSet = Nothing
            If Not GGDta.Query(mdb, "SELECT CompanyCode, InternalRef, ValidityCategoryID, IsControlled FROM PublishedTicket WHERE Partner_CompanyCode=? AND Partner_Code=? AND " & _
                               "Contract_CompanyCode=? AND Contract_Code=? AND ProductID=? AND ConsumerCategoryID=? AND PriceCategoryID=?", rs, _
                               pc.Partner_CompanyCode.Value, pc.Partner_Code.Value, pc.Contract_CompanyCode.Value, pc.Contract_Code.Value, _
                               ProductId, ConsumerCategoryId, PriceCategoryId) OrElse rs.EOF Then Return Nothing
            Dim pt As New PublishedTicket
            pt.CompanyCode = GBString.ConvertFromSQL(GGDta.Col(rs, "CompanyCode"))
            pt.InternalRef = GBString.ConvertFromSQL(GGDta.Col(rs, "InternalRef"))
            pt.ProductId = ProductId
            pt.ConsumerCategoryId = ConsumerCategoryId
            pt.PriceCategoryId = PriceCategoryId
            pt.ValidityCategoryId = GBString.ConvertFromSQL(GGDta.Col(rs, "ValidityCategoryID"))
            pt.IsControlled = GBBoolean.ConvertFromSQL(GGDta.Col(rs, "IsControlled"))
            If Not GGDta.Query(mdb, "SELECT PKey, PValue FROM PublishedProperty WHERE PublishedTicket_CompanyCode=? AND PublishedTicket_InternalRef=? ORDER BY PKey", rs, pt.CompanyCode, pt.InternalRef) Then Return Nothing
            Do While Not rs.EOF
                pt.Properties.Add(New PublishedProperty(GBString.ConvertFromSQL(GGDta.Col(rs, "PKey")), GBString.ConvertFromSQL(GGDta.Col(rs, "PValue"))))
                rs.MoveNext()
            Loop
            Return pt
        End Function

    End Class

    Public Class PublishedProperty
        Public Key As String = ""
        Public Value As String = ""

        Public Sub New(ByVal Key As String, ByVal Value As String)
            Me.Key = Key
            Me.Value = Value
        End Sub
    End Class

End Namespace
