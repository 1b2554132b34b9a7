' Describes one product inside a package: its product id, a fixed quantity or a variable quantity
' range, its consumer category, its attributes and an optional sort position. PackageProduct holds
' these in its PackageItems array.
Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")>  _
Public Class PackageItem

    Private productIdField As String

    ''' <summary>
    ''' Always written, since it has no Specified flag. It sits alongside VariablePackageItem, and
    ''' nothing here makes the two exclusive.
    ''' </summary>
    Private quantityField As ULong

    ''' <summary>
    ''' Optional minimum and maximum range. Nothing writes no element, and each bound inside has its
    ''' own Specified flag.
    ''' </summary>
    Private variablePackageItemField As VariableQuantityInput

    Private consumerCategoryIdField As String

    Private attributesField() As Attribute

    ''' <summary>
    ''' Written only when SortOrderSpecified is True. A value of 0 with the flag False counts as
    ''' absent, while 0 with the flag True is written as 0.
    ''' </summary>
    Private sortOrderField As ULong

    Private sortOrderFieldSpecified As Boolean

    Public Property ProductId() As String
        Get
            Return Me.productIdField
        End Get
        Set
            Me.productIdField = value
        End Set
    End Property

    Public Property Quantity() As ULong
        Get
            Return Me.quantityField
        End Get
        Set
            Me.quantityField = value
        End Set
    End Property

    Public Property VariablePackageItem() As VariableQuantityInput
        Get
            Return Me.variablePackageItemField
        End Get
        Set
            Me.variablePackageItemField = value
        End Set
    End Property

    Public Property ConsumerCategoryId() As String
        Get
            Return Me.consumerCategoryIdField
        End Get
        Set
            Me.consumerCategoryIdField = value
        End Set
    End Property

    ''' <summary>
    ''' Attribute children go in the common namespace, inside an Attributes wrapper in the catalog
    ''' namespace.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)>  _
    Public Property Attributes() As [Attribute]()
        Get
            Return Me.attributesField
        End Get
        Set
            Me.attributesField = value
        End Set
    End Property

    Public Property SortOrder() As ULong
        Get
            Return Me.sortOrderField
        End Get
        Set
            Me.sortOrderField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property SortOrderSpecified() As Boolean
        Get
            Return Me.sortOrderFieldSpecified
        End Get
        Set
            Me.sortOrderFieldSpecified = value
        End Set
    End Property
End Class
End Namespace
