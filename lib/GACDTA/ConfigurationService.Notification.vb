Imports System.Xml.Serialization

Namespace GACDTA.ConfigurationService

    ''' <summary>
    ''' A message of the remote configuration service to the points of sale (products about to
    ''' expire, products to extend), valid from ValidFrom to ValidTo. Its texts are the common
    ''' localized texts of the DTA services.
    ''' </summary>
    Public Class Notification
        Public Id As String
        Public Name As String
        <XmlArrayItem(IsNullable:=False)> Public Description As GWSDTACommon.LocalizedText()
        Public Severity As SeverityTypeEnum
        Public ValidFrom As Date
        Public ValidTo As Date
        <XmlArrayItem("Recipient", IsNullable:=False)> Public Recipients As String()
    End Class

    Public Enum SeverityTypeEnum
        LOW
        MED
        HIGH
    End Enum

End Namespace
