' Attribute value holding a Decimal, with a constructor that builds it in one step; it is accepted
' for Attribute.Value.
Imports System.Xml.Serialization

Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
Partial Public Class DecimalAttributeValue
    Inherits AttributeValue

    Private valueField As Decimal

    Public Property Value() As Decimal
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As Decimal)
            Me.valueField = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the amount as given. Through the empty constructor below the value stays 0, which is
    ''' still written because Decimal is a value type.
    ''' </summary>
    Public Sub New(ByVal _value As Decimal)
        Me.valueField = _value
    End Sub

    Public Sub New()

    End Sub
End Class
End Namespace
