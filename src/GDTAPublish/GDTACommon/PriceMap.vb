' Maps a pair of consumer and price category ids to one or more price list ids, together with a
' calculation mode.
Imports GDTAPublish.GDTACommon

Namespace GWSDTACommon

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
Public Class PriceMap

    Private consumerCategoryIdField As String

    Private priceCategoryIdField As String

    ''' <summary>
    ''' XmlElement makes each id a separate PriceListId element directly under PriceMap, with no
    ''' wrapper. Two ids give two sibling elements, in array order.
    ''' </summary>
    Private priceListIdField() As String

    ''' <summary>
    ''' Enum with no Specified flag, so it is always written; an unset field sends the enum's
    ''' default value.
    ''' </summary>
    Private modeField As CalculationModeEnum

    Public Property ConsumerCategoryId() As String
        Get
            Return Me.consumerCategoryIdField
        End Get
        Set(value As String)
            Me.consumerCategoryIdField = value
        End Set
    End Property

    Public Property PriceCategoryId() As String
        Get
            Return Me.priceCategoryIdField
        End Get
        Set(value As String)
            Me.priceCategoryIdField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("PriceListId")> _
    Public Property PriceListId() As String()
        Get
            Return Me.priceListIdField
        End Get
        Set(value As String())
            Me.priceListIdField = value
        End Set
    End Property

    Public Property Mode() As CalculationModeEnum
        Get
            Return Me.modeField
        End Get
        Set(value As CalculationModeEnum)
            Me.modeField = value
        End Set
    End Property
End Class
End Namespace
