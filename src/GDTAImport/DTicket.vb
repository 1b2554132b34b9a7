' Extends the GTicket record with import-side external references, a price group key, an ordered
' list of attribute references and linked additional products, and provides a field-by-field copy.
' Clone builds a new DTicket and transfers each inherited field it names by assigning .Value from
' one wrapper into the other, while the plain fields declared here are assigned directly. Both
' collections start empty on every new instance, so Clone fills them by appending. Attributes are
' rebuilt as new ProductAttribute objects, while linked items are added as they are.
Imports GData
Imports GBasic

Class DTicket
    Inherits GTicket

    ''' <summary>
    ''' These external references and price group keys are plain strings rather than value wrappers,
    ''' so Clone assigns them directly instead of through .Value.
    ''' </summary>
    Public Product_ExternalRef As String
    Public Consumer_ExternalRef As String
    Public Validity_ExternalRef As String
    Public PriceGroup_ExternalRef As String
    Public PriceGroup_Code As String
    Public PriceGroup_CompanyCode As String
    ''' <summary>
    ''' Created with the instance, so it is never Nothing on a new DTicket; each entry pairs an
    ''' Order with a Reference wrapper.
    ''' </summary>
    Public MI_ExternalRefs As New GGenericCollection(Of ProductAttribute)
    Public LinkedTickets As New GGenericCollection(Of GWSDTACommon.AdditionalProductItem)

    ''' <summary>
    ''' Any inherited member not listed below keeps whatever a new DTicket starts with. A field
    ''' added to GTicket or to this class is only carried over once a line for it is added here.
    ''' </summary>
    Public Function Clone() As DTicket
        Dim MyReturn As New DTicket
        With MyReturn
            ' Wrapper fields are copied by assigning the source .Value into the clone's wrapper
            ' rather than by replacing the wrapper object itself.
            .B2CRequired.Value = B2CRequired.Value
            .Calendar_Code.Value = Calendar_Code.Value
            .Calendar_CompanyCode.Value = Calendar_CompanyCode.Value
            .Calendar_Type.Value = Calendar_Type.Value
            .CDuplicate.Value = CDuplicate.Value
            .Code.Value = Code.Value
            .CompanyCode.Value = CompanyCode.Value
            .Consumer_ExternalRef = Consumer_ExternalRef
            .CRetraining.Value = CRetraining.Value
            .CRetrainingType = CRetrainingType
            .CSupport_Code.Value = CSupport_Code.Value
            .CSupport_CompanyCode.Value = CSupport_CompanyCode.Value
            .CustomerType_Code.Value = CustomerType_Code.Value
            .CustomerType_CompanyCode.Value = CustomerType_CompanyCode.Value
            .CVariableSupport.Value = CVariableSupport.Value
            .DefaultPrice.Value = DefaultPrice.Value
            .DepositAllowed.Value = DepositAllowed.Value
            .Discount.Value = Discount.Value
            .Duplicate.Value = Duplicate.Value
            .DuplicatePrintingFormat_Code.Value = DuplicatePrintingFormat_Code.Value
            .DuplicatePrintingFormat_CompanyCode.Value = DuplicatePrintingFormat_CompanyCode.Value
            .Duration.Value = Duration.Value
            .DurationUnit = DurationUnit
            .EndSeason.Value = EndSeason.Value
            .ExternalRef.Value = ExternalRef.Value
            .Label.Value = Label.Value
            .LinkedCancelable.Value = LinkedCancelable.Value
            ' Linked items are appended as they are, not rebuilt, unlike the attributes below; the
            ' source order is kept.
            For Each MyItem As GWSDTACommon.AdditionalProductItem In LinkedTickets
                .LinkedTickets.Add(MyItem)
            Next
            .MaxUnit = MaxUnit
            For Each MyItem As ProductAttribute In MI_ExternalRefs
                ' Each attribute is recreated with its own Reference wrapper, so changing Order or
                ' Reference on the clone's entry leaves the source's entry untouched; the list
                ' order is kept.
                Dim NewItem As New ProductAttribute
                NewItem.Order = MyItem.Order
                NewItem.Reference.Value = MyItem.Reference.Value
                .MI_ExternalRefs.Add(NewItem)
            Next
            .MinUnit = MinUnit
            .OnePrinting.Value = OnePrinting.Value
            .PaylaterContractOver_Code.Value = PaylaterContractOver_Code.Value
            .PaylaterContractOver_CompanyCode.Value = PaylaterContractOver_CompanyCode.Value
            .PaylaterContractOver_Type = PaylaterContractOver_Type
            .PaylaterContractRefund_Code.Value = PaylaterContractRefund_Code.Value
            .PaylaterContractRefund_CompanyCode.Value = PaylaterContractRefund_CompanyCode.Value
            .PaylaterContractRefund_Type = PaylaterContractRefund_Type
            .PermissionNumberOfUnits.Value = PermissionNumberOfUnits.Value
            .PermissionType = PermissionType
            .PriceGroup_Code = PriceGroup_Code
            .PriceGroup_CompanyCode = PriceGroup_CompanyCode
            .PriceGroup_ExternalRef = PriceGroup_ExternalRef
            .PriceMode = PriceMode

            .Printable.Value = Printable.Value
            .Product_ExternalRef = Product_ExternalRef
            .ProductType_Code.Value = ProductType_Code.Value
            .ProductType_CompanyCode.Value = ProductType_CompanyCode.Value
            .ProrataPrice.Value = ProrataPrice.Value
            .RefundTicket_Code.Value = RefundTicket_Code.Value
            .RefundTicket_CompanyCode.Value = RefundTicket_CompanyCode.Value
            .RefundTicket_MinUnit.Value = RefundTicket_MinUnit.Value
            .ReloadGroupTicket_Code.Value = ReloadGroupTicket_Code.Value
            .ReloadGroupTicket_CompanyCode.Value = ReloadGroupTicket_CompanyCode.Value
            .SaleValidityRule = SaleValidityRule
            .Status = Status
            .Support_Code.Value = Support_Code.Value
            .Support_CompanyCode.Value = Support_CompanyCode.Value
            .Tax_CompanyCode.Value = Tax_CompanyCode.Value
            .TaxCode.Value = TaxCode.Value
            .TType = TType
            .Unit_Code.Value = Unit_Code.Value
            .Unit_CompanyCode.Value = Unit_CompanyCode.Value
            .Valid.Value = Valid.Value
            .Validity_ExternalRef = Validity_ExternalRef
            .ValidityDate.Value = ValidityDate.Value
            .ValidityDateType = ValidityDateType
            .VariableSupport.Value = VariableSupport.Value
            .WithoutUsage.Value = WithoutUsage.Value
        End With
        Return MyReturn
    End Function

End Class
