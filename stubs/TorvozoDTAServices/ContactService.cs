// Stand-in for the remote Torvozo contact service: keeps contacts, their addresses and photos in
// the store (Store.cs) and gives new ones an id.
using System;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;
using GWSDTACommon;
using GACDTA.ContactService;

namespace TorvozoDTAServices
{
    [WebService(Namespace = TorvozoContactService.Ns)]
    public class ContactService : WebService
    {
        private const string Ns = TorvozoContactService.Ns;

        [WebMethod, SoapDocumentMethod(Ns + "/CreateContact", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement(Namespace = Ns)]
        public CreateContactResponse CreateContact([XmlElement(Namespace = Ns)] CreateContactRequest CreateContactRequest)
        {
            Contact c = CreateContactRequest.Contact;
            c.Id = Guid.NewGuid().ToString();
            Store.Save("contacts", c.Id, c);
            return new CreateContactResponse { ContactId = c.Id };
        }

        [WebMethod, SoapDocumentMethod(Ns + "/UpdateContact", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement(Namespace = Ns)]
        public UpdateContactResponse UpdateContact([XmlElement(Namespace = Ns)] UpdateContactRequest UpdateContactRequest)
        {
            Contact c = UpdateContactRequest.Contact;
            Contact old = Load(c.Id);
            var b2c = c as B2CContact;
            if (b2c != null && b2c.Photo == null && old is B2CContact) b2c.Photo = ((B2CContact)old).Photo;
            Store.Save("contacts", c.Id, c);
            return new UpdateContactResponse { ContactId = c.Id };
        }

        [WebMethod, SoapDocumentMethod(Ns + "/GetContact", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement(Namespace = Ns)]
        public GetContactResponse GetContact([XmlElement(Namespace = Ns)] GetContactRequest GetContactRequest)
        {
            return new GetContactResponse { Contact = Load(GetContactRequest.ContactId) };
        }

        [WebMethod, SoapDocumentMethod(Ns + "/CreateContactAddress", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement(Namespace = Ns)]
        public CreateContactAddressResponse CreateContactAddress([XmlElement(Namespace = Ns)] CreateContactAddressRequest CreateContactAddressRequest)
        {
            Address a = CreateContactAddressRequest.Address;
            a.Id = Guid.NewGuid().ToString();
            Store.Save("addresses", a.Id, a);
            return new CreateContactAddressResponse { AddressId = a.Id };
        }

        [WebMethod, SoapDocumentMethod(Ns + "/UpdateContactAddress", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement(Namespace = Ns)]
        public UpdateContactAddressResponse UpdateContactAddress([XmlElement(Namespace = Ns)] UpdateContactAddressRequest UpdateContactAddressRequest)
        {
            Address a = UpdateContactAddressRequest.Address;
            if (Store.Load<Address>("addresses", a.Id) == null) throw new SoapException("Unknown address", SoapException.ClientFaultCode);
            Store.Save("addresses", a.Id, a);
            return new UpdateContactAddressResponse { AddressId = a.Id };
        }

        [WebMethod, SoapDocumentMethod(Ns + "/GetContactAddress", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement(Namespace = Ns)]
        public GetContactAddressResponse GetContactAddress([XmlElement(Namespace = Ns)] GetContactAddressRequest GetContactAddressRequest)
        {
            Address a = Store.Load<Address>("addresses", GetContactAddressRequest.AddressId);
            if (a == null) throw new SoapException("Unknown address", SoapException.ClientFaultCode);
            return new GetContactAddressResponse { Address = a };
        }

        [WebMethod, SoapDocumentMethod(Ns + "/SaveContactImage", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement(Namespace = Ns)]
        public SaveContactImageResponse SaveContactImage([XmlElement(Namespace = Ns)] SaveContactImageRequest SaveContactImageRequest)
        {
            B2CContact c = Load(SaveContactImageRequest.B2CContactId) as B2CContact;
            if (c == null) throw new SoapException("Not a B2C contact", SoapException.ClientFaultCode);
            c.Photo = SaveContactImageRequest.Image;
            Store.Save("contacts", c.Id, c);
            return new SaveContactImageResponse();
        }

        [WebMethod, SoapDocumentMethod(Ns + "/DeleteContactImage", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement(Namespace = Ns)]
        public DeleteContactImageResponse DeleteContactImage([XmlElement(Namespace = Ns)] DeleteContactImageRequest DeleteContactImageRequest)
        {
            B2CContact c = Load(DeleteContactImageRequest.B2CContactId) as B2CContact;
            if (c == null) throw new SoapException("Not a B2C contact", SoapException.ClientFaultCode);
            c.Photo = null;
            Store.Save("contacts", c.Id, c);
            return new DeleteContactImageResponse();
        }

        private static Contact Load(string id)
        {
            Contact c = Store.Load<Contact>("contacts", id);
            if (c == null) throw new SoapException("Unknown contact", SoapException.ClientFaultCode);
            return c;
        }
    }
}
