Imports System.Xml.Serialization

Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common"), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(DateAttributeValue)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(DateTimeAttributeValue)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IntAttributeValue)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(LongAttributeValue)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(BooleanAttributeValue)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(UnsignedLongAttributeValue)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(DecimalAttributeValue)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(StringAttributeValue)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(BinaryAttributeValue)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(ImageAttributeValue))> _
Partial Public MustInherit Class AttributeValue

End Class
End Namespace
