/*
 * Drives the object pad for products: it loads or creates Product objects through
 * ProductServiceManager.MyInstance and builds their property sheets. GetObject and AddNewObject
 * store a ShortView of what they return, and GetPropertySheetControl uses it when the same id is
 * asked for next, instead of calling GetShortView. Created sheets are collected and disposed
 * together with the manager. LastUpdatedObjectId maps onto the static slot that Product.Save
 * writes.
 */
using System;
using System.Collections.Generic;
using Torvozo.Application;
using TorvoZo.Windows.Forms;
using Torvozo.Services;
using Torvozo.Internationalization;
using Torvozo.ConfiguratorServices;
using Torvozo.PresentationLayer;
using Torvozo.ConfiguratorPresentationLayer;
using TorvoZo.Resources;
using ObjectPadWindowManager = Torvozo.Application.ObjectPadWindowManager;

namespace Torvozo.ConfiguratorApplication
{
   public class ProductObjectPadWindowManager : ObjectPadWindowManager
   {
      #region enum LocalizationEnum
      private enum LocalizationEnum
      {
         WaitingMessage = 0,
      }
      #endregion enum LocalizationEnum
      #region constants

      /// <summary>
      /// Domain used with the enum value to find this pad's localized text.
      /// </summary>
      const int _cLocalizationDomain = 6;

      #endregion constants

      #region fields

      readonly LoginView _login;
      List<TorvoZo.Windows.Forms.PropertySheetControl> _createdPropertySheets;
      /// <summary>
      /// Cleared at the start of GetObject and AddNewObject, so it only ever holds the result of
      /// the latest call.
      /// </summary>
      ShortView _lastLoadedShortView;

      #endregion fields

      #region MyPrivate

      private static string FindMessage(LocalizationEnum localizationNumber)
      {
         return LocalizedText.MyInstance.
            GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
      }

      #endregion

      #region Constructor

      public ProductObjectPadWindowManager(LoginView login) : 
         this(login,
            new ProductLimitationView(ProductLimitationEnum.None, null))
      {
      }

      /// <summary>
      /// Hands the service manager and limitation to the base and reads the waiting message once.
      /// </summary>
      protected internal ProductObjectPadWindowManager(LoginView login,
         ProductLimitationView limitation) : 
         base(login, ProductServiceManager.MyInstance, limitation)
      {
         _login = login;
         WaitingMessage = FindMessage(LocalizationEnum.WaitingMessage);
      }

      #endregion Constructor

      #region Properties

      private bool _isMyTypeDisplayInitNeeded = true;
      /// <summary>
      /// Static-backed, so all product managers share one value.
      /// </summary>
      public override string LastUpdatedObjectId
      {
         get { return Product.LastSavedObjectIdToSelect; }
         set { Product.LastSavedObjectIdToSelect = value; }
      }

      public override TypeDisplay[] HandledTypes
      {
         get
         {
            // Created on first access and then reused.
            if (_handledTypes == null)
               _handledTypes = new TypeDisplay[] { HelperClass.ProductTypeDisplay };

            return _handledTypes;
         }
      }

		private TypeDisplay[] _handledTypes;

      public override TorvoZo.Windows.Forms.TypeDisplay MyTypeDisplay
      {
         get
         {
            // Each read reloads HelperClass.ProductTypeDisplay while this flag is true.
            if (_isMyTypeDisplayInitNeeded)
               _myTypeDisplay = HelperClass.ProductTypeDisplay;
            return _myTypeDisplay;
         }
      }

      private TypeDisplay _myTypeDisplay;


      #endregion Properties
      #region Methods

      #region Inherited

      public override IStorableObject GetObject(Object id)
      {
         Product pc = null;
         _lastLoadedShortView = null;
         // Null or empty-text ids return null without a service call.
         if (id == null || string.IsNullOrEmpty(id.ToString()))
            return null;
         ProductView pcv = (ProductView)ProductServiceManager.MyInstance.
            GetFullView(_login, id.ToString());
         if (pcv != null)
            pc = new Product(this, _login, pcv);

         // Caches null when no view was found.
         _lastLoadedShortView = Product.ProductToShortView(pc);
         return pc;
      }

      public override IStorableObject AddNewObject(Type objectType)
      {
         Product pc = null;
         _lastLoadedShortView = null; 

         // Any other requested type returns null.
         if (objectType == typeof(Product))
         {
            ValidationView withRightValidationView = ProductServiceManager.MyInstance.
               GetObjectPadRight(_login, ObjectPadFunctionEnum.New);
            // A null rights result allows creation; only an explicit false Value shows the message
            // and stops.
            if (withRightValidationView != null && !withRightValidationView.Value)
            {
               Torvozo.Application.HelperClass.ShowValidationViewMessage(this, withRightValidationView);
               return pc;
            }

            ProductView pcv = ProductServiceManager.MyInstance.CreateNewProduct(_login);

            if (pcv != null)
               pc = new Product(this, _login, pcv);

         }
         _lastLoadedShortView = Product.ProductToShortView(pc);
         return pc;
      }

      public override TorvoZo.Windows.Forms.PropertySheetControl GetPropertySheetControl(Object id, out System.Drawing.Size propertySheetSize)
      {
         // Set before any return, as the out parameter requires.
         propertySheetSize = Torvozo.PresentationLayer.PresentationLayerHelper.cStandardWindowSize;
         if (id == null || string.IsNullOrEmpty(id.ToString()))
            return null;
         ShortView sv = null;
         // Example: after AddNewObject yields id "7", a request for "7" skips GetShortView; any
         // other id queries the service.
         if (_lastLoadedShortView != null && _lastLoadedShortView.Id == id.ToString())
            sv = _lastLoadedShortView;
         else
            sv = ProductServiceManager.MyInstance.GetShortView(_login, id.ToString());
         if (sv != null)
         {
            // True only when more than one object passes the filter.
            bool hasListSheetOwner = FilteredObjectsNumber > 1;
            TorvoZo.Windows.Forms.PropertySheetControl psc = HelperClass.
               CreatePropertySheetProduct(this, _login, sv, false, hasListSheetOwner);
            if (psc != null)
            {
               // List created on the first non-null sheet; every later sheet is appended for
               // disposal.
               if (_createdPropertySheets == null)
                  _createdPropertySheets = new List<TorvoZo.Windows.Forms.PropertySheetControl>();
               _createdPropertySheets.Add(psc);
            }
            return psc;
         }
         return null;
      }

      protected override void Dispose(bool disposing)
      {
         // Sheets are disposed only for an explicit dispose that has not already happened; the
         // base is always called.
         if (!Disposed && disposing)
         {
            if (_createdPropertySheets != null && _createdPropertySheets.Count > 0)
               foreach (TorvoZo.Windows.Forms.PropertySheetControl psc in _createdPropertySheets)
                  psc.Dispose();
         }
         base.Dispose(disposing);
      }

      #endregion Inherited

      #endregion Methods
   }
}
