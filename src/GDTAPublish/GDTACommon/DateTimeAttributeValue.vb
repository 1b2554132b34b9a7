' Carries a date together with its time of day as one concrete AttributeValue. No constructor is
' declared, so callers create it through the implicit parameterless one and set Value afterwards.
Imports System.Xml.Serialization

Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
Partial Public Class DateTimeAttributeValue
    Inherits AttributeValue

    ''' <summary>
    ''' Written as xs:dateTime, so the time of day is kept, unlike DateAttributeValue.
    ''' </summary>
    Private valueField As Date

    ''' <summary>
    ''' An unassigned Value stays at Date's default, midnight on 1 January of year 1, and is still
    ''' written because it has no Specified flag.
    ''' </summary>
    Public Property Value() As Date
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As Date)
            Me.valueField = value
        End Set
    End Property
End Class
End Namespace
