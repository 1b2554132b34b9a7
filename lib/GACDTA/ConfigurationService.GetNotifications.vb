Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace GACDTA.ConfigurationService

    Partial Public Class ConfigurationService

        <SoapDocumentMethod(Ns & "/GetNotifications", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Bare)> _
        Public Function GetNotifications(<XmlElement([Namespace]:=Ns)> ByVal NotificationSearchCriteria As NotificationSearchCriteria) As <XmlArray([Namespace]:=Ns)> Notification()
            Return CType(Invoke("GetNotifications", New Object() {NotificationSearchCriteria})(0), Notification())
        End Function
    End Class

    ''' <summary>The notifications for one recipient (the point of sale's short name) valid at ValidAt.</summary>
    Public Class NotificationSearchCriteria
        Public Recipient As String
        Public ValidAt As Date
    End Class

End Namespace
