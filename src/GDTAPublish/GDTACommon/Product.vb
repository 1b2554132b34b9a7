' Abstract base holding data shared by every kind of product: id, localized name and description,
' accounting and tax references, category ids, calculation settings, attribute map and price maps.
' It also has an optional sort order and nature. XmlInclude registers four subclasses, so
' Product-typed entries such as those in Catalog.Products are written and read with xsi:type
' naming the concrete class. Tax and category references are stored only as id strings and are not
' resolved here. SortOrder and Nature are written only when their Specified flags are True.
Imports System.Xml.Serialization

Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog"), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(ValidationProduct)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(PackageProduct)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(MerchandizeProduct)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(TicketProduct))> _
Partial Public MustInherit Class Product

    Private idField As String

    Private nameField() As LocalizedText

    Private descriptionField() As LocalizedText

    Private isAdditionalProductOnlyField As Boolean

    Private accountNumberField As String

    Private taxRateIdField As String

    Private automaticReceiptField As Boolean

    Private productCategoryIdField As String

    Private consumerCategoryIdsField() As String

    Private priceCategoryIdsField() As String

    Private calculationSettingsField() As CalculationSetting

    Private attributesField() As AttributeMapItem

    Private priceMapsField() As PriceMap

    Private sortOrderField As ULong

    Private sortOrderFieldSpecified As Boolean

    Private natureField As ProductNatureEnum

    Private natureFieldSpecified As Boolean

    Public Property Id() As String
        Get
            Return Me.idField
        End Get
        Set(ByVal value As String)
            Me.idField = value
        End Set
    End Property

    ''' <summary>
    ''' Written as a wrapper of LocalizedText items in the common namespace. Nothing entries are
    ''' skipped, and a Nothing array leaves the element out; Description below behaves the same way.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
    Public Property Name() As LocalizedText()
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As LocalizedText())
            Me.nameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
    Public Property Description() As LocalizedText()
        Get
            Return Me.descriptionField
        End Get
        Set(ByVal value As LocalizedText())
            Me.descriptionField = value
        End Set
    End Property

    ''' <summary>
    ''' Booleans without Specified companions, such as this one and AutomaticReceipt, are always
    ''' written, as false by default.
    ''' </summary>
    Public Property IsAdditionalProductOnly() As Boolean
        Get
            Return Me.isAdditionalProductOnlyField
        End Get
        Set(ByVal value As Boolean)
            Me.isAdditionalProductOnlyField = value
        End Set
    End Property

    Public Property AccountNumber() As String
        Get
            Return Me.accountNumberField
        End Get
        Set(ByVal value As String)
            Me.accountNumberField = value
        End Set
    End Property

    ''' <summary>
    ''' Only an id string; nothing here looks it up in Catalog.TaxRates or checks that it exists.
    ''' ProductCategoryId works the same way.
    ''' </summary>
    Public Property TaxRateId() As String
        Get
            Return Me.taxRateIdField
        End Get
        Set(ByVal value As String)
            Me.taxRateIdField = value
        End Set
    End Property

    Public Property AutomaticReceipt() As Boolean
        Get
            Return Me.automaticReceiptField
        End Get
        Set(ByVal value As Boolean)
            Me.automaticReceiptField = value
        End Set
    End Property

    Public Property ProductCategoryId() As String
        Get
            Return Me.productCategoryIdField
        End Get
        Set(ByVal value As String)
            Me.productCategoryIdField = value
        End Set
    End Property

    ''' <summary>
    ''' The item name CategoryId replaces the default string item name. The XML therefore holds a
    ''' ConsumerCategoryIds wrapper with CategoryId children, and PriceCategoryIds below uses the
    ''' same item name.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("CategoryId", [Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
    Public Property ConsumerCategoryIds() As String()
        Get
            Return Me.consumerCategoryIdsField
        End Get
        Set(ByVal value As String())
            Me.consumerCategoryIdsField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute("CategoryId", [Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
    Public Property PriceCategoryIds() As String()
        Get
            Return Me.priceCategoryIdsField
        End Get
        Set(ByVal value As String())
            Me.priceCategoryIdsField = value
        End Set
    End Property

    ''' <summary>
    ''' Each setting is written as a PriceCalculationSetting child of the CalculationSettings
    ''' wrapper rather than under its class name.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("PriceCalculationSetting", IsNullable:=False)> _
    Public Property CalculationSettings() As CalculationSetting()
        Get
            Return Me.calculationSettingsField
        End Get
        Set(ByVal value As CalculationSetting())
            Me.calculationSettingsField = value
        End Set
    End Property

    ''' <summary>
    ''' Each item's key is a consumer and price category id pair. Nothing here prevents two items in
    ''' the array from having equal keys.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
    Public Property Attributes() As AttributeMapItem()
        Get
            Return Me.attributesField
        End Get
        Set(ByVal value As AttributeMapItem())
            Me.attributesField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlElement drops the wrapper: each PriceMap is written as its own repeated PriceMaps element
    ''' directly inside the product. An empty or Nothing array writes none, and a document with none
    ''' leaves the array Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("PriceMaps")> _
    Public Property PriceMaps() As PriceMap()
        Get
            Return Me.priceMapsField
        End Get
        Set(ByVal value As PriceMap())
            Me.priceMapsField = value
        End Set
    End Property

    ''' <summary>
    ''' Written only when SortOrderSpecified is True, which reading sets when the element is
    ''' present.
    ''' </summary>
    Public Property SortOrder() As ULong
        Get
            Return Me.sortOrderField
        End Get
        Set(ByVal value As ULong)
            Me.sortOrderField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property SortOrderSpecified() As Boolean
        Get
            Return Me.sortOrderFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.sortOrderFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' Follows the same rule as SortOrder: written only when NatureSpecified is True.
    ''' </summary>
    Public Property Nature() As ProductNatureEnum
        Get
            Return Me.natureField
        End Get
        Set(ByVal value As ProductNatureEnum)
            Me.natureField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property NatureSpecified() As Boolean
        Get
            Return Me.natureFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.natureFieldSpecified = value
        End Set
    End Property
End Class
End Namespace
