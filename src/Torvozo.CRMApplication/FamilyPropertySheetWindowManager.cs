/*
 * Opens a property sheet window for one family. The public constructor loads the full family view
 * by id; when that view is not null, the internal one wraps it as the single selected object and
 * creates the family property sheet from its short view.
 */
using System.Windows.Forms;
using Torvozo.Application;

using Torvozo.Services;
using Torvozo.CRMServices;
using Torvozo.Resources;
using Torvozo.Resources.B2CCustomer;
using Torvozo.Resources.Family;
using Torvozo.PresentationLayer;
using TorvoZo.Windows.Forms;


namespace Torvozo.CRMApplication
{
    public class FamilyPropertySheetWindowManager : Torvozo.Application.PropertySheetWindowManager
    {
        private PropertySheetFamily _propertySheetControl;


        /// <summary>
        /// The explicit cast lets a null view through, which leaves the window without a selection
        /// or a sheet.
        /// </summary>
        public FamilyPropertySheetWindowManager(LoginView login, string familyId, bool forceReadOnly)
            : this(login, (FamilyView)FamilyServiceManager.MyInstance.GetFullView(login, familyId), forceReadOnly)
        {
        }

        internal FamilyPropertySheetWindowManager(LoginView login, FamilyView family, bool forceReadOnly)
            : base(login, HelperClass.FamilySecondaryWindowManager)
        {
            if (family != null)
            {
                this.SelectedObjects = new IStorableObject[] { new Family(this, login, family) };
                this._propertySheetControl = HelperClass.CreatePropertySheetFamily(this, login, Family.FamilyViewToShortView(family), forceReadOnly, false, string.Empty);
                this.PropertySheetControl = this._propertySheetControl;
            }
        }

        protected override void Dispose(bool disposing)
        {
            // The sheet is disposed only when disposing is true and the base does not yet report
            // itself disposed; base.Dispose runs on every call either way.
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
