/*
 * Wraps one B2B customer record (a B2BCustomerView) as a storable object that can be cloned,
 * saved, deleted and reloaded. Every service call goes through the B2BCustomerServiceManager
 * singleton with the login given at construction. Save and Delete first ask the service for the
 * right to act, treat a missing answer as permission, and report each validation result through
 * the owning window manager. Editing InternalReference raises PropertyChanged and then
 * SaveRequired. A successful save stores the customer's Id in a static value that all instances
 * share.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Reflection;

using TorvoZo.Windows.Forms;

using Torvozo.Services;
using Torvozo.Application;
using Torvozo.ConfiguratorServices;
using Torvozo.ConfiguratorPresentationLayer;
using Torvozo.PresentationLayer;


namespace Torvozo.ConfiguratorApplication
{
    class B2BCustomer : StorableObject, INotifyPropertyChanged 
    {
        /// <summary>
        /// A null view is replaced by an empty one, so every member can read _b2bCustomerView
        /// without a null check.
        /// </summary>
        public B2BCustomer(IWindowManager windowManagerOwner, LoginView login, B2BCustomerView b2bView)
        {
            _login = login;
            _windowManagerOwner = windowManagerOwner;
            _b2bCustomerView = (b2bView == null) ? new B2BCustomerView() : b2bView;
        }

        /// <summary>
        /// The Id has no setter here, so it changes only when Retrieve or Clone supplies a
        /// different view.
        /// </summary>
        public String Id 
        {
            get { return _b2bCustomerView.Id; }
        }

        public String InternalReference
        {
            get { return _b2bCustomerView.InternalReference; }
            set
            {
                // Assigning the current value does nothing, so an unchanged edit never marks the
                // object as needing a save.
                if (value != this.InternalReference)
                {
                    _b2bCustomerView.InternalReference = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("InternalReference"));
                }
            }
        }


        #region IStorableObject Members

        public override object UniqueId
        {
            get { return this.Id; }
        }

        /// <summary>
        /// The service builds the duplicate view; if it returns null, the copy wraps an empty view.
        /// The copy keeps the same login and window manager.
        /// </summary>
        public override object Clone()
        {
            B2BCustomerView b2bView = (B2BCustomerView)B2BCustomerServiceManager.MyInstance.DuplicateObject(_login, _b2bCustomerView);
            if (b2bView == null)
            {
                b2bView = new B2BCustomerView();
            }
            return new B2BCustomer(_windowManagerOwner, _login, b2bView);
        }

        public override void Save()
        {
            // The rights check is sent as a ShortView built from the view. A null answer counts as
            // allowed, the same as Value == true.
            ValidationView rightsValidationView = B2BCustomerServiceManager.MyInstance.GetObjectRight(_login, B2BCustomerViewToShortView(_b2bCustomerView), ObjectFunctionEnum.Update);
            ValidationView updateValidationView = null;
            if (rightsValidationView == null || rightsValidationView.Value)
            {
                // When rights are denied, updateValidationView stays null and no update is
                // attempted.
                updateValidationView = B2BCustomerServiceManager.MyInstance.UpdateObject(_login, _b2bCustomerView);
            }

            // Every public property is announced as changed after the attempt, whether or not it
            // succeeded, so bound views re-read the data. These announcements do not raise
            // SaveRequired.
            PropertyInfo[] propertyInfos = typeof(B2BCustomer).GetProperties();
            foreach (PropertyInfo propertyInfo in propertyInfos)
            {
                if (PropertyChanged != null)
                {
                    PropertyChanged(this, new PropertyChangedEventArgs(propertyInfo.Name));
                }
            }

            // Messages are shown only after the bulk notifications, so bound views are already
            // refreshed when the messages appear.
            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, rightsValidationView);
            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, updateValidationView);

            // Both results must be null or true. A denied right or a failed update leaves the
            // stored Id unchanged.
            if ((rightsValidationView == null || rightsValidationView.Value) &&
                (updateValidationView == null || updateValidationView.Value))
            {
                LastSavedObjectIdToSelect = this.Id;
            }
        }

        /// <summary>
        /// Unlike Save, the rights message is shown before the removal is attempted. Nothing is
        /// raised through PropertyChanged here.
        /// </summary>
        public override void Delete()
        {
            ValidationView rightsValidationView = B2BCustomerServiceManager.MyInstance.GetObjectRight(_login, B2BCustomerViewToShortView(_b2bCustomerView), ObjectFunctionEnum.Remove);
            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, rightsValidationView);
            ValidationView removeValidationView = null;
            if (rightsValidationView == null || rightsValidationView.Value)
            {
                removeValidationView = B2BCustomerServiceManager.MyInstance.RemoveObject(_login, _b2bCustomerView);
            }
            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, removeValidationView);
        }

        /// <summary>
        /// Reloads the full view by the current Id, replacing the wrapped view. A null result
        /// leaves an empty view, so Id then reads from that empty view. No change notification is
        /// raised.
        /// </summary>
        public override void Retrieve()
        {
            _b2bCustomerView = (B2BCustomerView)B2BCustomerServiceManager.MyInstance.GetFullView(_login, this.Id);
            if (_b2bCustomerView == null)
            {
                _b2bCustomerView = new B2BCustomerView();
            }
        }

        #endregion


        #region INotifyPropertyChanged Members

        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, e);
            }
            // Every change notification raised here also signals that the object needs saving.
            this.OnSaveRequired(EventArgs.Empty);
        }

        #endregion
        

        /// <summary>
        /// For example, a text of "North" and a reference of "R7" give "North (R7)". An empty text
        /// gives "(R7)". An empty reference returns the text unchanged.
        /// </summary>
        public override string ToString()
        {
            String result = _b2bCustomerView.StringRepresentation;
            if (!String.IsNullOrEmpty(result) && !String.IsNullOrEmpty(this.InternalReference))
            {
                result += " ";
            }
            if (!String.IsNullOrEmpty(this.InternalReference))
            {
                result += ("(" + this.InternalReference + ")");
            }
            return result;
        }

        #region Static Members

        #region LastSavedObjectIdToSelect Property

        /// <summary>
        /// This is static, so it holds the Id of the last successful save across all B2BCustomer
        /// instances.
        /// </summary>
        static String _lastSavedObjectIdToSelect = null;

        static internal String LastSavedObjectIdToSelect
        {
            get { return _lastSavedObjectIdToSelect; }
            set { _lastSavedObjectIdToSelect = value; }
        }

        #endregion
        #region Static Methods

        /// <summary>
        /// Returns a new view holding only Id, InternalReference and StringRepresentation; other
        /// view fields are not carried over.
        /// </summary>
        internal static B2BCustomerView B2BCustomerToB2BCustomerView(B2BCustomer b2b)
        {
            if (b2b == null)
            {
                return null;
            }

            B2BCustomerView result = new B2BCustomerView();
            result.Id = b2b.Id;
            result.InternalReference = b2b.InternalReference;
            // Takes the view's raw text, so the reference does not appear in parentheses.
            result.StringRepresentation = b2b._b2bCustomerView.StringRepresentation;
            return result;
        }

        /// <summary>
        /// Save and Delete use this for their rights checks. The display text comes from the view's
        /// own ToString.
        /// </summary>
        internal static ShortView B2BCustomerViewToShortView(B2BCustomerView b2b)
        {
            if (b2b == null)
            {
                return null;
            }

            ShortView result = new ShortView();
            result.Id = b2b.Id;
            result.ShortName = b2b.InternalReference;
            result.StringRepresentation = b2b.ToString();
            return result;
        }

        /// <summary>
        /// The display text here comes from B2BCustomer.ToString, so it includes the reference in
        /// parentheses when one is set.
        /// </summary>
        internal static ShortView B2BCustomerToShortView(B2BCustomer b2b)
        {
            if (b2b == null)
            {
                return null;
            }

            ShortView result = new ShortView();
            result.Id = b2b.Id;
            result.ShortName = b2b.InternalReference;
            result.StringRepresentation = b2b.ToString();
            return result;
        }

        #endregion
        #endregion

        #region Member Variables

        /// <summary>
        /// This login is passed to every service call the object makes.
        /// </summary>
        readonly LoginView _login;
        readonly IWindowManager _windowManagerOwner;

        /// <summary>
        /// Not readonly, because Retrieve replaces it.
        /// </summary>
        B2BCustomerView _b2bCustomerView;

        #endregion
    }
}
