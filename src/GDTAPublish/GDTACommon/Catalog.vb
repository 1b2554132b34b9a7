' Represents a whole catalog as one serializable object: an id, arrays of product, pricing, tax,
' print, media, attribute, time and category data, and a tax mode flag. The shared serialize and
' deserialize functions pass the object or the text to an XmlManager built for the Catalog type.
' They return its Boolean result and hand the other side back through a ByRef argument. The shared
' clean routine walks any object by reflection: it sets empty generic collections to Nothing and
' descends into members whose types share Catalog's namespace.
Imports System.Xml.Serialization

Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractor")> _
Partial Public Class Catalog

    Private catalogIdField As String

    Private productsField() As Product

    Private priceListsField() As PriceList

    Private taxRatesField() As TaxRate

    Private printMasksField() As PrintMask

    Private ticketMediasField() As TicketMedia

    Private attributeTypesField() As AttributeType

    Private timePeriodsField() As TimePeriod

    Private consumerCategoriesField() As Category

    Private productCategoriesField() As Category

    Private validityCategoriesField() As ValidityCategory

    Private priceCategoriesField() As Category

    Private swissTaxCalculationModeField As Boolean

    Public Property CatalogId() As String
        Get
            Return Me.catalogIdField
        End Get
        Set(ByVal value As String)
            Me.catalogIdField = value
        End Set
    End Property

    ''' <summary>
    ''' Each array is written as a wrapper element with one child per entry. The item elements use
    ''' the XML namespace given in the attribute, not Catalog's own, and Nothing entries are
    ''' skipped.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog", IsNullable:=False)> _
    Public Property Products() As Product()
        Get
            Return Me.productsField
        End Get
        Set(ByVal value As Product())
            Me.productsField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog", IsNullable:=False)> _
    Public Property PriceLists() As PriceList()
        Get
            Return Me.priceListsField
        End Get
        Set(ByVal value As PriceList())
            Me.priceListsField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog", IsNullable:=False)> _
    Public Property TaxRates() As TaxRate()
        Get
            Return Me.taxRatesField
        End Get
        Set(ByVal value As TaxRate())
            Me.taxRatesField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog", IsNullable:=False)> _
    Public Property PrintMasks() As PrintMask()
        Get
            Return Me.printMasksField
        End Get
        Set(ByVal value As PrintMask())
            Me.printMasksField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog", IsNullable:=False)> _
    Public Property TicketMedias() As TicketMedia()
        Get
            Return Me.ticketMediasField
        End Get
        Set(ByVal value As TicketMedia())
            Me.ticketMediasField = value
        End Set
    End Property

    ''' <summary>
    ''' From here on the item elements use a different XML namespace from the arrays above. Items
    ''' placed in any other namespace in a document are not read into these arrays.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
    Public Property AttributeTypes() As AttributeType()
        Get
            Return Me.attributeTypesField
        End Get
        Set(ByVal value As AttributeType())
            Me.attributeTypesField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
    Public Property TimePeriods() As TimePeriod()
        Get
            Return Me.timePeriodsField
        End Get
        Set(ByVal value As TimePeriod())
            Me.timePeriodsField = value
        End Set
    End Property

    ''' <summary>
    ''' ConsumerCategories, ProductCategories and PriceCategories share the Category item type, so
    ''' only the wrapper element name tells them apart in the XML.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
    Public Property ConsumerCategories() As Category()
        Get
            Return Me.consumerCategoriesField
        End Get
        Set(ByVal value As Category())
            Me.consumerCategoriesField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
    Public Property ProductCategories() As Category()
        Get
            Return Me.productCategoriesField
        End Get
        Set(ByVal value As Category())
            Me.productCategoriesField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
    Public Property ValidityCategories() As ValidityCategory()
        Get
            Return Me.validityCategoriesField
        End Get
        Set(ByVal value As ValidityCategory())
            Me.validityCategoriesField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
    Public Property PriceCategories() As Category()
        Get
            Return Me.priceCategoriesField
        End Get
        Set(ByVal value As Category())
            Me.priceCategoriesField = value
        End Set
    End Property

    ''' <summary>
    ''' A Boolean with no Specified companion, so it is always written, as false when never set.
    ''' </summary>
    Public Property SwissTaxCalculationMode() As Boolean
        Get
            Return Me.swissTaxCalculationModeField
        End Get
        Set(ByVal value As Boolean)
            Me.swissTaxCalculationModeField = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a fresh XmlManager for the Catalog type on each call and returns its result; the text
    ''' comes back through the ByRef xml argument.
    ''' </summary>
    Public Shared Function serialize(ByVal obj As Catalog, ByRef xml As String) As Boolean
        Dim _xml As New XmlManager(GetType(Catalog))
        Return _xml.serialize(obj, xml)
    End Function

    ''' <summary>
    ''' Mirrors serialize: the parsed Catalog comes back through ByRef obj, and the Boolean comes
    ''' straight from XmlManager.
    ''' </summary>
    Public Shared Function deserialize(ByVal xml As String, ByRef obj As Catalog) As Boolean
        Dim _xml As New XmlManager(GetType(Catalog))
        Return _xml.deserialize(xml, obj)
    End Function

    ''' <summary>
    ''' Recursive walk over o's public properties. o must not be Nothing, because GetType is called
    ''' on it first.
    ''' </summary>
    Public Shared Sub clean(ByVal o As Object)
        Dim type As Type = o.GetType
        Dim pi() As System.Reflection.PropertyInfo = type.GetProperties
        For Each p As System.Reflection.PropertyInfo In pi
            ' Only System.Collections.Generic types such as List(Of T) take this branch. The
            ' arrays declared in these classes do not, because their type namespace lacks that
            ' prefix.
            If p.PropertyType.Namespace.StartsWith("System.Collections.Generic") Then
                If GetType(System.Collections.IEnumerable).IsAssignableFrom(p.PropertyType) Then
                    Dim e As System.Collections.IEnumerable = TryCast(p.GetValue(o, Nothing), System.Collections.IEnumerable)
                    If e IsNot Nothing Then
                        Dim iter As System.Collections.IEnumerator = e.GetEnumerator
                        ' Reset and then MoveNext test whether the sequence has any item. If it
                        ' has none, the property is set to Nothing, so the serializer omits it
                        ' instead of writing an empty wrapper.
                        iter.Reset()
                        If Not iter.MoveNext() Then
                            p.SetValue(o, Nothing, Nothing)
                        Else
                            ' The first MoveNext already consumed item one, so the enumerator is
                            ' rewound; without this the first item would never be cleaned. For
                            ' example, with three items clean runs on items 1, 2 and 3. Items are
                            ' passed on with no null check, so they must not be Nothing.
                            iter.Reset()
                            While iter.MoveNext()
                                clean(iter.Current)
                            End While
                        End If
                    End If

                End If
            ElseIf (p.PropertyType.Namespace.StartsWith(GetType(Catalog).Namespace)) Then
                ' Reached for properties whose type namespace begins with Catalog's namespace. A
                ' non-Nothing value is cleaned recursively; properties of other types, such as
                ' String, are left untouched.
                Dim val As Object = p.GetValue(o, Nothing)
                If val IsNot Nothing Then
                    clean(val)
                End If
            End If
        Next
    End Sub

End Class
End Namespace
