' Holds the value half of an AttributeMapItem: a single Attribute. No constructor is declared, so
' VB supplies the public parameterless one that XmlSerializer uses when reading.
Imports System.Xml.Serialization
Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
Partial Public Class AttributeMapItemValue

    ''' <summary>
    ''' Wraps one Attribute. A Nothing Attribute leaves the element out of the XML.
    ''' </summary>
    Private attributeField As Attribute

    ''' <summary>
    ''' The getter and setter pass the reference straight through, so later changes to the assigned
    ''' Attribute show up here.
    ''' </summary>
    Public Property Attribute() As Attribute
        Get
            Return Me.attributeField
        End Get
        Set(ByVal value As Attribute)
            Me.attributeField = value
        End Set
    End Property
End Class
End Namespace
