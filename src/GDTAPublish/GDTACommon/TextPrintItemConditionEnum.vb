' Enumerates the conditions for printing a catalog text item, serialized by name under the catalog
' XML namespace; Dplus1 is zero and thus the default.
Option Explicit On 
Option Strict On


Imports GDTAPublish
Namespace Global.GWSDTACommon
    <Serializable(), _
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.1"), _
     System.Xml.Serialization.XmlType(Namespace:="http://www.vendor.example/contractor/dtaservice/v9_1/catalog")> _
    Public Enum TextPrintItemConditionEnum As Integer
        Dplus1 = 0
        Predating = 1
        Depot = 2
        NonDepot = 3
        TextExist = 4
        TextNotExist = 5
        Text = 6
    End Enum
End Namespace
