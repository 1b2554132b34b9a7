' Pairs an AttributeMapItemKey with an AttributeMapItemValue, written as Key and Value child
' elements, so an array of these can map keys to values. Nothing here stops two items from sharing
' a key.
Imports System.Xml.Serialization

Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
Partial Public Class AttributeMapItem

    Private keyField As AttributeMapItemKey

    Private valueField As AttributeMapItemValue

    Public Property Key() As AttributeMapItemKey
        Get
            Return Me.keyField
        End Get
        Set(ByVal value As AttributeMapItemKey)
            Me.keyField = value
        End Set
    End Property

    Public Property Value() As AttributeMapItemValue
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As AttributeMapItemValue)
            Me.valueField = value
        End Set
    End Property

    ''' <summary>
    ''' Stores both parts as given, Nothing included; the empty constructor below stays because the
    ''' serializer needs it.
    ''' </summary>
    Public Sub New(ByVal key As AttributeMapItemKey, ByVal value As AttributeMapItemValue)
        Me.keyField = key
        Me.valueField = value
    End Sub

    Public Sub New()

    End Sub
End Class
End Namespace
