' Holds one tax rate together with the date from which it applies and an optional fiscal
' identifier, serialized to XML in the same way as the catalog types.
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Xml.Serialization

Namespace GWSDTACommon

    <Serializable(), _
    DebuggerStepThrough(), _
    XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog"), _
    GeneratedCode("xsd", "4.0.30319.1"), _
    DesignerCategory("code")> _
    Partial Public Class TaxRateItem

        ''' <summary>
        ''' Inside this constructor, Me.ValidFrom names the property and the bare ValidFrom names
        ''' the parameter, so each assignment copies the parameter into the property. FiscalId is
        ''' not set and stays Nothing.
        ''' </summary>
        Public Sub New(ByVal ValidFrom As DateTime, ByVal TaxRatePercentage As Global.System.Decimal)
            Me.ValidFrom = ValidFrom
            Me.TaxRatePercentage = TaxRatePercentage
        End Sub

        ''' <summary>
        ''' XmlSerializer needs a public parameterless constructor to create instances while
        ''' reading, so removing it breaks deserialization.
        ''' </summary>
        Public Sub New()
        End Sub

        Private taxRatePercentageField As Decimal
        Private validFromField As DateTime
        Private fiscalIdField As String

        Public Property TaxRatePercentage() As Global.System.Decimal
            Get
                Return Me.taxRatePercentageField
            End Get
            Set(ByVal value As Global.System.Decimal)
                Me.taxRatePercentageField = value
            End Set
        End Property

        ''' <summary>
        ''' DataType date writes only the date part as xs:date, so a time of day stored here is lost
        ''' on a round trip and comes back as midnight.
        ''' </summary>
        <XmlElement(DataType:="date")> _
        Public Property ValidFrom() As DateTime
            Get
                Return Me.validFromField
            End Get
            Set(ByVal value As DateTime)
                Me.validFromField = value
            End Set
        End Property

        Public Property FiscalId() As String
            Get
                Return Me.fiscalIdField
            End Get
            Set(ByVal value As String)
                Me.fiscalIdField = value
            End Set
        End Property

    End Class

End Namespace
