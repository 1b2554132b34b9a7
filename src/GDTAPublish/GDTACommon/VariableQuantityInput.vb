' Optional minimum and maximum quantity, used as PackageItem.VariablePackageItem, with each bound
' guarded by its own Specified flag. Either bound can be present without the other, so a range
' open at one end can be expressed.
Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")>  _
Public Class VariableQuantityInput

    ''' <summary>
    ''' Written only when MinQuantitySpecified is True; for example, MinQuantity = 1 with the flag
    ''' False serializes as if no minimum were given.
    ''' </summary>
    Private minQuantityField As ULong

    Private minQuantityFieldSpecified As Boolean

    ''' <summary>
    ''' Same rule through MaxQuantitySpecified. Both bounds are unsigned, so neither can be
    ''' negative.
    ''' </summary>
    Private maxQuantityField As ULong

    Private maxQuantityFieldSpecified As Boolean

    Public Property MinQuantity() As ULong
        Get
            Return Me.minQuantityField
        End Get
        Set
            Me.minQuantityField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property MinQuantitySpecified() As Boolean
        Get
            Return Me.minQuantityFieldSpecified
        End Get
        Set
            Me.minQuantityFieldSpecified = value
        End Set
    End Property

    Public Property MaxQuantity() As ULong
        Get
            Return Me.maxQuantityField
        End Get
        Set
            Me.maxQuantityField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property MaxQuantitySpecified() As Boolean
        Get
            Return Me.maxQuantityFieldSpecified
        End Get
        Set
            Me.maxQuantityFieldSpecified = value
        End Set
    End Property

End Class

End Namespace
