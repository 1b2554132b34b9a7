// Stand-in for the remote Torvozo sales service: keeps the orders of the points of sale in the
// store (Store.cs), gives them an id and a confirmation number, checks the data carriers that
// products are to be issued on, and records the production and barcodes of reserved orders.
using System;
using System.Collections.Generic;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;
using GWSDTACommon;
using GACDTA.SalesService;

namespace TorvozoDTAServices
{
    [WebService(Namespace = TorvozoSalesService.Ns)]
    public class SalesService : WebService
    {
        private const string Ns = TorvozoSalesService.Ns;
        private static readonly object Lock = new object();
        /// <summary>The history entries of an order item: its state (Produced, Canceled) and its printed barcodes.</summary>
        public const string StateField = "State", Produced = "Produced", BarcodeField = "Barcode";

        [WebMethod, SoapDocumentMethod(Ns + "/CreateOrder", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement(Namespace = Ns)]
        public CreateOrderResponse CreateOrder([XmlElement(Namespace = Ns)] CreateOrderRequest CreateOrderRequest)
        {
            Order o = CreateOrderRequest.Order;
            if (o == null || o.OrderItems == null || o.OrderItems.Length == 0) throw new SoapException("Empty order", SoapException.ClientFaultCode);
            foreach (OrderItem oi in o.OrderItems)
            {
                Product p;
                if (Store.FindProduct(oi.ProductId, out p) == null) throw new SoapException("Unknown product " + oi.ProductId, SoapException.ClientFaultCode);
            }
            lock (Lock)
            {
                o.Id = Guid.NewGuid().ToString();
                o.ConfirmationNumber = (100001 + Store.Count("orders")).ToString();
                int n = 0;
                foreach (OrderItem oi in o.OrderItems)
                    if (string.IsNullOrEmpty(oi.Id)) oi.Id = o.Id + "-" + (++n);
                Store.Save("orders", o.Id, o);
            }
            return new CreateOrderResponse { OrderId = o.Id, ConfirmationNumber = o.ConfirmationNumber };
        }

        /// <summary>An order by its id or, when none is given, by its confirmation number.</summary>
        [WebMethod, SoapDocumentMethod(Ns + "/GetOrder", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement(Namespace = Ns)]
        public GetOrderResponse GetOrder([XmlElement(Namespace = Ns)] GetOrderRequest GetOrderRequest)
        {
            return new GetOrderResponse { Order = Find(GetOrderRequest.OrderId, GetOrderRequest.ConfirmationNumber) };
        }

        /// <summary>
        /// Whether a product may be issued on a data carrier: the product must be in a catalogue
        /// and, when asked, not already issued on that carrier in another order.
        /// </summary>
        [WebMethod, SoapDocumentMethod(Ns + "/ValidateIdentification", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement(Namespace = Ns)]
        public ValidateIdentificationResponse ValidateIdentification([XmlElement(Namespace = Ns)] ValidateIdentificationRequest ValidateIdentificationRequest)
        {
            ValidateIdentificationRequest r = ValidateIdentificationRequest;
            var answer = new ValidateIdentificationResponse { Result = IdentificationValidationEnum.Success };
            DataCarrierDescriptor dc = r.DataCarrier;
            if (dc == null || string.IsNullOrEmpty(dc.SerialNumber)) { answer.Result = IdentificationValidationEnum.UnknownChipId; return answer; }
            if (string.IsNullOrEmpty(r.ProductId)) return answer;
            Product p;
            if (Store.FindProduct(r.ProductId, out p) == null) { answer.Result = IdentificationValidationEnum.ProductNotFound; return answer; }
            if (r.CheckIssuedProducts)
                foreach (Order o in Store.All<Order>("orders"))
                    foreach (OrderItem oi in o.OrderItems ?? new OrderItem[0])
                        if (oi.ProductId == r.ProductId && oi is TicketOrderItem)
                            foreach (TicketItem t in ((TicketOrderItem)oi).TicketItems ?? new TicketItem[0])
                                foreach (Identification id in t.Identifications ?? new Identification[0])
                                {
                                    var d = id as DataCarrierDescriptor;
                                    if (d != null && d.ChipId == dc.ChipId && d.SerialNumber == dc.SerialNumber)
                                    { answer.Result = IdentificationValidationEnum.AlreadyIssuedProductOnMedia; return answer; }
                                }
            return answer;
        }

        /// <summary>Marks a reserved order as produced (its items get the state Produced).</summary>
        [WebMethod, SoapDocumentMethod(Ns + "/CommitOrder", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement(Namespace = Ns)]
        public CommitOrderResponse CommitOrder([XmlElement(Namespace = Ns)] CommitOrderRequest CommitOrderRequest)
        {
            lock (Lock)
            {
                Order o = Find(CommitOrderRequest.OrderId, null);
                foreach (OrderItem oi in o.OrderItems ?? new OrderItem[0])
                {
                    if (StateOf(oi) == Produced) throw new SoapException("Order already produced", SoapException.ClientFaultCode);
                    AddHistory(oi, StateField, Produced);
                }
                Store.Save("orders", o.Id, o);
            }
            return new CommitOrderResponse();
        }

        /// <summary>Records the barcodes (serial number and permission) printed for the items of an order.</summary>
        [WebMethod, SoapDocumentMethod(Ns + "/UpdateBarcodeIds", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement(Namespace = Ns)]
        public UpdateBarcodeIdsResponse UpdateBarcodeIds([XmlElement(Namespace = Ns)] UpdateBarcodeIdsRequest UpdateBarcodeIdsRequest)
        {
            lock (Lock)
            {
                Order o = Find(UpdateBarcodeIdsRequest.OrderId, null);
                foreach (OrderItemBarcodeId b in UpdateBarcodeIdsRequest.BarcodeIds ?? new OrderItemBarcodeId[0])
                {
                    OrderItem oi = Array.Find(o.OrderItems ?? new OrderItem[0], x => x.Id == b.OrderItemId);
                    if (oi == null) throw new SoapException("Unknown order item " + b.OrderItemId, SoapException.ClientFaultCode);
                    AddHistory(oi, BarcodeField, b.SerialNumber + "|" + b.PermissionId);
                }
                Store.Save("orders", o.Id, o);
            }
            return new UpdateBarcodeIdsResponse();
        }

        private static Order Find(string id, string confirmationNumber)
        {
            Order o = null;
            if (!string.IsNullOrEmpty(id)) o = Store.Load<Order>("orders", id);
            else if (!string.IsNullOrEmpty(confirmationNumber))
                o = Store.All<Order>("orders").Find(x => x.ConfirmationNumber == confirmationNumber);
            if (o == null) throw new SoapException("Unknown order", SoapException.ClientFaultCode);
            return o;
        }

        private static string StateOf(OrderItem oi)
        {
            string state = null;
            foreach (OrderStateHistory h in oi.OrderStateHistories ?? new OrderStateHistory[0])
                if (h.FieldName == StateField) state = h.FieldValue;
            return state;
        }

        private static void AddHistory(OrderItem oi, string field, string value)
        {
            var list = new List<OrderStateHistory>(oi.OrderStateHistories ?? new OrderStateHistory[0]);
            list.Add(new OrderStateHistory { FieldName = field, FieldValue = value, ChangedAt = DateTime.Now });
            oi.OrderStateHistories = list.ToArray();
        }
    }
}
