' Attribute value holding a plain string; it is one of the AttributeValue subclasses accepted for
' Attribute.Value.
Imports System.Xml.Serialization

Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
Partial Public Class StringAttributeValue
    Inherits AttributeValue

    Private valueField As String

    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As String)
            Me.valueField = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the string as given. A Nothing value leaves the Value element out when serialized,
    ''' and the empty constructor below stays for the serializer.
    ''' </summary>
    Public Sub New(ByVal _value As String)
        Me.valueField = _value
    End Sub

    Public Sub New()

    End Sub
End Class
End Namespace
