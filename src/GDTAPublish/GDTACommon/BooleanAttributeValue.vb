' Carries a Boolean as one concrete AttributeValue of an Attribute. Callers can supply the value
' through the one-argument constructor. XmlSerializer instead builds it empty and then fills Value
' through the property.
Imports System.Xml.Serialization

Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
Partial Public Class BooleanAttributeValue
    Inherits AttributeValue

    ''' <summary>
    ''' Written with xsi:type BooleanAttributeValue. Value is always emitted, false included.
    ''' </summary>
    Private valueField As Boolean

    Public Property Value() As Boolean
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As Boolean)
            Me.valueField = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the field directly. This has the same effect as setting Value, because the setter
    ''' only assigns.
    ''' </summary>
    Public Sub New(ByVal _value As Boolean)
        Me.valueField = _value
    End Sub

    ''' <summary>
    ''' XmlSerializer needs this parameterless constructor.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
End Namespace
