' Models the tickets, price groups, linked tickets and extra info gathered while products are
' published. GTmpTicket derives the product, category, validity and tax keys from its own codes
' and usage count, and decides whether it is a ticket product or merchandise. GTmpTicketPriceGroup
' joins one ticket with one price group and turns the pair into a product filter or a
' published-ticket record for a partner contract. GTmpLinkedTicket marks a ticket attached to
' another. GTmpPriceGroup, GTmpMoreInfo and GTmpInfoList add keys in "company-code" form.
Imports GBasic
Imports GSDControl

''' <summary>
''' Pairs a print mask identifier with a media identifier.
''' </summary>
Friend Class GPrintmaskMapId
    Public PrintMaskId As String
    Public MediaId As String
End Class
Friend Class GTmpTicketPriceGroup
    Public Ticket As GTmpTicket
    Public PriceGroup As GTmpPriceGroup
    Public PricePeriodList As New MPricing.GPricePeriodList
    Public LinkedTicketList As New GGenericCollection(Of GTmpLinkedTicket)
    Public MoreInfoList As New GGenericCollection(Of GTmpMoreInfo)

    ''' <summary>
    ''' These collections start empty and are filled by the caller after construction.
    ''' </summary>
    Public PermissionProperties As New GCollectionDTAProperty
    Public PrintAttributes As New GGenericCollection(Of String)
    Public SalePrintMaskIds As New GGenericCollection(Of GPrintmaskMapId)
    Public CancelPrintMaskIds As New GGenericCollection(Of GPrintmaskMapId)
    Public Sub New(ByVal Ticket As GTmpTicket, ByVal PriceGroup As GTmpPriceGroup)
        Me.Ticket = Ticket
        Me.PriceGroup = PriceGroup
    End Sub

    ''' <summary>
    ''' Ticket must be set, because its Usage is read here. The contract customer is a new, empty
    ''' object, so the filter is not tied to any particular customer.
    ''' </summary>
    Public Function GetProductFilter() As GProductFilter
        Dim pf As New GProductFilter
        pf.Ticket = Ticket
        pf.PriceGroup = PriceGroup
        pf.TicketUsage = Ticket.Usage
        pf.ContractCustomer = New GData.GContractCustomer
        Return pf
    End Function


    Public Function GetPublishedTicket(ByVal pc As GDta.GPartnerContract, ByVal pv As GProductView) As GDta.GPublishedTicket
        Dim pt As New GDta.GPublishedTicket
        With pt
            ' The record's own company code comes from the partner, not from the ticket.
            .CompanyCode.Value = pc.Partner_CompanyCode.Value
            ' Each call creates a new GUID, so publishing the same pair twice gives two records
            ' with different internal references.
            .InternalRef.Value = Guid.NewGuid.ToString()
            .Partner_CompanyCode.Value = pc.Partner_CompanyCode.Value
            .Partner_Code.Value = pc.Partner_Code.Value
            .Contract_CompanyCode.Value = pc.Contract_CompanyCode.Value
            .Contract_Code.Value = pc.Contract_Code.Value
            .ProductID.Value = Ticket.GetProductKey().GetKey()
            .ConsumerCategoryID.Value = Ticket.GetConsumerCategoryKey().GetKey()
            .PriceCategoryID.Value = PriceGroup.GetKey()
            ' Passing the view lets a controlled ticket take its duration from the view; see
            ' GetValidityCategoryKey.
            .ProductCategoryID.Value = Ticket.GetProductCategoryKey(pv).GetKey()
            ' Merchandise has no validity category, so for merchandise ValidityCategoryID keeps
            ' whatever value a new GPublishedTicket starts with.
            If Ticket.GetObjectType <> GGlobal.EProductObjectType.Merchandize Then
                .ValidityCategoryID.Value = Ticket.GetValidityCategoryKey(pv).GetKey()
            End If
            .TicketCompanyCode.Value = Ticket.CompanyCode.Value
            .TicketCode.Value = Ticket.Code.Value
            .TicketMinUnit = Ticket.MinUnit
            .TicketUsage = Ticket.Usage
            .PriceGroupCompanyCode.Value = PriceGroup.CompanyCode.Value
            .PriceGroupCode.Value = PriceGroup.Code.Value
            .IsControlled.Value = Ticket.IsControlled
        End With

        Return pt
    End Function

    ''' <summary>
    ''' Example: ticket key "C1-T52" and price group key "C1-PG" give "C1-T52-C1-PG".
    ''' </summary>
    Public Function GetKey() As String
        Return Ticket.GetKey() + "-" + PriceGroup.GetKey()
    End Function

End Class


Friend Class GTmpMoreInfo
    Inherits GData.GMoreInfo
    Public SortOrder As ULong = 0
    Public Sub New()

    End Sub

    Public Function GetKey() As String
        Return CompanyCode.Value + "-" + Code.Value
    End Function
End Class

Friend Class GTmpInfoList
    Inherits GData.GInfoList
    Public Sub New()

    End Sub

    Public Function GetKey() As String
        Return CompanyCode.Value + "-" + Code.Value
    End Function
End Class
Friend Class GTmpTicket
    Inherits GData.GTicket
    ''' <summary>
    ''' Usage is appended to the code in every key this ticket builds, so the same ticket with
    ''' different usages gets different keys.
    ''' </summary>
    Public Usage As Int16
    Public IsControlled As Boolean = False
    Public Overridable ReadOnly Property IsLinkedTicket() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Function GetProductKey() As GTmpKey

        Dim kc As GTmpKey
        ' Usage is concatenated directly onto the code: code "T5" with usage 2 becomes "T52".
        kc = New GTmpKey(Me.CompanyCode.Value, Me.Code.Value & Usage)


        Return kc
    End Function


    Public Function GetObjectType() As GGlobal.EProductObjectType
        ' A ticket that is controlled, printable, or has a validity mode other than unit is a
        ' ticket product. Only a ticket that is uncontrolled, not printable and unit-based is
        ' merchandise. Because Or does not short-circuit, Printable is read even when IsControlled
        ' is True.
        If Me.IsControlled Or Me.Printable.Value Or (Me.ValidityDateType <> GData.GDeclaration.EValidityDateMode.EVDMUnit) Then
            Return GGlobal.EProductObjectType.TicketProduct
        Else
            Return GGlobal.EProductObjectType.Merchandize
        End If
    End Function

    Public ReadOnly Property IsPaperTicket As Boolean
        Get
            ' True for a ticket product that is not controlled, meaning one that is printable or
            ' date-based.
            Return GetObjectType() = GGlobal.EProductObjectType.TicketProduct And Not Me.IsControlled
        End Get
    End Property

    Public Function GetProductCategoryKey(ByVal pv As GSDControl.GProductView) As GTmpKeyProductCategory
        Dim s As String
        Dim productTypeKey As New GTmpKey(Me.ProductType_CompanyCode.Value, Me.ProductType_Code.Value)
        ' A ticket product uses the product type code alone and carries no validity category.
        ' Merchandise folds the unit and usage into the code and attaches its validity category.
        If GetObjectType() <> GGlobal.EProductObjectType.Merchandize Then
            Return New GTmpKeyProductCategory(Me.CompanyCode.Value, Me.ProductType_Code.Value, productTypeKey, Nothing)
        Else
            ' Example: product type "PT", unit "U" and usage 2 give the code "PT-U2".
            s = Me.ProductType_Code.Value + "-" + Me.Unit_Code.Value + Me.Usage.ToString()
            Return New GTmpKeyProductCategory(Me.CompanyCode.Value, s, productTypeKey, GetValidityCategoryKey(pv))
        End If

    End Function

    Public Function GetConsumerCategoryKey() As GTmpKey

        Return New GTmpKey(Me.CompanyCode.Value, Me.CustomerType_Code.Value)

    End Function

    Public Function GetValidityCategoryKey(ByVal pv As GSDControl.GProductView) As GTmpKeyValidityCategory

        ' A controlled ticket takes its duration and duration type from the product view when one
        ' is given. Otherwise the usage count doubles as the duration, with no law control.
        ' Example: usage 3 without a view gives duration 3 and cNolaw. Both paths produce the same
        ' key string, because GetKey leaves the duration out.
        If Me.IsControlled And Not pv Is Nothing Then
            Return New GTmpKeyValidityCategory(Me.CompanyCode.Value, Me.Unit_Code.Value, Me.Usage, pv.Duration, pv.DurationType)

        Else
            Return New GTmpKeyValidityCategory(Me.CompanyCode.Value, Me.Unit_Code.Value, Me.Usage, Me.Usage, GSDControl.GDeclaration.ELawControl.cNolaw)
        End If

    End Function

    Public Function GetTaxKey() As GTmpKey

        ' The tax key uses the tax's own company code, which can differ from the ticket's.
        Return New GTmpKey(Me.Tax_CompanyCode.Value, Me.TaxCode.Value)

    End Function

    Public Function GetKey() As String
        ' Same format as the product key with the company prepended: company "C1", code "T5" and
        ' usage 2 give "C1-T52".
        Return CompanyCode.Value + "-" + Code.Value & Usage
    End Function
End Class
Friend Class GTmpLinkedTicket
    Inherits GTmpTicket
    ''' <summary>
    ''' How the linked ticket is attached, set through the three-argument constructor.
    ''' </summary>
    Public lOptional As GData.GDeclaration.ELinkTicketType
    Public HasMoreInfo As Boolean
    Public IssueOnSameTicket As Boolean
    ''' <summary>
    ''' LinkedQuantity is not set by either constructor and starts at zero.
    ''' </summary>
    Public LinkedQuantity As Int16

    Public Overrides ReadOnly Property IsLinkedTicket() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' A parameterless constructor for serialization; it leaves all link fields at their defaults.
    ''' </summary>
    Public Sub New()
        'constructor without param for serialization
    End Sub

    Public Sub New(ByVal lOptional As GData.GDeclaration.ELinkTicketType, ByVal HasMoreInfo As Boolean, ByVal IssueOnSameTicket As Boolean)
        Me.HasMoreInfo = HasMoreInfo
        Me.IssueOnSameTicket = IssueOnSameTicket
        Me.lOptional = lOptional
    End Sub

    Public LPrintAttributes As New GGenericCollection(Of String)
    Public LPrintMaskIds As New GGenericCollection(Of GPrintmaskMapId)
End Class

Friend Class GTmpPriceGroup
    Inherits GData.GPriceGroup

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Reuses the price group's own company and code, so the price category key matches GetKey.
    ''' </summary>
    Public Function GetPriceCategory() As GTmpKey
        Return New GTmpKey(Me.CompanyCode.Value, Me.Code.Value)
    End Function


    Public Function GetKey() As String
        Return CompanyCode.Value + "-" + Code.Value
    End Function

End Class
