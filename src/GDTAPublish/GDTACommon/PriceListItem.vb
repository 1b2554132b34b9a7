' One price entry of a PriceList. For a time period and an optional quantity it carries a value, a
' priority, attributes, optional links to an add-on or package item, a unit price, and an optional
' upper value with an interval step. Reference-typed parts such as UnitPrice, ValueUntil and
' IntervalStep are left out of the XML when Nothing, while Quantity uses the Specified pattern.
Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")>  _
Public Class PriceListItem

    ''' <summary>
    ''' Plain id string, omitted from the XML when Nothing.
    ''' </summary>
    Private timePeriodIdField As String

    ''' <summary>
    ''' Written only when QuantitySpecified is True, so an entry with no quantity differs in the XML
    ''' from one with Quantity 0.
    ''' </summary>
    Private quantityField As ULong

    Private quantityFieldSpecified As Boolean

    Private valueField As Value

    ''' <summary>
    ''' Always written, since it has neither a Specified flag nor a DefaultValue, so an unset
    ''' priority goes out as 0.
    ''' </summary>
    Private priorityField As ULong

    Private attributesField() As Attribute

    ''' <summary>
    ''' Id strings linking this entry to an add-on product or a package item. Both may be set, and
    ''' nothing here checks them.
    ''' </summary>
    Private additionalProductItemOfIdField As String

    Private packageItemOfIdField As String

    Private isTemplateField As Boolean

    ''' <summary>
    ''' Money rather than Value, so the unit price carries a currency code instead of a unit.
    ''' </summary>
    Private unitPriceField As Money

    ''' <summary>
    ''' Value, ValueUntil and IntervalStep are all Value objects, each an amount plus a unit.
    ''' Nothing here requires their units to agree.
    ''' </summary>
    Private valueUntilField As Value

    Private intervalStepField As Value

    Public Property TimePeriodId() As String
        Get
            Return Me.timePeriodIdField
        End Get
        Set
            Me.timePeriodIdField = value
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

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property QuantitySpecified() As Boolean
        Get
            Return Me.quantityFieldSpecified
        End Get
        Set
            Me.quantityFieldSpecified = value
        End Set
    End Property

    Public Property Value() As Value
        Get
            Return Me.valueField
        End Get
        Set
            Me.valueField = value
        End Set
    End Property

    Public Property Priority() As ULong
        Get
            Return Me.priorityField
        End Get
        Set
            Me.priorityField = value
        End Set
    End Property

    ''' <summary>
    ''' Attribute children are placed in the common namespace, as in the other Attributes lists.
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

    Public Property AdditionalProductItemOfId() As String
        Get
            Return Me.additionalProductItemOfIdField
        End Get
        Set
            Me.additionalProductItemOfIdField = value
        End Set
    End Property

    Public Property PackageItemOfId() As String
        Get
            Return Me.packageItemOfIdField
        End Get
        Set
            Me.packageItemOfIdField = value
        End Set
    End Property

    Public Property IsTemplate() As Boolean
        Get
            Return Me.isTemplateField
        End Get
        Set
            Me.isTemplateField = value
        End Set
    End Property

    Public Property UnitPrice() As Money
        Get
            Return Me.unitPriceField
        End Get
        Set
            Me.unitPriceField = value
        End Set
    End Property

    Public Property ValueUntil() As Value
        Get
            Return Me.valueUntilField
        End Get
        Set
            Me.valueUntilField = value
        End Set
    End Property

    Public Property IntervalStep() As Value
        Get
            Return Me.intervalStepField
        End Get
        Set
            Me.intervalStepField = value
        End Set
    End Property
End Class
End Namespace
