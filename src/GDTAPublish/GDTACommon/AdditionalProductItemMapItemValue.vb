' Wraps one AdditionalProductItem so that it appears as a nested AdditionalProductItem element
' inside the Value element of an add-on map entry.
Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")>  _
Public Class AdditionalProductItemMapItemValue

    ''' <summary>
    ''' Nothing here means the entry's Value element is written with no product inside it.
    ''' </summary>
    Private additionalProductItemField As AdditionalProductItem

    Public Property AdditionalProductItem() As AdditionalProductItem
        Get
            Return Me.additionalProductItemField
        End Get
        Set
            Me.additionalProductItemField = value
        End Set
    End Property
End Class
End Namespace
