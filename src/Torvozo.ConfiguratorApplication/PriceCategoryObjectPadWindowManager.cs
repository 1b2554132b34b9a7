/*
 * Serves the object pad for price categories. It loads or creates PriceCategory objects through
 * PriceCategoryServiceManager.MyInstance and builds property sheets for them. GetObject and
 * AddNewObject cache a ShortView of the last item they produced, and GetPropertySheetControl
 * reuses it for the same id instead of asking the service again. Each sheet it creates is kept in
 * a list and disposed with the manager. LastUpdatedObjectId reads and writes the static slot that
 * PriceCategory.Save fills.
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
   public class PriceCategoryObjectPadWindowManager : ObjectPadWindowManager
   {
      #region enum LocalizationEnum
      private enum LocalizationEnum
      {
         WaitingMessage = 0,
      }
      #endregion enum LocalizationEnum
      #region constants

      /// <summary>
      /// Domain number passed with the enum value when looking up this pad's localized text.
      /// </summary>
      const int _cLocalizationDomain = 5;

      #endregion constants

      #region fields

      readonly LoginView _login;
      List<TorvoZo.Windows.Forms.PropertySheetControl> _createdPropertySheets;
      /// <summary>
      /// Short view of the last object from GetObject or AddNewObject; each of those calls clears
      /// it first, so a failed load never leaves a stale entry.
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

      public PriceCategoryObjectPadWindowManager(LoginView login) : 
         this(login,            new PriceCategoryLimitationView(PriceCategoryLimitationEnum.None, null))
      {
      }

      /// <summary>
      /// The base receives the service manager and the limitation; the waiting message is looked up
      /// once here.
      /// </summary>
      protected internal PriceCategoryObjectPadWindowManager(LoginView login,
         PriceCategoryLimitationView limitation) : 
         base(login, PriceCategoryServiceManager.MyInstance, limitation)
      {
         _login = login;
         WaitingMessage = FindMessage(LocalizationEnum.WaitingMessage);
      }

      #endregion Constructor

      #region Properties

      private bool _isMyTypeDisplayInitNeeded = true;
      /// <summary>
      /// Forwards to the static PriceCategory slot, so every instance of this manager sees the same
      /// value.
      /// </summary>
      public override string LastUpdatedObjectId
      {
         get { return PriceCategory.LastSavedObjectIdToSelect; }
         set { PriceCategory.LastSavedObjectIdToSelect = value; }
      }

      public override TypeDisplay[] HandledTypes
      {
         get
         {
            // Built on first read and reused afterwards.
            if (_handledTypes == null)
               _handledTypes = new TypeDisplay[] { HelperClass.PriceCategoryTypeDisplay };

            return _handledTypes;
         }
      }

		private TypeDisplay[] _handledTypes;

      public override TorvoZo.Windows.Forms.TypeDisplay MyTypeDisplay
      {
         get
         {
            // While this flag is true, each read reassigns the field from
            // HelperClass.PriceCategoryTypeDisplay.
            if (_isMyTypeDisplayInitNeeded)
               _myTypeDisplay = HelperClass.PriceCategoryTypeDisplay;
            return _myTypeDisplay;
         }
      }

      private TypeDisplay _myTypeDisplay;


      #endregion Properties
      #region Methods

      #region Inherited

      public override IStorableObject GetObject(Object id)
      {
         PriceCategory pc = null;
         _lastLoadedShortView = null;
         // A null id, or one whose text is empty, returns null before the service is called.
         if (id == null || string.IsNullOrEmpty(id.ToString()))
            return null;
         PriceCategoryView pcv = (PriceCategoryView)PriceCategoryServiceManager.MyInstance.
            GetFullView(_login, id.ToString());
         if (pcv != null)
            pc = new PriceCategory(this, _login, pcv);

         // A null pc stores null, so nothing is cached when the lookup failed.
         _lastLoadedShortView = PriceCategory.PriceCategoryToShortView(pc);
         return pc;
      }

      public override IStorableObject AddNewObject(Type objectType)
      {
         PriceCategory pc = null;
         _lastLoadedShortView = null; 

         // Any other type returns null with the cache cleared.
         if (objectType == typeof(PriceCategory))
         {
            ValidationView withRightValidationView = PriceCategoryServiceManager.MyInstance.
               GetObjectPadRight(_login, ObjectPadFunctionEnum.New);
            // Only an explicit false Value blocks creation; a null rights result lets it go ahead.
            if (withRightValidationView != null && !withRightValidationView.Value)
            {
               Torvozo.Application.HelperClass.ShowValidationViewMessage(this, withRightValidationView);
               return pc;
            }

            PriceCategoryView pcv = PriceCategoryServiceManager.MyInstance.CreateNewPriceCategory(_login);

            if (pcv != null)
               pc = new PriceCategory(this, _login, pcv);

         }
         _lastLoadedShortView = PriceCategory.PriceCategoryToShortView(pc);
         return pc;
      }

      public override TorvoZo.Windows.Forms.PropertySheetControl GetPropertySheetControl(Object id, out System.Drawing.Size propertySheetSize)
      {
         // Assigned first because the out parameter must be set on every path, the early returns
         // included.
         propertySheetSize = Torvozo.PresentationLayer.PresentationLayerHelper.cStandardWindowSize;
         if (id == null || string.IsNullOrEmpty(id.ToString()))
            return null;
         ShortView sv = null;
         // Example: after GetObject("42"), a request for "42" reuses the cached view, while "43"
         // goes to GetShortView.
         if (_lastLoadedShortView != null && _lastLoadedShortView.Id == id.ToString())
            sv = _lastLoadedShortView;
         else
            sv = PriceCategoryServiceManager.MyInstance.GetShortView(_login, id.ToString());
         if (sv != null)
         {
            // True only when more than one object passes the current filter.
            bool hasListSheetOwner = FilteredObjectsNumber > 1;
            TorvoZo.Windows.Forms.PropertySheetControl psc = HelperClass.
               CreatePropertySheetPriceCategory(this, _login, sv, false, hasListSheetOwner);
            if (psc != null)
            {
               // Sheets are kept so Dispose can release them; a null sheet is not stored.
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
         if (!Disposed && disposing)
         {
            // Tracked sheets are disposed only on an explicit dispose and only while Disposed is
            // false; base.Dispose runs in every case.
            if (_createdPropertySheets != null && _createdPropertySheets.Count > 0)
               foreach (TorvoZo.Windows.Forms.PropertySheetControl psc in _createdPropertySheets)
                  psc.Dispose();
         }
         base.Dispose(disposing);
      }

      #endregion Inherited

      #endregion Methods
   }

   public class LimitedPriceCategoryObjectPadWindowManager : PriceCategoryObjectPadWindowManager
   {
      /// <summary>
      /// Limits the pad to the given price category ids by passing them with
      /// PriceCategoryLimitationEnum.None to the protected internal constructor.
      /// </summary>
      public LimitedPriceCategoryObjectPadWindowManager(LoginView login, string[] allowedPriceCategoryIds) :
         base(login,
         new PriceCategoryLimitationView(PriceCategoryLimitationEnum.None, allowedPriceCategoryIds))
      {
      }
   }
}
