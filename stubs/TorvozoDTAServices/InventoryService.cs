// Stand-in for the remote Torvozo inventory service: catalogues, their versions and contractors,
// price lists, prices and attribute types, read from the store (Store.cs).
using System;
using System.Collections.Generic;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;
using GWSDTACommon;

namespace TorvozoDTAServices
{
    [WebService(Namespace = TorvozoInventoryService.Ns)]
    public class InventoryService : WebService
    {
        private const string Ns = TorvozoInventoryService.Ns;

        [WebMethod, SoapDocumentMethod(Ns + "/GetCatalog", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement(Namespace = Ns)]
        public GetCatalogResponse GetCatalog([XmlElement(Namespace = Ns)] GetCatalogRequest GetCatalogRequest)
        {
            StoredCatalog c = Store.GetCatalog(GetCatalogRequest.ProductSearchCriteria.CatalogId);
            if (c == null) throw new SoapException("Unknown catalog", SoapException.ClientFaultCode);
            return new GetCatalogResponse { Catalog = c.Catalog };
        }

        /// <summary>The catalogues of the sales channel (all when the catalogue names none) and their contractors.</summary>
        [WebMethod, SoapDocumentMethod(Ns + "/GetCatalogInfos", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement(Namespace = Ns)]
        public GetCatalogInfosResponse GetCatalogInfos([XmlElement(Namespace = Ns)] GetCatalogInfosRequest GetCatalogInfosRequest)
        {
            var infos = new List<CatalogInfo>();
            var contractors = new List<Contractor>();
            foreach (StoredCatalog c in Store.All<StoredCatalog>("catalogs"))
            {
                if (!string.IsNullOrEmpty(c.SalesChannelName) && c.SalesChannelName != GetCatalogInfosRequest.SalesChannelName) continue;
                infos.Add(new CatalogInfo { CatalogId = c.Catalog.CatalogId, ContractorId = c.Contractor.Id, Name = c.Catalog.CatalogId });
                if (!contractors.Exists(x => x.Id == c.Contractor.Id)) contractors.Add(c.Contractor);
            }
            return new GetCatalogInfosResponse { CatalogInfos = infos.ToArray(), Contractors = contractors.ToArray() };
        }

        [WebMethod, SoapDocumentMethod(Ns + "/GetCatalogVersion", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement(Namespace = Ns)]
        public GetCatalogVersionResponse GetCatalogVersion([XmlElement(Namespace = Ns)] GetCatalogVersionRequest GetCatalogVersionRequest)
        {
            StoredCatalog c = Store.GetCatalog(GetCatalogVersionRequest.CatalogId);
            if (c == null) throw new SoapException("Unknown catalog", SoapException.ClientFaultCode);
            return new GetCatalogVersionResponse { Version = c.Version };
        }

        [WebMethod, SoapDocumentMethod(Ns + "/GetPriceList", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement(Namespace = Ns)]
        public GetPriceListResponse GetPriceList([XmlElement(Namespace = Ns)] GetPriceListRequest GetPriceListRequest)
        {
            foreach (StoredCatalog c in Store.All<StoredCatalog>("catalogs"))
            {
                PriceList pl = FindPriceList(c.Catalog, GetPriceListRequest.PriceListId);
                if (pl != null) return new GetPriceListResponse { PriceList = pl };
            }
            throw new SoapException("Unknown price list", SoapException.ClientFaultCode);
        }

        /// <summary>
        /// The lowest unit price of the price lists that the product's price maps give for the
        /// consumer and price category (a map without a category holds for all; a request without
        /// one, as the import's, takes every map), valid at the validity start, for the quantity
        /// and for the package or main product it is an item of.
        /// </summary>
        [WebMethod, SoapDocumentMethod(Ns + "/CalculatePrice", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement(Namespace = Ns)]
        public CalculatePriceResponse CalculatePrice([XmlElement(Namespace = Ns)] CalculatePriceRequest CalculatePriceRequest)
        {
            CalculatePriceRequest r = CalculatePriceRequest;
            Product p;
            StoredCatalog c = Store.FindProduct(r.ProductId, out p);
            if (c == null) throw new SoapException("Unknown product " + r.ProductId, SoapException.ClientFaultCode);
            CalculatedPrice best = null;
            foreach (PriceMap map in p.PriceMaps ?? new PriceMap[0])
            {
                if (!Fits(map.ConsumerCategoryId, r.ConsumerCategoryId) || !Fits(map.PriceCategoryId, r.PriceCategoryId)) continue;
                foreach (string id in map.PriceListId ?? new string[0])
                {
                    PriceList pl = FindPriceList(c.Catalog, id);
                    if (pl == null || pl.PriceListItem == null) continue;
                    if (r.ValidityStartSpecified && ((pl.ValidityStartDateSpecified && r.ValidityStart < pl.ValidityStartDate) || (pl.ValidityEndDateSpecified && r.ValidityStart > pl.ValidityEndDate))) continue;
                    foreach (PriceListItem item in pl.PriceListItem)
                    {
                        if (item.UnitPrice == null || (item.PackageItemOfId ?? "") != (r.PackageItemOfId ?? "") || (item.AdditionalProductItemOfId ?? "") != (r.AdditionalProductItemOfId ?? "")) continue;
                        if (item.QuantitySpecified && r.QuantitySpecified && item.Quantity > r.Quantity) continue;
                        if (best == null || item.UnitPrice.Amount < best.BestPrice.Amount)
                            best = new CalculatedPrice { BestPrice = item.UnitPrice, BestPriceRule = new Rule { Name = pl.Id }, Attributes = item.Attributes };
                    }
                }
            }
            if (best == null) throw new SoapException("No price for " + r.ProductId, SoapException.ClientFaultCode);
            return new CalculatePriceResponse { CalculatedPrice = best };
        }

        [WebMethod, SoapDocumentMethod(Ns + "/GetAttributeType", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement(Namespace = Ns)]
        public GetAttributeTypeResponse GetAttributeType([XmlElement(Namespace = Ns)] GetAttributeTypeRequest GetAttributeTypeRequest)
        {
            foreach (StoredCatalog c in Store.All<StoredCatalog>("catalogs"))
                foreach (AttributeType t in c.Catalog.AttributeTypes ?? new AttributeType[0])
                    if (t.Id == GetAttributeTypeRequest.AttributeTypeId) return new GetAttributeTypeResponse { AttributeType = t };
            throw new SoapException("Unknown attribute type", SoapException.ClientFaultCode);
        }

        [WebMethod, SoapDocumentMethod(Ns + "/GetAttributeTypes", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement(Namespace = Ns)]
        public GetAttributeTypesResponse GetAttributeTypes([XmlElement(Namespace = Ns)] GetAttributeTypesRequest GetAttributeTypesRequest)
        {
            StoredCatalog c = Store.GetCatalog(GetAttributeTypesRequest.CatalogId);
            if (c == null) throw new SoapException("Unknown catalog", SoapException.ClientFaultCode);
            return new GetAttributeTypesResponse { AttributeTypes = c.Catalog.AttributeTypes };
        }

        private static bool Fits(string mapped, string asked)
        {
            return string.IsNullOrEmpty(mapped) || string.IsNullOrEmpty(asked) || mapped == asked;
        }

        private static PriceList FindPriceList(Catalog c, string id)
        {
            foreach (PriceList pl in c.PriceLists ?? new PriceList[0])
                if (pl.Id == id) return pl;
            return null;
        }
    }
}
