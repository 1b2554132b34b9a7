' Defines the category types that XmlSerializer reads and writes in the common service namespace.
' Category carries an Id, localized name and description arrays, and an optional sort order.
' ConsumerCategory adds nothing and is the base of the date-range and age-range categories, while
' ValidityCategory describes a value with a unit and optional bounds. The XmlInclude attributes
' let a property typed as Category or ConsumerCategory hold any listed subclass, which the
' serializer marks with an xsi:type attribute. Each value property paired with a Boolean
' ...Specified property is written only while that flag is True, and the serializer sets the flag
' when it reads the element; XmlIgnore keeps the flags themselves out of the XML.
Namespace GWSDTACommon

    ''' <remarks/>
    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.1"),
     System.Xml.Serialization.XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common"),
     System.Xml.Serialization.XmlInclude(GetType(ValidityCategory)),
     System.Xml.Serialization.XmlInclude(GetType(ConsumerCategory)),
     System.Xml.Serialization.XmlInclude(GetType(AgeCategory)),
     System.Xml.Serialization.XmlInclude(GetType(DateCategory))>
    Partial Public Class Category

        ''' <remarks/>
        Public Property Id() As String

        ''' <remarks/>
        <System.Xml.Serialization.XmlArrayItem(IsNullable:=False)>
        Public Property Name() As [LocalizedText]()

        ''' <remarks/>
        <System.Xml.Serialization.XmlArrayItem(IsNullable:=False)>
        Public Property Description() As LocalizedText()

        ''' <remarks/>
        Public Property SortOrder() As ULong

        ''' <remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property SortOrderSpecified() As Boolean


        ''' <remarks/>
        Public Sub New(ByVal Id As String)
            ' Sets only Id. Name and Description stay Nothing and SortOrderSpecified stays False,
            ' so SortOrder (0) is left out of the XML until a caller sets the flag.
            MyBase.New()
            Me.Id = Id
        End Sub

        ''' <remarks/>
        Public Sub New()
            ' XmlSerializer needs this public parameterless constructor to create instances while
            ' deserializing. Id then comes from the XML, or stays Nothing if the element is
            ' absent.
            MyBase.New()
        End Sub
    End Class

    ''' <remarks/>
    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.1"),
     System.Xml.Serialization.XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common"),
     System.Xml.Serialization.XmlInclude(GetType(AgeCategory)),
     System.Xml.Serialization.XmlInclude(GetType(DateCategory))>
    Partial Public Class ConsumerCategory
        Inherits Category

        ''' <remarks/>
        Public Sub New()
            ' Has no members of its own; the XmlInclude list above lets a ConsumerCategory
            ' reference carry an AgeCategory or DateCategory through serialization.
            MyBase.New()
        End Sub
    End Class

    ''' <remarks/>
    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.1"),
     System.Xml.Serialization.XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>
    Partial Public Class DateCategory
        Inherits ConsumerCategory

        ''' <remarks/>
        <System.Xml.Serialization.XmlElement(DataType:="date")>
        Public Property FromDate() As Date

        ''' <remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property FromDateSpecified() As Boolean

        ''' <remarks/>
        <System.Xml.Serialization.XmlElement(DataType:="date")>
        Public Property ToDate() As Date

        ''' <remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property ToDateSpecified() As Boolean

        ''' <remarks/>
        <System.Xml.Serialization.XmlElement(DataType:="date")>
        Public Property MaleFromDate() As Date

        ''' <remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property MaleFromDateSpecified() As Boolean

        ''' <remarks/>
        <System.Xml.Serialization.XmlElement(DataType:="date")>
        Public Property MaleToDate() As Date

        ''' <remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property MaleToDateSpecified() As Boolean

        ''' <remarks/>
        <System.Xml.Serialization.XmlElement(DataType:="date")>
        Public Property FemaleFromDate() As Date

        ''' <remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property FemaleFromDateSpecified() As Boolean

        ''' <remarks/>
        <System.Xml.Serialization.XmlElement(DataType:="date")>
        Public Property FemaleToDate() As Date

        ''' <remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property FemaleToDateSpecified() As Boolean

        ''' <remarks/>
        Public Sub New()
            ' Each of the six dates is an auto-property, so assigning it does not touch its
            ' Specified flag: set both, or the date is dropped from the XML. DataType date writes
            ' only the calendar day, so any time of day on the value is lost on output.
            MyBase.New()
        End Sub
    End Class

    ''' <remarks/>
    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.1"),
     System.Xml.Serialization.XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>
    Partial Public Class AgeCategory
        Inherits ConsumerCategory

        ''' <remarks/>
        Public Property MinAgeIncluded() As Int64

        ''' <remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property MinAgeIncludedSpecified() As Boolean

        ''' <remarks/>
        Public Property MaxAgeIncluded() As Int64

        ''' <remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property MaxAgeIncludedSpecified() As Boolean

        ''' <remarks/>
        Public Property MaleMinAgeIncl() As Int64

        ''' <remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property MaleMinAgeInclSpecified() As Boolean

        ''' <remarks/>
        Public Property MaleMaxAgeIncl() As Int64

        ''' <remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property MaleMaxAgeInclSpecified() As Boolean

        ''' <remarks/>
        Public Property FemaleMinAgeIncl() As Int64

        ''' <remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property FemaleMinAgeInclSpecified() As Boolean

        ''' <remarks/>
        Public Property FemaleMaxAgeIncl() As Int64

        ''' <remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property FemaleMaxAgeInclSpecified() As Boolean

        ''' <remarks/>
        Public Sub New()
            ' All six age bounds start at 0 with their flags False, so no bound is written. The
            ' three-argument constructor in the other partial part of this class sets the overall
            ' bounds and their flags together.
            MyBase.New()
        End Sub
    End Class

    ''' <remarks/>
    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.1"),
     System.Xml.Serialization.XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>
    Partial Public Class ValidityCategory
        Inherits Category

        ''' <remarks/>
        Public Property ValidityValue() As Decimal

        ''' <remarks/>
        Public Property ValueUnit() As ValueUnitEnum

        ''' <remarks/>
        Public Property Variable() As Boolean

        ''' <remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property VariableSpecified() As Boolean

        ''' <remarks/>
        Public Property MinValue() As Decimal

        ''' <remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property MinValueSpecified() As Boolean

        ''' <remarks/>
        Public Property MaxValue() As Decimal

        ''' <remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property MaxValueSpecified() As Boolean

        ''' <remarks/>
        Public Sub New()
            ' ValidityValue and ValueUnit have no Specified flag to suppress them, so a fresh
            ' instance writes them as 0 and the enum's zero value. Only Variable, MinValue and
            ' MaxValue are optional.
            MyBase.New()
        End Sub

        ''' <remarks/>
        Public Sub New(ByVal Id As String)
            ' Passes Id to the Category constructor; the validity fields keep their defaults.
            MyBase.New(Id)
        End Sub
    End Class

End Namespace
