' Describes a binary picture in the common namespace: its type, its height and width, a length and
' the raw bytes, which XmlSerializer writes as base64 text. ImageAttributeValue carries one of
' these as its Value, so images travel through the same attribute lists as other values.
imports GDTAPublish.GDTACommon

Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>  _
Public Class Image

    Private imageTypeField As ImageTypeEnum

    Private heightField As ULong

    Private widthField As ULong

    ''' <summary>
    ''' Nothing here derives Length from Data, so a caller that replaces Data has to update Length
    ''' separately.
    ''' </summary>
    Private lengthField As ULong

    Private dataField() As Byte

    Public Property ImageType() As ImageTypeEnum
        Get
            Return Me.imageTypeField
        End Get
        Set
            Me.imageTypeField = value
        End Set
    End Property

    Public Property Height() As ULong
        Get
            Return Me.heightField
        End Get
        Set
            Me.heightField = value
        End Set
    End Property

    Public Property Width() As ULong
        Get
            Return Me.widthField
        End Get
        Set
            Me.widthField = value
        End Set
    End Property

    Public Property Length() As ULong
        Get
            Return Me.lengthField
        End Get
        Set
            Me.lengthField = value
        End Set
    End Property

    ''' <summary>
    ''' The base64Binary data type makes the byte array serialize as base64 text, so 3 bytes become
    ''' 4 characters. A Nothing array writes no Data element.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
    Public Property Data() As Byte()
        Get
            Return Me.dataField
        End Get
        Set
            Me.dataField = value
        End Set
    End Property
End Class
End Namespace
