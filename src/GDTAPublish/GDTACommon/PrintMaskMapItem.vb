' Key and value pair that chooses a print mask and a ticket media. Arrays of these appear as
' PrintMaskMap on both TicketProduct and AdditionalProductItem.
Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")>  _
Public Class PrintMaskMapItem

    ''' <summary>
    ''' Key and Value are separate objects, and either one left Nothing drops its element from the
    ''' XML.
    ''' </summary>
    Private keyField As PrintMaskMapItemKey

    Private valueField As PrintMaskMapItemValue

    Public Property Key() As PrintMaskMapItemKey
        Get
            Return Me.keyField
        End Get
        Set
            Me.keyField = value
        End Set
    End Property

    Public Property Value() As PrintMaskMapItemValue
        Get
            Return Me.valueField
        End Get
        Set
            Me.valueField = value
        End Set
    End Property
End Class
End Namespace
