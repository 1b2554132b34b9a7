/*
 * Presents one catalog record (a CatalogView) as a storable object, with the same lifecycle as the
 * other wrappers. Clone, Save, Delete and Retrieve call the CatalogServiceManager singleton with
 * the stored login. Updates and removals only run when the rights check returns null or true.
 * Every validation result is shown through the owning window manager. A successful save records
 * the catalog's Id in a static property shared by all Catalog instances.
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
    class Catalog : StorableObject, INotifyPropertyChanged 
    {
        public Catalog(IWindowManager windowManagerOwner, LoginView login, CatalogView catalog)
        {
            _loginView = login;
            _windowManagerOwner = windowManagerOwner;
            // A null catalog becomes an empty CatalogView, so later members never dereference
            // null.
            _catalogView = (catalog == null) ? new CatalogView() : catalog;
        }

        public String Id 
        {
            get { return _catalogView.Id; }
        }

        /// <summary>
        /// The setter only acts on a different value, which is what causes PropertyChanged and
        /// SaveRequired to fire.
        /// </summary>
        public String InternalReference
        {
            get { return _catalogView.InternalReference; }
            set
            {
                if (value != this.InternalReference)
                {
                    _catalogView.InternalReference = value;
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
        /// The copy is built from the service's duplicate of the view, or from an empty view when
        /// the service returns null.
        /// </summary>
        public override object Clone()
        {
            CatalogView catalogView = (CatalogView)CatalogServiceManager.MyInstance.DuplicateObject(_loginView, _catalogView);
            if (catalogView == null)
            {
                catalogView = new CatalogView();
            }
            return new Catalog(_windowManagerOwner, _loginView, catalogView);
        }

        public override void Save()
        {
            // Rights are checked on a ShortView of the catalog. A null result is treated as
            // permission.
            ValidationView rightsValidationView = CatalogServiceManager.MyInstance.GetObjectRight(_loginView, CatalogViewToShortView(_catalogView), ObjectFunctionEnum.Update);
            ValidationView updateValidationView = null;
            if (rightsValidationView == null || rightsValidationView.Value)
            {
                updateValidationView = CatalogServiceManager.MyInstance.UpdateObject(_loginView, _catalogView);
            }

            // After the attempt, every public property of Catalog is announced as changed. These
            // announcements do not raise SaveRequired.
            PropertyInfo[] propertyInfos = typeof(Catalog).GetProperties();
            foreach (PropertyInfo propertyInfo in propertyInfos)
            {
                if (PropertyChanged != null)
                {
                    PropertyChanged(this, new PropertyChangedEventArgs(propertyInfo.Name));
                }
            }

            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, rightsValidationView);
            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, updateValidationView);

            // The Id is kept for later selection only when neither the rights check nor the update
            // reported false.
            if ((rightsValidationView == null || rightsValidationView.Value) &&
                (updateValidationView == null || updateValidationView.Value))
            {
                LastSavedObjectIdToSelect = this.Id;
            }
        }

        /// <summary>
        /// Shows the rights result first, then removes the catalog only if permitted, then shows
        /// the removal result. That last result may be null when no removal ran.
        /// </summary>
        public override void Delete()
        {
            ValidationView rightsValidationView = CatalogServiceManager.MyInstance.GetObjectRight(_loginView, CatalogViewToShortView(_catalogView), ObjectFunctionEnum.Remove);
            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, rightsValidationView);
            ValidationView removeValidationView = null;
            if (rightsValidationView == null || rightsValidationView.Value)
            {
                removeValidationView = CatalogServiceManager.MyInstance.RemoveObject(_loginView, _catalogView);
            }
            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, removeValidationView);
        }

        /// <summary>
        /// Replaces the wrapped view with the full view for the current Id, falling back to an
        /// empty view on null. Listeners are not notified.
        /// </summary>
        public override void Retrieve()
        {
            _catalogView = (CatalogView)CatalogServiceManager.MyInstance.GetFullView(_loginView, this.Id);
            if (_catalogView == null)
            {
                _catalogView = new CatalogView();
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
            // Raised after the event for every notification; the bulk ones in Save do not come here.
            this.OnSaveRequired(EventArgs.Empty);
        }

        #endregion


        /// <summary>
        /// Appends the reference in parentheses, with a space only when both parts are non-empty:
        /// "Main" and "C2" give "Main (C2)".
        /// </summary>
        public override String ToString()
        {
            String result = _catalogView.StringRepresentation;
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
        /// This is separate from B2BCustomer's value and shared across all Catalog instances.
        /// </summary>
        static internal String LastSavedObjectIdToSelect { get; set; }

        #endregion
        #region Static Methods

        /// <summary>
        /// Builds a new view carrying only Id, InternalReference and StringRepresentation.
        /// </summary>
        internal static CatalogView CatalogToCatalogView(Catalog c)
        {
            if (c == null)
            {
                return null;
            }

            CatalogView result = new CatalogView();
            result.Id = c.Id;
            result.InternalReference = c.InternalReference;
            // Uses the view's raw text, so the reference is not included in parentheses.
            result.StringRepresentation = c._catalogView.StringRepresentation;
            return result;
        }

        /// <summary>
        /// ShortName takes the internal reference. The display text comes from
        /// CatalogView.ToString.
        /// </summary>
        internal static ShortView CatalogViewToShortView(CatalogView c)
        {
            if (c == null)
            {
                return null;
            }

            ShortView result = new ShortView();
            result.Id = c.Id;
            result.ShortName = c.InternalReference;
            result.StringRepresentation = c.ToString();
            return result;
        }

        /// <summary>
        /// Uses Catalog.ToString for the display text, so the parenthesized reference is included.
        /// </summary>
        internal static ShortView CatalogToShortView(Catalog c)
        {
            if (c == null)
            {
                return null;
            }

            ShortView result = new ShortView();
            result.Id = c.Id;
            result.ShortName = c.InternalReference;
            result.StringRepresentation = c.ToString();
            return result;
        }

        #endregion
        #endregion

        #region Member Variables

        readonly LoginView _loginView;
        readonly IWindowManager _windowManagerOwner;

        /// <summary>
        /// Reassigned by Retrieve, so it cannot be readonly.
        /// </summary>
        CatalogView _catalogView;

        #endregion
    }
}
