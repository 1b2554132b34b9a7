' Base catalog product for items that can be issued. It adds to Product the contact flag, the
' variable price range, optional minimum and maximum issue quantities, the validity period, the
' add-on product map, the default categories and a flag for external contingent handling. Its
' XmlInclude attributes name TicketProduct, ValidationProduct and PackageProduct, so XmlSerializer
' can write and read those subclasses, marked with xsi:type, wherever a MerchandizeProduct is
' declared. Both constructors reset ExternalContingentManagement to False.
Namespace GWSDTACommon
<System.Xml.Serialization.XmlInclude(GetType(TicketProduct)), _
 System.Xml.Serialization.XmlInclude(GetType(ValidationProduct)), _
 System.Xml.Serialization.XmlInclude(GetType(PackageProduct)), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")>  _
Partial Public Class MerchandizeProduct
    Inherits Product

    Private contactRequiredField As Boolean

    Private variablePriceInputField As VariablePriceInput

    ''' <summary>
    ''' MaxIssueQuantity is written only when MaxIssueQuantitySpecified is True. Setting the value
    ''' alone leaves it out of the XML, and reading XML that contains it sets the flag to True.
    ''' </summary>
    Private maxIssueQuantityField As ULong

    Private maxIssueQuantityFieldSpecified As Boolean

    ''' <summary>
    ''' Same Specified pairing as the maximum. The two limits are written as given, with no relation
    ''' enforced between them, so a minimum of 5 and a maximum of 2 would both go out unchanged.
    ''' </summary>
    Private minIssueQuantityField As ULong

    Private minIssueQuantityFieldSpecified As Boolean

    Private issueValidityPeriodIdField As String

    ''' <summary>
    ''' Each entry pairs a consumer and price category key with an add-on product. Entries are
    ''' written as AdditionalProductItemMapItem elements inside an AdditionalProductItems wrapper,
    ''' and a Nothing array omits the wrapper.
    ''' </summary>
    Private additionalProductItemsField() As AdditionalProductItemMapItem

    ''' <summary>
    ''' These are plain category ids, and nothing here checks that they occur among the keys of
    ''' AdditionalProductItems.
    ''' </summary>
    Private defaultConsumerCategoryIdField As String

    Private defaultPriceCategoryIdField As String

    Private externalContingentManagementField As Boolean

    Public Property ContactRequired() As Boolean
        Get
            Return Me.contactRequiredField
        End Get
        Set
            Me.contactRequiredField = value
        End Set
    End Property

    Public Property VariablePriceInput() As VariablePriceInput
        Get
            Return Me.variablePriceInputField
        End Get
        Set
            Me.variablePriceInputField = value
        End Set
    End Property

    Public Property MaxIssueQuantity() As ULong
        Get
            Return Me.maxIssueQuantityField
        End Get
        Set
            Me.maxIssueQuantityField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore keeps this flag out of the XML itself. XmlSerializer reads it to decide whether
    ''' the MaxIssueQuantity element exists.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property MaxIssueQuantitySpecified() As Boolean
        Get
            Return Me.maxIssueQuantityFieldSpecified
        End Get
        Set
            Me.maxIssueQuantityFieldSpecified = value
        End Set
    End Property

    Public Property MinIssueQuantity() As ULong
        Get
            Return Me.minIssueQuantityField
        End Get
        Set
            Me.minIssueQuantityField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property MinIssueQuantitySpecified() As Boolean
        Get
            Return Me.minIssueQuantityFieldSpecified
        End Get
        Set
            Me.minIssueQuantityFieldSpecified = value
        End Set
    End Property

    Public Property IssueValidityPeriodId() As String
        Get
            Return Me.issueValidityPeriodIdField
        End Get
        Set
            Me.issueValidityPeriodIdField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)>  _
    Public Property AdditionalProductItems() As AdditionalProductItemMapItem()
        Get
            Return Me.additionalProductItemsField
        End Get
        Set
            Me.additionalProductItemsField = value
        End Set
    End Property

    Public Property DefaultConsumerCategoryId() As String
        Get
            Return Me.defaultConsumerCategoryIdField
        End Get
        Set
            Me.defaultConsumerCategoryIdField = value
        End Set
    End Property

    Public Property DefaultPriceCategoryId() As String
        Get
            Return Me.defaultPriceCategoryIdField
        End Get
        Set
            Me.defaultPriceCategoryIdField = value
        End Set
    End Property

    ''' <summary>
    ''' With DefaultValue(False), XmlSerializer omits the element when the flag is False, so it
    ''' appears in the XML only when True. A missing element leaves the False set by the
    ''' constructor.
    ''' </summary>
    <System.ComponentModel.DefaultValue(False)>  _
    Public Property ExternalContingentManagement() As Boolean
        Get
            Return Me.externalContingentManagementField
        End Get
        Set
            Me.externalContingentManagementField = value
        End Set
    End Property

    Public Sub New()
        ' VB names are case-insensitive, so this assigns externalContingentManagementField. It
        ' matches the DefaultValue, so an omitted element reads back as False.
        Externalcontingentmanagementfield = False
    End Sub

    Public Sub New(ByVal Id As String)
        ' Sets the Id property inherited from Product. TicketProduct's Id constructor reaches this
        ' constructor through MyBase.New(Id).
        Me.Id = Id
        Externalcontingentmanagementfield = False
    End Sub

End Class
End Namespace
