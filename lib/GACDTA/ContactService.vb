Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports GWSDTACommon

Namespace GACDTA.ContactService

    ''' <summary>The client of the remote contact service: contacts, their addresses and photos (types of GWSDTACommon).</summary>
    <WebServiceBinding(Name:="TorvozoContactService", [Namespace]:=TorvozoContactService.Ns)> _
    Public Class TorvozoContactService
        Inherits SoapHttpClientProtocol

        Public Const Ns As String = "http://www.torvozo.com/dtaservice/v9_1/contactservice"

        <SoapDocumentMethod(Ns & "/CreateContact", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Bare)> _
        Public Function CreateContact(<XmlElement([Namespace]:=Ns)> ByVal CreateContactRequest As CreateContactRequest) As <XmlElement([Namespace]:=Ns)> CreateContactResponse
            Return CType(Invoke("CreateContact", New Object() {CreateContactRequest})(0), CreateContactResponse)
        End Function

        <SoapDocumentMethod(Ns & "/UpdateContact", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Bare)> _
        Public Function UpdateContact(<XmlElement([Namespace]:=Ns)> ByVal UpdateContactRequest As UpdateContactRequest) As <XmlElement([Namespace]:=Ns)> UpdateContactResponse
            Return CType(Invoke("UpdateContact", New Object() {UpdateContactRequest})(0), UpdateContactResponse)
        End Function

        <SoapDocumentMethod(Ns & "/GetContact", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Bare)> _
        Public Function GetContact(<XmlElement([Namespace]:=Ns)> ByVal GetContactRequest As GetContactRequest) As <XmlElement([Namespace]:=Ns)> GetContactResponse
            Return CType(Invoke("GetContact", New Object() {GetContactRequest})(0), GetContactResponse)
        End Function

        <SoapDocumentMethod(Ns & "/CreateContactAddress", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Bare)> _
        Public Function CreateContactAddress(<XmlElement([Namespace]:=Ns)> ByVal CreateContactAddressRequest As CreateContactAddressRequest) As <XmlElement([Namespace]:=Ns)> CreateContactAddressResponse
            Return CType(Invoke("CreateContactAddress", New Object() {CreateContactAddressRequest})(0), CreateContactAddressResponse)
        End Function

        <SoapDocumentMethod(Ns & "/UpdateContactAddress", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Bare)> _
        Public Function UpdateContactAddress(<XmlElement([Namespace]:=Ns)> ByVal UpdateContactAddressRequest As UpdateContactAddressRequest) As <XmlElement([Namespace]:=Ns)> UpdateContactAddressResponse
            Return CType(Invoke("UpdateContactAddress", New Object() {UpdateContactAddressRequest})(0), UpdateContactAddressResponse)
        End Function

        <SoapDocumentMethod(Ns & "/GetContactAddress", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Bare)> _
        Public Function GetContactAddress(<XmlElement([Namespace]:=Ns)> ByVal GetContactAddressRequest As GetContactAddressRequest) As <XmlElement([Namespace]:=Ns)> GetContactAddressResponse
            Return CType(Invoke("GetContactAddress", New Object() {GetContactAddressRequest})(0), GetContactAddressResponse)
        End Function

        <SoapDocumentMethod(Ns & "/SaveContactImage", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Bare)> _
        Public Function SaveContactImage(<XmlElement([Namespace]:=Ns)> ByVal SaveContactImageRequest As SaveContactImageRequest) As <XmlElement([Namespace]:=Ns)> SaveContactImageResponse
            Return CType(Invoke("SaveContactImage", New Object() {SaveContactImageRequest})(0), SaveContactImageResponse)
        End Function

        <SoapDocumentMethod(Ns & "/DeleteContactImage", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Bare)> _
        Public Function DeleteContactImage(<XmlElement([Namespace]:=Ns)> ByVal DeleteContactImageRequest As DeleteContactImageRequest) As <XmlElement([Namespace]:=Ns)> DeleteContactImageResponse
            Return CType(Invoke("DeleteContactImage", New Object() {DeleteContactImageRequest})(0), DeleteContactImageResponse)
        End Function
    End Class

    Public Class CreateContactRequest
        Public Contact As Contact
    End Class

    Public Class CreateContactResponse
        Public ContactId As String
    End Class

    Public Class UpdateContactRequest
        Public Contact As Contact
    End Class

    Public Class UpdateContactResponse
        Public ContactId As String
    End Class

    Public Class GetContactRequest
        Public ContactId As String
    End Class

    Public Class GetContactResponse
        Public Contact As Contact
    End Class

    Public Class CreateContactAddressRequest
        Public Address As Address
    End Class

    Public Class CreateContactAddressResponse
        Public AddressId As String
    End Class

    Public Class UpdateContactAddressRequest
        Public Address As Address
    End Class

    Public Class UpdateContactAddressResponse
        Public AddressId As String
    End Class

    Public Class GetContactAddressRequest
        Public AddressId As String
    End Class

    Public Class GetContactAddressResponse
        Public Address As Address
    End Class

    Public Class SaveContactImageRequest
        Public B2CContactId As String
        Public Image As Image
    End Class

    Public Class SaveContactImageResponse
    End Class

    Public Class DeleteContactImageRequest
        Public B2CContactId As String
    End Class

    Public Class DeleteContactImageResponse
    End Class

End Namespace
