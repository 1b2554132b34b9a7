' Holds one attribute as an object that XmlSerializer reads and writes: a type id, localized
' names, a key, a typed value, a variable flag, a category, free meta text and an optional sort
' order. Each public property is backed by one private field and does no checks, so any value,
' Nothing included, is stored as given. Value is polymorphic and is written with xsi:type naming
' its concrete subclass. SortOrder is written only together with its Specified flag.
Imports System.Xml.Serialization

Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
Partial Public Class Attribute

    Private attributeTypeIdField As String

    Private nameField() As LocalizedText

    Private keyField As String

    Private valueField As AttributeValue

    Private isVariableField As Boolean

    Private categoryField As AttributeCategoryEnum

    Private metaInfoField As String

    Private sortOrderField As ULong

    Private sortOrderFieldSpecified As Boolean

    Public Property AttributeTypeId() As String
        Get
            Return Me.attributeTypeIdField
        End Get
        Set(ByVal value As String)
            Me.attributeTypeIdField = value
        End Set
    End Property

    ''' <summary>
    ''' Written as a wrapper element with one LocalizedText child per entry. Because IsNullable is
    ''' False, Nothing entries are skipped rather than written as nil elements, and a Nothing array
    ''' leaves the whole element out.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
    Public Property Name() As LocalizedText()
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As LocalizedText())
            Me.nameField = value
        End Set
    End Property

    Public Property Key() As String
        Get
            Return Me.keyField
        End Get
        Set(ByVal value As String)
            Me.keyField = value
        End Set
    End Property

    ''' <summary>
    ''' AttributeValue is abstract, so this holds one of its subclasses, for example
    ''' StringAttributeValue or DecimalAttributeValue. The serializer tags the element with
    ''' xsi:type, so the same subclass is rebuilt on reading.
    ''' </summary>
    Public Property Value() As AttributeValue
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As AttributeValue)
            Me.valueField = value
        End Set
    End Property

    Public Property IsVariable() As Boolean
        Get
            Return Me.isVariableField
        End Get
        Set(ByVal value As Boolean)
            Me.isVariableField = value
        End Set
    End Property

    ''' <summary>
    ''' An enum with no Specified companion, so it is always written; an instance whose Category was
    ''' never set writes the enum's zero value.
    ''' </summary>
    Public Property Category() As AttributeCategoryEnum
        Get
            Return Me.categoryField
        End Get
        Set(ByVal value As AttributeCategoryEnum)
            Me.categoryField = value
        End Set
    End Property

    Public Property MetaInfo() As String
        Get
            Return Me.metaInfoField
        End Get
        Set(ByVal value As String)
            Me.metaInfoField = value
        End Set
    End Property

    ''' <summary>
    ''' SortOrder is written only when SortOrderSpecified is True, so setting the number alone
    ''' leaves it out of the XML. Reading a document that contains the element sets
    ''' SortOrderSpecified to True.
    ''' </summary>
    Public Property SortOrder() As ULong
        Get
            Return Me.sortOrderField
        End Get
        Set(ByVal value As ULong)
            Me.sortOrderField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property SortOrderSpecified() As Boolean
        Get
            Return Me.sortOrderFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.sortOrderFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' The serializer needs this parameterless constructor to create instances while reading.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
End Namespace
