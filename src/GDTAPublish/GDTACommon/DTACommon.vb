' Defines integer-backed enums used in the service's data contracts. Each is marked Serializable
' and given an XML type namespace, so XmlSerializer maps it to a named schema type. XmlSerializer
' writes enum members by name, so renaming a member changes the XML text. The integer values
' matter wherever a value is cast or stored as a number.
Imports GDTAPublish
Namespace Global.GWSDTACommon

    <Serializable(), _
     System.Xml.Serialization.XmlType(Namespace:="http://www.vendor.example/contractor/dtaservice/v9_1/common"), _
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.1")> _
    Public Enum TicketMediaTypeEnum As Integer
        ''' <summary>
        ''' Zero is the default for an unassigned field of this type, so an unset media type reads
        ''' as Undefined.
        ''' </summary>
        Undefined = 0
        Barcode = 1
        Keycard = 2
        Magnet = 3
        Swatch = 4
        Bon = 5
        Keyticket = 6
        Receipt = 7
    End Enum

    <Serializable(), _
     System.Xml.Serialization.XmlType(Namespace:="http://www.vendor.example/contractor/dtaservice/v9_1/permission"), _
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.1")> _
    Public Enum UsageEnum As Integer
        Unknown = 0
        Creation = 1
        Sale = 2
        Passage = 3
        ServiceUsage = 4
        Cancel = 5
        Delete = 6
        ValueChange = 7
        PayLater = 8
        Renewal = 9
        Transfer = 10
        Refund = 11
        Payment = 12
    End Enum

    <Serializable(), _
     System.Xml.Serialization.XmlType(Namespace:="http://www.vendor.example/contractor/dtaservice/v9_1/common"), _
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.1")> _
    Public Enum ValidationTypeEnum As Integer
        TimeDiscount = 0
        PercentageDiscount = 1
        CashDiscount = 2
    End Enum

    <Serializable(), _
     System.Xml.Serialization.XmlType(Namespace:="http://www.vendor.example/contractor/dtaservice/v9_1/common"), _
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.1")> _
    Public Enum ValueUnitEnum As Integer
        Usage = 0
        Point = 1
        ValuePoint = 2
        Year = 3
        Month = 4
        Week = 5
        Day = 6
        Hour = 7
        Minute = 8
        Season = 9
        Seconds = 10
        MeasureUnits = 11
    End Enum

End Namespace
