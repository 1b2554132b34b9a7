' An amount with a unit in the common namespace, used by PriceListItem for its value, its upper
' value and its interval step.
Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>  _
Public Class Value

    ''' <summary>
    ''' Decimal amount with no sign or range check. Both members are always written, so an unset
    ''' Value object still sends 0 and the unit enum's default.
    ''' </summary>
    Private amountField As Decimal

    Private unitField As ValueUnitEnum

    Public Property Amount() As Decimal
        Get
            Return Me.amountField
        End Get
        Set
            Me.amountField = value
        End Set
    End Property

    Public Property Unit() As ValueUnitEnum
        Get
            Return Me.unitField
        End Get
        Set
            Me.unitField = value
        End Set
    End Property
End Class

End Namespace
