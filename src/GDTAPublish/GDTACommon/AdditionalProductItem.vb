' Holds one add-on product entry for the catalog XML that XmlSerializer reads and writes. The
' entry gives which product, how many, how it is used, whether it goes on the same ticket, and its
' category, attribute and print mask lists. An AdditionalProductItemMapItemValue carries one of
' these, and that value sits in the AdditionalProductItems array of a MerchandizeProduct.
Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")>  _
Public Class AdditionalProductItem

    Private productIdField As String

    ''' <summary>
    ''' Unsigned, so a negative quantity cannot be held. With no Specified flag the element is
    ''' always written, so an unset quantity goes out as 0 rather than being left out.
    ''' </summary>
    Private quantityField As ULong

    Private usageTypeField As AdditionalProductUsageEnum

    ''' <summary>
    ''' The explicit False equals the Boolean default. There is no DefaultValue attribute or
    ''' Specified flag, so the element is written on every serialization, False included.
    ''' </summary>
    Private issueOnSameTicketField As Boolean = False

    Private consumerCategoryIdsField() As String

    Private attributesField() As Attribute

    Private printMaskMapField() As PrintMaskMapItem

    Public Property ProductId() As String
        Get
            Return Me.productIdField
        End Get
        Set
            Me.productIdField = value
        End Set
    End Property

    Public Property Quantity() As ULong
        Get
            Return Me.quantityField
        End Get
        Set
            Me.quantityField = value
        End Set
    End Property

    Public Property UsageType() As AdditionalProductUsageEnum
        Get
            Return Me.usageTypeField
        End Get
        Set
            Me.usageTypeField = value
        End Set
    End Property

    Public Property IssueOnSameTicket() As Boolean
        Get
            Return Me.issueOnSameTicketField
        End Get
        Set
            Me.issueOnSameTicketField = value
        End Set
    End Property

    ''' <summary>
    ''' Serialized as a ConsumerCategoryIds wrapper whose children are CategoryId elements in the
    ''' common namespace. A Nothing array writes no wrapper at all.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("CategoryId", [Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)>  _
    Public Property ConsumerCategoryIds() As String()
        Get
            Return Me.consumerCategoryIdsField
        End Get
        Set
            Me.consumerCategoryIdsField = value
        End Set
    End Property

    ''' <summary>
    ''' Items keep the Attribute element name but take the common namespace, inside a wrapper in
    ''' this class's catalog namespace, the same as the Attributes lists of PackageItem,
    ''' PriceListItem and PrintMaskMapItemKey.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)>  _
    Public Property Attributes() As [Attribute]()
        Get
            Return Me.attributesField
        End Get
        Set
            Me.attributesField = value
        End Set
    End Property

    ''' <summary>
    ''' Same item type as TicketProduct.PrintMaskMap. No namespace is given, so the PrintMaskMapItem
    ''' children stay in the catalog namespace.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)>  _
    Public Property PrintMaskMap() As PrintMaskMapItem()
        Get
            Return Me.printMaskMapField
        End Get
        Set
            Me.printMaskMapField = value
        End Set
    End Property
End Class
End Namespace
