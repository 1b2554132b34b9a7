' Defines catalog ticket erase modes for XML serialization; None is zero, the default for an unset
' value.
Imports GDTAPublish
Namespace Global.GWSDTACommon
	<Serializable(), _
	 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.1"), _
	 System.Xml.Serialization.XmlType(Namespace:="http://www.vendor.example/contractor/dtaservice/v9_1/catalog")> _
	Public Enum TicketEraseModeEnum As Integer
		None = 0
		Standard = 1
		Fast = 2
	End Enum
End Namespace
