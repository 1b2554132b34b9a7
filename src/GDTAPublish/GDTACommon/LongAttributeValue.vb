' Carries a signed 64-bit integer as one concrete AttributeValue. Only the implicit parameterless
' constructor exists, so Value must be set after creation.
Imports System.Xml.Serialization

Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
Partial Public Class LongAttributeValue
    Inherits AttributeValue

    ''' <summary>
    ''' Signed 64-bit variant. Values above Long.MaxValue need UnsignedLongAttributeValue instead.
    ''' </summary>
    Private valueField As Long

    ''' <summary>
    ''' Defaults to 0 and is always written. For example, 3000000000 is above IntAttributeValue's
    ''' maximum of 2147483647 but fits here.
    ''' </summary>
    Public Property Value() As Long
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As Long)
            Me.valueField = value
        End Set
    End Property
End Class
End Namespace
