' Attribute value subtype whose payload is an Image, so an image can appear wherever an
' AttributeValue is expected.
Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>  _
Public Class ImageAttributeValue
    Inherits AttributeValue

    Private valueField As Image

    Public Property Value() As Image
        Get
            Return Me.valueField
        End Get
        Set
            Me.valueField = value
        End Set
    End Property

    ''' <summary>
    ''' Parameterless constructor that XmlSerializer uses when reading; Value starts as Nothing
    ''' until set.
    ''' </summary>
    Public Sub New()
    End Sub
End Class
End Namespace
