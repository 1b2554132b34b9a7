' Carries a 32-bit integer as one concrete AttributeValue of an Attribute. It can be built with a
' value through the one-argument constructor, or built empty by XmlSerializer, which then sets
' Value through the property.
Imports System.Xml.Serialization

Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
Partial Public Class IntAttributeValue
    Inherits AttributeValue

    ''' <summary>
    ''' Range is -2147483648 to 2147483647. Larger numbers belong in LongAttributeValue.
    ''' </summary>
    Private valueField As Integer

    ''' <summary>
    ''' Stores whatever Integer it receives, with no check. The default of 0 is still written
    ''' because there is no Specified flag.
    ''' </summary>
    Public Property Value() As Integer
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As Integer)
            Me.valueField = value
        End Set
    End Property

    ''' <summary>
    ''' Assigns the field directly, which matches setting Value because the setter only assigns.
    ''' </summary>
    Public Sub New(ByVal _value As Integer)
        Me.valueField = _value
    End Sub

    ''' <summary>
    ''' XmlSerializer needs this parameterless constructor.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
End Namespace
