' A named set of price entries with an id, a type, a template flag, a group id and an optional
' validity window. Each validity bound uses XmlSerializer's Specified pattern, so either bound or
' both can be absent. The entries sit directly under the list as repeated PriceListItem elements.
Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")>  _
Public Class PriceList

    Private idField As String

    Private nameField() As LocalizedText

    ''' <summary>
    ''' An unset Date holds its minimum value. That value is never sent unless
    ''' ValidityStartDateSpecified is True.
    ''' </summary>
    Private validityStartDateField As Date

    Private validityStartDateFieldSpecified As Boolean

    ''' <summary>
    ''' The end bound follows the same rule through ValidityEndDateSpecified, and the two bounds are
    ''' not compared here.
    ''' </summary>
    Private validityEndDateField As Date

    Private validityEndDateFieldSpecified As Boolean

    ''' <summary>
    ''' IsTemplate appears both here and on each PriceListItem, and the two are set independently.
    ''' </summary>
    Private isTemplateField As Boolean

    Private typeField As PriceTypeEnum

    ''' <summary>
    ''' XmlElement writes the items as repeated PriceListItem elements directly inside PriceList,
    ''' with no wrapper, so three items give three sibling elements.
    ''' </summary>
    Private priceListItemField() As PriceListItem

    Private groupIdField As String

    Public Property Id() As String
        Get
            Return Me.idField
        End Get
        Set
            Me.idField = value
        End Set
    End Property

    ''' <summary>
    ''' Localized names go in a Name wrapper whose LocalizedText children are in the common
    ''' namespace.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)>  _
    Public Property Name() As LocalizedText()
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property

    Public Property ValidityStartDate() As Date
        Get
            Return Me.validityStartDateField
        End Get
        Set
            Me.validityStartDateField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property ValidityStartDateSpecified() As Boolean
        Get
            Return Me.validityStartDateFieldSpecified
        End Get
        Set
            Me.validityStartDateFieldSpecified = value
        End Set
    End Property

    Public Property ValidityEndDate() As Date
        Get
            Return Me.validityEndDateField
        End Get
        Set
            Me.validityEndDateField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property ValidityEndDateSpecified() As Boolean
        Get
            Return Me.validityEndDateFieldSpecified
        End Get
        Set
            Me.validityEndDateFieldSpecified = value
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

    Public Property Type() As PriceTypeEnum
        Get
            Return Me.typeField
        End Get
        Set
            Me.typeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("PriceListItem")>  _
    Public Property PriceListItem() As PriceListItem()
        Get
            Return Me.priceListItemField
        End Get
        Set
            Me.priceListItemField = value
        End Set
    End Property

    Public Property GroupId() As String
        Get
            Return Me.groupIdField
        End Get
        Set
            Me.groupIdField = value
        End Set
    End Property
End Class
End Namespace
