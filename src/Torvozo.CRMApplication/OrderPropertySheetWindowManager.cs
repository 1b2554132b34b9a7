/*
 * Opens a property sheet window for one order. The secondary window manager is chosen from the
 * order's status before the window is built. The order is then wrapped as the single selected
 * object and shown in an order property sheet, which is disposed along with the manager.
 */
using System.Windows.Forms;
using Torvozo.Application;

using Torvozo.Services;
using Torvozo.CRMServices;
using Torvozo.Resources;
using Torvozo.Resources.Order;
using Torvozo.PresentationLayer;
using TorvoZo.Windows.Forms;


namespace Torvozo.CRMApplication
{
    public class OrderPropertySheetWindowManager : Torvozo.Application.PropertySheetWindowManager
    {
        private PropertySheetOrder _propertySheetControl;


        public OrderPropertySheetWindowManager(LoginView login, string orderId, bool forceReadOnly)
            : this(login, (OrderView)OrderServiceManager.MyInstance.GetFullView(login, orderId), forceReadOnly)
        {
        }

        internal OrderPropertySheetWindowManager(LoginView login, OrderView order, bool forceReadOnly)
            : base(login, GetSecondaryWindowManager(order))
        {
            if (order != null)
            {
                this.SelectedObjects = new IStorableObject[] { new Order(this, login, order) };
                this._propertySheetControl = HelperClass.CreatePropertySheetOrder(this, login, Order.OrderViewToShortView(order), forceReadOnly, false);
                this.PropertySheetControl = this._propertySheetControl;
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (!base.Disposed)
            {
                // Skipped when no order view was given, since the field then stays null.
                if (disposing && this._propertySheetControl != null)
                {
                    this._propertySheetControl.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Pending and Produced orders get their own managers; every other status, and a null
        /// order, get the generic order manager. For example, a view with status Produced yields
        /// ProducedOrderSecondaryWindowManager.
        /// </summary>
        private static SecondaryWindowManager GetSecondaryWindowManager(OrderView order)
        {
            if (order != null)
            {
                switch (order.Status)
                {
                    case OrderStatusEnum.Pending:
                        return HelperClass.PendingOrderSecondaryWindowManager;
                    case OrderStatusEnum.Produced:
                        return HelperClass.ProducedOrderSecondaryWindowManager;
                    default:
                        return HelperClass.OrderSecondaryWindowManager;
                }
            }
            return HelperClass.OrderSecondaryWindowManager;
        }
    }
}
