' Carries an unsigned 64-bit integer as one concrete AttributeValue of an Attribute. Only the
' implicit parameterless constructor exists, so callers create it empty and then set Value.
Imports System.Xml.Serialization

Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
Partial Public Class UnsignedLongAttributeValue
    Inherits AttributeValue

    ''' <summary>
    ''' Range is 0 to 18446744073709551615. Incoming negative or larger values make deserialization
    ''' fail.
    ''' </summary>
    Private valueField As ULong

    ''' <summary>
    ''' Defaults to 0 and is always written. For example, 10000000000000000000 is above
    ''' Long.MaxValue of 9223372036854775807 yet fits here.
    ''' </summary>
    Public Property Value() As ULong
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As ULong)
            Me.valueField = value
        End Set
    End Property
End Class
End Namespace
