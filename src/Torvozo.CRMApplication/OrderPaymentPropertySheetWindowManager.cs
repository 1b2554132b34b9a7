/*
 * Opens a property sheet window for one order payment. The payment is fetched by id through the
 * order service, wrapped as the window's single selected object and shown through a payment
 * property sheet control, which the manager disposes along with itself.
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
    public class OrderPaymentPropertySheetWindowManager : Torvozo.Application.PropertySheetWindowManager
    {
        private PropertySheetOrderPayment _propertySheetControl;


        /// <summary>
        /// Payments are loaded through the order service manager; a null result passes the cast and
        /// leaves the window empty, while a view of another type throws.
        /// </summary>
        public OrderPaymentPropertySheetWindowManager(LoginView login, string orderPaymentId, bool forceReadOnly)
            : this(login, (OrderPaymentView)OrderServiceManager.MyInstance.GetFullView(login, orderPaymentId), forceReadOnly)
        {
        }

        internal OrderPaymentPropertySheetWindowManager(LoginView login, OrderPaymentView orderPayment, bool forceReadOnly)
            : base(login, HelperClass.OrderPaymentSecondaryWindowManager)
        {
            if (orderPayment != null)
            {
                this.SelectedObjects = new IStorableObject[] { new OrderPayment(this, login, orderPayment) };
                this._propertySheetControl = HelperClass.CreatePropertySheetOrderPayment(this, login, OrderPayment.OrderPaymentViewToShortView(orderPayment), forceReadOnly, false);
                this.PropertySheetControl = this._propertySheetControl;
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (!base.Disposed)
            {
                // The field is null when the constructor got no payment view, hence the check.
                if (disposing && this._propertySheetControl != null)
                {
                    this._propertySheetControl.Dispose();
                }
            }
            base.Dispose(disposing);
        }
    }
}
