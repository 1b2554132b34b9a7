' Attribute value holding a calendar date; it is one of the AttributeValue subclasses accepted for
' Attribute.Value.
Imports System.Xml.Serialization

Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
Partial Public Class DateAttributeValue
    Inherits AttributeValue

    Private valueField As Date

    ''' <summary>
    ''' DataType date writes only the yyyy-MM-dd date part, so any time of day is dropped and a
    ''' value read back has a zero time. As a value type it is always written, as 0001-01-01 when
    ''' never set.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")> _
    Public Property Value() As Date
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As Date)
            Me.valueField = value
        End Set
    End Property
End Class
End Namespace
