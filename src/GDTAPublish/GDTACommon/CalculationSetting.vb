' Ties a calculation rule to a consumer category id and a price category id. Instances are written
' as PriceCalculationSetting items inside Product.CalculationSettings.
Imports System.Xml.Serialization
Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
Partial Public Class CalculationSetting

    Private consumerCategoryIdField As String

    Private priceCategoryIdField As String

    Private calculationRuleField As CalculationCodeEnum

    Private calculationRuleFieldSpecified As Boolean

    Public Property ConsumerCategoryId() As String
        Get
            Return Me.consumerCategoryIdField
        End Get
        Set(ByVal value As String)
            Me.consumerCategoryIdField = value
        End Set
    End Property

    Public Property PriceCategoryId() As String
        Get
            Return Me.priceCategoryIdField
        End Get
        Set(ByVal value As String)
            Me.priceCategoryIdField = value
        End Set
    End Property

    ''' <summary>
    ''' CalculationRule is written only when CalculationRuleSpecified is True, and reading sets that
    ''' flag when the element is present. Both must be set together when an instance is built by
    ''' hand.
    ''' </summary>
    Public Property CalculationRule() As CalculationCodeEnum
        Get
            Return Me.calculationRuleField
        End Get
        Set(ByVal value As CalculationCodeEnum)
            Me.calculationRuleField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property CalculationRuleSpecified() As Boolean
        Get
            Return Me.calculationRuleFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.calculationRuleFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' The two ids get empty strings instead of staying Nothing, so they are written as empty
    ''' elements rather than left out.
    ''' </summary>
    Public Sub New(ByVal CalculationRule As CalculationCodeEnum)
        Me.ConsumerCategoryId = ""
        Me.PriceCategoryId = ""
        Me.CalculationRule = CalculationRule
    End Sub

    ''' <summary>
    ''' Parameterless constructor kept for the serializer.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
End Namespace
