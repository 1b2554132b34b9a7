' Holds the two-part key, a consumer category id and a price category id, that selects an add-on
' product entry.
Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")>  _
Public Class AdditionalProductItemMapItemKey

    Private consumerCategoryIdField As String

    Private priceCategoryIdField As String

    Public Property ConsumerCategoryId() As String
        Get
            Return Me.consumerCategoryIdField
        End Get
        Set
            Me.consumerCategoryIdField = value
        End Set
    End Property

    Public Property PriceCategoryId() As String
        Get
            Return Me.priceCategoryIdField
        End Get
        Set
            Me.priceCategoryIdField = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the backing fields directly. Either id may be Nothing, in which case that element is
    ''' not written at all.
    ''' </summary>
    Public Sub New(ByVal ConsumerCategoryId As String, ByVal PriceCategoryId As String)
        Me.consumerCategoryIdField = ConsumerCategoryId
        Me.priceCategoryIdField = PriceCategoryId
    End Sub

    ''' <summary>
    ''' Kept for XmlSerializer, which cannot create the object through the two-argument constructor.
    ''' </summary>
    Public Sub New()
    End Sub
End Class
End Namespace
