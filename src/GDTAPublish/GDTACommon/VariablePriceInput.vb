' Minimum and maximum Money bounds, held by MerchandizeProduct.VariablePriceInput.
Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")>  _
Public Class VariablePriceInput

    ''' <summary>
    ''' Each bound has its own currency code, and nothing here compares the two bounds. A Nothing
    ''' bound is omitted from the XML.
    ''' </summary>
    Private variablePriceMinField As Money

    Private variablePriceMaxField As Money

    Public Property VariablePriceMin() As Money
        Get
            Return Me.variablePriceMinField
        End Get
        Set
            Me.variablePriceMinField = value
        End Set
    End Property

    Public Property VariablePriceMax() As Money
        Get
            Return Me.variablePriceMaxField
        End Get
        Set
            Me.variablePriceMaxField = value
        End Set
    End Property
End Class
End Namespace
