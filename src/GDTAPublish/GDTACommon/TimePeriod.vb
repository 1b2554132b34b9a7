Namespace GWSDTACommon

    ''' <remarks/>
    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.1"),
     System.Xml.Serialization.XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common"),
     System.Xml.Serialization.XmlInclude(GetType(WeekdayTimePeriodSeries)),
     System.Xml.Serialization.XmlInclude(GetType(YearlyTimePeriodSeries)),
     System.Xml.Serialization.XmlInclude(GetType(MonthlyTimePeriodSeries)),
     System.Xml.Serialization.XmlInclude(GetType(DailyTimePeriodSeries))>
    Partial Public MustInherit Class TimePeriodSeriesBase
        Inherits TimePeriod

    End Class   ' TimePeriodSeriesBase

    ''' <remarks/>
    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.1"),
     System.Xml.Serialization.XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>
    Partial Public Class DailyTimePeriodSeries
        Inherits GWSDTACommon.TimePeriodSeriesBase
    End Class   ' DailyTimePeriodSeries

    ''' <remarks/>
    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.1"),
     System.Xml.Serialization.XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>
    Partial Public Class MonthlyTimePeriodSeries
        Inherits TimePeriodSeriesBase

        ''' <remarks/>
        <System.Xml.Serialization.XmlElement(DataType:="gDay")>
        Public Property StartDay() As String

        ''' <remarks/>
        <System.Xml.Serialization.XmlElement(DataType:="gDay")>
        Public Property EndDay() As String
    End Class   ' MonthlyTimePeriodSeries

    ''' <remarks/>
    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.1"),
     System.Xml.Serialization.XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>
    Partial Public Class YearlyTimePeriodSeries
        Inherits TimePeriodSeriesBase

        ''' <remarks/>
        <System.Xml.Serialization.XmlElement(DataType:="gMonthDay")>
        Public Property StartMonthAndDay() As String

        ''' <remarks/>
        <System.Xml.Serialization.XmlElement(DataType:="gMonthDay")>
        Public Property EndMonthAndDay() As String
    End Class   ' YearlyTimePeriodSeries

    ''' <remarks/>
    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.1"),
     System.Xml.Serialization.XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>
    Partial Public Class WeekdayTimePeriodSeries
        Inherits TimePeriodSeriesBase

        ''' <remarks/>
        <System.Xml.Serialization.XmlArrayItem("Weekday", IsNullable:=False)>
        Public Property Weekdays() As DayOfWeekEnum()
    End Class   ' WeekdayTimePeriodSeries

    ''' <remarks/>
    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.1"),
     System.Xml.Serialization.XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>
    Partial Public Class TimeRange
        Inherits TimePeriod

    End Class   ' TimeRange


End Namespace
