// Stand-in for the remote Torvozo configuration service: the sales channels, points of sale and
// notifications kept in the store (Store.cs, configuration.xml).
using System;
using System.Collections.Generic;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;
using GACDTA.ConfigurationService;
using Svc = GACDTA.ConfigurationService.ConfigurationService;

namespace TorvozoDTAServices
{
    [WebService(Namespace = Svc.Ns)]
    public class ConfigurationService : WebService
    {
        private const string Ns = Svc.Ns;

        [WebMethod, SoapDocumentMethod(Ns + "/GetSalesChannels", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlArray(Namespace = Ns)]
        public SalesChannel[] GetSalesChannels([XmlElement(Namespace = Ns)] SalesChannelSearchCriteria SalesChannelSearchCriteria)
        {
            string name = SalesChannelSearchCriteria.Name;
            return Array.FindAll(Store.GetConfiguration().SalesChannels ?? new SalesChannel[0], s => string.IsNullOrEmpty(name) || s.Name == name);
        }

        [WebMethod, SoapDocumentMethod(Ns + "/GetPointOfSales", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlArray(Namespace = Ns)]
        public PointOfSale[] GetPointOfSales([XmlElement(Namespace = Ns)] PointOfSaleSearchCriteria PointOfSaleSearchCriteria)
        {
            string name = PointOfSaleSearchCriteria.Name;
            return Array.FindAll(Store.GetConfiguration().PointOfSales ?? new PointOfSale[0], p => string.IsNullOrEmpty(name) || p.Name == name);
        }

        /// <summary>The notifications valid at ValidAt that name the recipient (or name none).</summary>
        [WebMethod, SoapDocumentMethod(Ns + "/GetNotifications", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlArray(Namespace = Ns)]
        public Notification[] GetNotifications([XmlElement(Namespace = Ns)] NotificationSearchCriteria NotificationSearchCriteria)
        {
            NotificationSearchCriteria c = NotificationSearchCriteria;
            return Array.FindAll(Store.GetConfiguration().Notifications ?? new Notification[0],
                n => n.ValidFrom <= c.ValidAt && c.ValidAt <= n.ValidTo && (n.Recipients == null || n.Recipients.Length == 0 || Array.IndexOf(n.Recipients, c.Recipient) >= 0));
        }
    }
}
