/*
 * Opens a property sheet window for one customer contact. The public constructor loads the full
 * view by id and hands it to the internal one. That constructor wraps the view in a B2C customer,
 * B2B customer or customer group object according to its contact type, makes that object the
 * window's single selected object and builds the matching property sheet control. The manager
 * keeps that control and disposes it along with itself.
 */
using System.Windows.Forms;
using Torvozo.Application;

using Torvozo.Services;
using Torvozo.CRMServices;
using Torvozo.Resources;
using Torvozo.Resources.B2CCustomer;
using Torvozo.PresentationLayer;
using TorvoZo.Windows.Forms;


namespace Torvozo.CRMApplication
{
    public class B2CCustomerPropertySheetWindowManager : Torvozo.Application.PropertySheetWindowManager
    {
        private PropertySheetB2CCustomer _propertySheetControl;


        /// <summary>
        /// A null view from the service passes the explicit cast and yields a window with no
        /// selection and no sheet; a view of any other type makes the cast throw.
        /// </summary>
        public B2CCustomerPropertySheetWindowManager(LoginView login, string b2cCustomerId, bool forceReadOnly, bool calledByCashDesk)
            : this(login, (B2CCustomerView)B2CCustomerServiceManager.MyInstance.GetFullView(login, b2cCustomerId), forceReadOnly, calledByCashDesk)
        {
        }

        internal B2CCustomerPropertySheetWindowManager(LoginView login, B2CCustomerView b2cCustomer, bool forceReadOnly, bool calledByCashDesk)
            : base(login, HelperClass.B2CCustomerSecondaryWindowManager)
        {
            if (b2cCustomer != null)
            {
                BasicB2CCustomer tempCustomer = null;
                // Any contact type other than B2CCustomer and B2BCustomer falls through to the
                // customer group wrapper.
                if (b2cCustomer.ContactType == B2CCustomerContactTypeEnum.B2CCustomer)
                {
                    tempCustomer = new B2CCustomer(this, login, b2cCustomer, false);
                }
                else if (b2cCustomer.ContactType == B2CCustomerContactTypeEnum.B2BCustomer)
                {
                    tempCustomer = new B2BCustomer(this, login, b2cCustomer, false);
                }
                else
                {
                    tempCustomer = new B2CCustomerGroup(this, login, b2cCustomer, false);
                }
                this.SelectedObjects = new IStorableObject[] { tempCustomer };
                // The sheet's short view is derived from the wrapper object rather than from the
                // raw view.
                this._propertySheetControl = HelperClass.CreatePropertySheetB2CCustomer(this, login, BasicB2CCustomer.BasicB2CCustomerToShortView(tempCustomer), forceReadOnly, false, calledByCashDesk);
                this.PropertySheetControl = this._propertySheetControl;
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (!base.Disposed)
            {
                if (disposing && this._propertySheetControl != null)
                {
                    this._propertySheetControl.Dispose();
                }
            }
            base.Dispose(disposing);
        }
    }
}
