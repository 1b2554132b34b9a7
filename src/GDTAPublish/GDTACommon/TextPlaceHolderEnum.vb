' Lists the placeholders that catalog text templates can name, as an integer enum bound to the
' catalog XML namespace for serialization. Members run from 0 to 94 without gaps and fall into
' groups: product and order fields, payment and cashier data, B2B and then B2C customer details,
' and permission and data-carrier details, followed by assorted fields. XmlSerializer emits the
' member names, so those are what appear in XML, while a cast to Integer yields the numbers.
Imports GDTAPublish
Namespace Global.GWSDTACommon
    <Serializable(), _
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.1"), _
     System.Xml.Serialization.XmlType(Namespace:="http://www.vendor.example/contractor/dtaservice/v9_1/catalog")> _
    Public Enum TextPlaceHolderEnum As Integer
        ''' <summary>
        ''' ProductName is zero, so it is also the value of any unassigned TextPlaceHolderEnum
        ''' field.
        ''' </summary>
        ProductName = 0
        PackageName = 1
        ProductTaxRate = 2
        ProductCategory = 3
        ValidityCategory = 4
        OrderItemPrice = 5
        OrderItemUnitPrice = 6
        OrderDate = 7
        OrderLineDiscount = 8
        OrderConsumerCategory = 9
        OrderPriceCategory = 10
        OrderTransactionNumber = 11
        OrderTotalPrice = 12
        PaymentType = 13
        CurrencyCode = 14
        CurrencySymbol = 15
        CashierNumber = 16
        CashierName = 17
        CashDeskNumber = 18
        CashDeskName = 19
        TicketSellerName = 20
        ''' <summary>
        ''' B2B fields span 21 to 34, and B2C fields follow from 35 to 54. Inserting a member before
        ''' the end shifts every later number and changes any value already stored or cast as
        ''' Integer.
        ''' </summary>
        B2BIdentifier = 21
        B2BSalutation = 22
        B2BName = 23
        B2BAdditionalName = 24
        B2BAbbreviation = 25
        B2BAddress1stLine = 26
        B2BAddress2ndLine = 27
        B2BAddress3rdLine = 28
        B2BAddress4thLine = 29
        B2BCity = 30
        B2BZipCode = 31
        B2BCountryCode = 32
        B2BRegionName = 33
        B2BUID = 34
        B2CIdentifier = 35
        B2CSalutation = 36
        B2CTitle = 37
        B2CFirstName = 38
        B2CAdditionalFirstName = 39
        B2CLastName = 40
        B2CAdditionalLastName = 41
        B2CMiddleName = 42
        B2CAbbreviation = 43
        B2CGender = 44
        B2CBirthDate = 45
        B2CNationality = 46
        B2CAddress1stLine = 47
        B2CAddress2ndLine = 48
        B2CAddress3rdLine = 49
        B2CAddress4thLine = 50
        B2CCity = 51
        B2CZipCode = 52
        B2CCountryCode = 53
        B2CRegionName = 54
        ''' <summary>
        ''' Permission fields occupy 55 to 60, and data-carrier fields follow at 61 to 64.
        ''' </summary>
        PermissionSerialNumber = 55
        PermissionLocation = 56
        PermissionValidFrom = 57
        PermissionValidTo = 58
        PermissionExpiryDate = 59
        PermissionIssueTime = 60
        DataCarrierSerialNumber = 61
        DataCarrierChipId = 62
        DataCarrierLuhnNumber = 63
        DataCarrierNumber = 64
        UserDefinedText = 65
        Barcode = 66
        ForeignCurrency1 = 67
        ForeignCurrency2 = 68
        ExpiryYearMinus1 = 69
        UnitPriceTaxAmount = 70
        CashDeskCardText = 71
        OrderItemUnitPriceReplacement = 72
        TicketProductionSerialNumber = 73
        CreditNoteAmount = 74
        PIN = 75
        ArticleGroupName = 76
        ArticleGroupPrice = 77
        PaymentBarcode = 78
        Identification = 79
        ValidatedPrice = 80
        ValidatedTaxRate = 81
        ValidatedTaxAmount = 82
        NameWithNumberAndSellingUnit = 83
        ShortVersion = 84
        ShortVersionUseRuleWithSellingUnit = 85
        PartNumber = 86
        DeliveryDate = 87
        DeliveryEndDate = 88
        KeyCardFormat = 89
        KeyCardFormatCodeSupplier = 90
        KeyCardFormatCodeUMR = 91
        KeyCardFormatCodeItem = 92
        GenericUssCode3 = 93
        SupplierCode = 94
    End Enum
End Namespace
