' Identifies an attribute map entry by a consumer category id and a price category id, both plain
' strings written as child elements.
Imports System.Xml.Serialization

Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
Partial Public Class AttributeMapItemKey

    Private consumerCategoryIdField As String

    Private priceCategoryIdField As String

    ''' <summary>
    ''' VB names ignore case, so inside this constructor the parameters hide the same-named
    ''' properties. The values therefore go straight to the backing fields; assigning to
    ''' ConsumerCategoryId here would only change the parameter.
    ''' </summary>
    Public Sub New(ByVal ConsumerCategoryId As String, ByVal PriceCategoryId As String)
        Me.consumerCategoryIdField = ConsumerCategoryId
        Me.priceCategoryIdField = PriceCategoryId
    End Sub

    ''' <summary>
    ''' Parameterless constructor kept for the serializer.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Property ConsumerCategoryId() As String
        Get
            Return Me.consumerCategoryIdField
        End Get
        Set(ByVal value As String)
            Me.consumerCategoryIdField = value
        End Set
    End Property

    Public Property PriceCategoryId() As String
        Get
            Return Me.priceCategoryIdField
        End Get
        Set(ByVal value As String)
            Me.priceCategoryIdField = value
        End Set
    End Property
End Class
End Namespace
