' An amount plus a currency code in the common namespace, used for PriceListItem unit prices and
' for the bounds of a VariablePriceInput.
Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>  _
Public Class Money

    ''' <summary>
    ''' Decimal keeps base-10 amounts exact, so 0.10 + 0.20 is 0.30 with no binary rounding. The
    ''' sign is not restricted here.
    ''' </summary>
    Private amountField As Decimal

    Private currencyCodeField As CurrencyCodeEnum

    Public Property Amount() As Decimal
        Get
            Return Me.amountField
        End Get
        Set
            Me.amountField = value
        End Set
    End Property

    Public Property CurrencyCode() As CurrencyCodeEnum
        Get
            Return Me.currencyCodeField
        End Get
        Set
            Me.currencyCodeField = value
        End Set
    End Property

End Class
End Namespace
