' Lookup key for a print mask map entry, combining a ticket media type, consumer and price
' category ids, attributes and a print mask usage. The enum members are always written, while the
' string ids and the attribute array are omitted when Nothing, so a key can leave those out.
Imports GDTAPublish.GDTACommon

Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")>  _
Public Class PrintMaskMapItemKey

    ''' <summary>
    ''' Neither enum field has a Specified flag, so every serialized key carries a media type and a
    ''' usage, the enum default when never set.
    ''' </summary>
    Private ticketMediaTypeField As TicketMediaTypeEnum

    Private consumerCategoryIdField As String

    Private priceCategoryIdField As String

    ''' <summary>
    ''' Attributes go in the common namespace inside an Attributes wrapper, as in PackageItem and
    ''' PriceListItem.
    ''' </summary>
    Private attributesField() As Attribute

    Private printMaskUsageField As PrintMaskUsageEnum

    Public Property TicketMediaType() As TicketMediaTypeEnum
        Get
            Return Me.ticketMediaTypeField
        End Get
        Set
            Me.ticketMediaTypeField = value
        End Set
    End Property

    Public Property ConsumerCategoryId() As String
        Get
            Return Me.consumerCategoryIdField
        End Get
        Set
            Me.consumerCategoryIdField = value
        End Set
    End Property

    Public Property PriceCategoryId() As String
        Get
            Return Me.priceCategoryIdField
        End Get
        Set
            Me.priceCategoryIdField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)>  _
    Public Property Attributes() As [Attribute]()
        Get
            Return Me.attributesField
        End Get
        Set
            Me.attributesField = value
        End Set
    End Property

    Public Property PrintMaskUsage() As PrintMaskUsageEnum
        Get
            Return Me.printMaskUsageField
        End Get
        Set
            Me.printMaskUsageField = value
        End Set
    End Property

End Class
End Namespace
