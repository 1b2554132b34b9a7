' Pairs a consumer and price category key with the add-on product to use for it, forming one entry
' of MerchandizeProduct.AdditionalProductItems.
Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")>  _
Public Class AdditionalProductItemMapItem

    Private keyField As AdditionalProductItemMapItemKey

    Private valueField As AdditionalProductItemMapItemValue

    Public Property Key() As AdditionalProductItemMapItemKey
        Get
            Return Me.keyField
        End Get
        Set
            Me.keyField = value
        End Set
    End Property

    Public Property Value() As AdditionalProductItemMapItemValue
        Get
            Return Me.valueField
        End Get
        Set
            Me.valueField = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the key from the two ids, so callers need not create an
    ''' AdditionalProductItemMapItemKey themselves; for example ("adult", "standard", v) yields
    ''' Key.ConsumerCategoryId "adult", Key.PriceCategoryId "standard" and Value v.
    ''' </summary>
    Public Sub New(ByVal ConsumerCategoryId As String, ByVal PriceCategoryId As String, ByVal Value As AdditionalProductItemMapItemValue)
        Key = New AdditionalProductItemMapItemKey(ConsumerCategoryId, PriceCategoryId)
        ' The parameter named Value shadows the property, so the property must be reached through
        ' Me. Key has no such clash and is assigned unqualified.
        Me.Value = Value
    End Sub

    ''' <summary>
    ''' XmlSerializer needs a public parameterless constructor, and declaring the three-argument one
    ''' removes the implicit one, so this empty constructor must stay.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
End Namespace
