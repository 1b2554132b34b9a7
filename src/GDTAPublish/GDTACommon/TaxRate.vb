' Named tax rate with localized descriptions and a list of TaxRateItem entries. It can be created
' empty, as XmlSerializer does, or with an id.
Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")>  _
Public Class TaxRate

    Private idField As String

    Private descriptionField() As LocalizedText

    Private taxRateItemsField() As TaxRateItem

    Public Property Id() As String
        Get
            Return Me.idField
        End Get
        Set
            Me.idField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)>  _
    Public Property Description() As LocalizedText()
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property

    ''' <summary>
    ''' Written as a TaxRateItems wrapper of TaxRateItem elements in the catalog namespace; Nothing
    ''' omits the wrapper.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)>  _
    Public Property TaxRateItems() As TaxRateItem()
        Get
            Return Me.taxRateItemsField
        End Get
        Set
            Me.taxRateItemsField = value
        End Set
    End Property

    ''' <summary>
    ''' Sets only Id, through its property. Description and TaxRateItems stay Nothing until
    ''' assigned.
    ''' </summary>
    Public Sub New(ByVal Id As String)
        Me.Id = Id
    End Sub

    ''' <summary>
    ''' Required for XmlSerializer, because the Id constructor removes the implicit parameterless
    ''' one.
    ''' </summary>
    Public Sub New()
    End Sub


End Class
End Namespace
