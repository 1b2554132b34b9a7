' Attribute value holding raw bytes plus a MIME type string; it is one of the AttributeValue
' subclasses accepted for Attribute.Value.
Imports System.Xml.Serialization

Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
Partial Public Class BinaryAttributeValue
    Inherits AttributeValue

    Private valueField() As Byte

    Private mimetypeField As String

    ''' <summary>
    ''' DataType base64Binary makes the serializer write the bytes as base64 text and decode them
    ''' back on reading. A Nothing array leaves the element out.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> _
    Public Property Value() As Byte()
        Get
            Return Me.valueField
        End Get
        Set(ByVal value() As Byte)
            Me.valueField = value
        End Set
    End Property

    Public Property Mimetype() As String
        Get
            Return Me.mimetypeField
        End Get
        Set(ByVal value As String)
            Me.mimetypeField = value
        End Set
    End Property
End Class
End Namespace
