' Merchandise product made of other products. It adds a minimum item count and the list of
' PackageItem entries, inherits the issue limits and add-on map from MerchandizeProduct, and is
' one of the subclasses named by that class's XmlInclude.
Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")>  _
Public Class PackageProduct
    Inherits MerchandizeProduct

    ''' <summary>
    ''' Optional element governed by MinItemQuantitySpecified; for example, MinItemQuantity = 2 is
    ''' lost on serialization unless the flag is also set True.
    ''' </summary>
    Private minItemQuantityField As ULong

    Private minItemQuantityFieldSpecified As Boolean

    Private packageItemsField() As PackageItem

    Public Property MinItemQuantity() As ULong
        Get
            Return Me.minItemQuantityField
        End Get
        Set
            Me.minItemQuantityField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property MinItemQuantitySpecified() As Boolean
        Get
            Return Me.minItemQuantityFieldSpecified
        End Get
        Set
            Me.minItemQuantityFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' Written as a PackageItems wrapper holding PackageItem elements; a Nothing array omits the
    ''' wrapper.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)>  _
    Public Property PackageItems() As PackageItem()
        Get
            Return Me.packageItemsField
        End Get
        Set
            Me.packageItemsField = value
        End Set
    End Property

End Class
End Namespace
