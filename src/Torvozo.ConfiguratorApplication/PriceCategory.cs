/*
 * Wraps a PriceCategoryView as an editable business object for the object pad. Load, save, delete
 * and duplicate calls go through PriceCategoryServiceManager.MyInstance under the stored login.
 * Each write first asks the service for the right on a ShortView built from the current view, and
 * a null ValidationView counts as permission granted. Editing InternalReference raises
 * PropertyChanged and signals that a save is needed. A successful save records the Id in a static
 * slot shared by all instances, which PriceCategoryObjectPadWindowManager exposes as
 * LastUpdatedObjectId.
 */
using System;
using TorvoZo.Windows.Forms;
using Torvozo.Services;
using Torvozo.ConfiguratorServices;
using System.ComponentModel;
using System.Reflection;
using Torvozo.Application;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using TorvoZo.Resources;


namespace Torvozo.ConfiguratorApplication
{
   //objet métier et non un View
   internal class PriceCategory : StorableObject, INotifyPropertyChanged
   {
      // Necessary to move cursor on new row, updated row and findnext row.
      private static string _lastSavedObjectIdToSelect;
      /// <summary>
      /// Static, so one value is shared by every PriceCategory; Save writes it only when both the
      /// right check and the update passed or returned null.
      /// </summary>
      internal static string LastSavedObjectIdToSelect { get { return _lastSavedObjectIdToSelect; } set { _lastSavedObjectIdToSelect = value; } }

      readonly LoginView _login;
      readonly IWindowManager _windowManagerOwner;
      /// <summary>
      /// Never null: the constructor and Retrieve both fall back to an empty PriceCategoryView, so
      /// the getters can dereference it without checks.
      /// </summary>
      PriceCategoryView _priceCategory;

      #region Constructor

      public PriceCategory(IWindowManager windowManagerOwner, LoginView login, PriceCategoryView pcView)
      {
         _login = login;
         _windowManagerOwner = windowManagerOwner;
         _priceCategory = pcView == null ? new PriceCategoryView() : pcView;
      }

      #endregion Constructor

      #region Properties

      public string Id { get { return _priceCategory.Id; } }

      public string InternalReference
      {
         get { return _priceCategory.InternalReference; }
         set
         {
            // Ordinal string comparison; assigning the current value raises nothing, so the object
            // is not marked as needing a save.
            if (value != InternalReference)
            {
               _priceCategory.InternalReference = value;
               OnPropertyChanged(new PropertyChangedEventArgs("InternalReference"));
            }
         }
      }

      /// <summary>
      /// The service-side Id serves as the unique identity.
      /// </summary>
      public override object UniqueId
      {
         get { return Id; }
      }

      #endregion Properties

      #region Methods

      #region Inherited

      /// <summary>
      /// Duplicates the current view through the service; a null result makes the clone wrap an
      /// empty view. The clone keeps this object's owner and login.
      /// </summary>
      public override Object Clone()
      {
         PriceCategoryView pcv = (PriceCategoryView)PriceCategoryServiceManager.MyInstance.
            DuplicateObject(_login, _priceCategory);

         if (pcv == null)
            pcv = new PriceCategoryView();

         return new PriceCategory(_windowManagerOwner, _login, pcv);
      }

      public override void Save()
      {
         ValidationView withRightValidationView = PriceCategoryServiceManager.MyInstance.
            GetObjectRight(_login, PriceCategoryViewToShortView(_priceCategory), ObjectFunctionEnum.Update);
         ValidationView updateValidationView = null;
         // Only an explicit false Value skips the update, which leaves updateValidationView null.
         if (withRightValidationView == null || withRightValidationView.Value)
         {
            updateValidationView = PriceCategoryServiceManager.MyInstance.
               UpdateObject(_login, _priceCategory);
         }
         // All public properties are re-raised whether or not the update ran. These raises do not
         // trigger OnSaveRequired.
         foreach (System.Reflection.PropertyInfo p in typeof(PriceCategory).GetProperties())
         {
            if (PropertyChanged != null)
               PropertyChanged(this, new PropertyChangedEventArgs(p.Name));
         }
         // Both messages are shown after the property raises, the rights result first and then the
         // update result.
         Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, withRightValidationView);
         Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, updateValidationView);

         // Example: rights null and update Value true records Id; rights Value false keeps the
         // previous value, since no update was attempted.
         if (withRightValidationView == null || withRightValidationView.Value)
         {
            if (updateValidationView == null || updateValidationView.Value)
               LastSavedObjectIdToSelect = Id;
         }
      }

      /// <summary>
      /// Unlike Save, the rights message is shown before the remove runs, and a successful delete
      /// leaves LastSavedObjectIdToSelect unchanged.
      /// </summary>
      public override void Delete()
      {
         ValidationView withRightValidationView = PriceCategoryServiceManager.MyInstance.
            GetObjectRight(_login, PriceCategoryViewToShortView(_priceCategory), ObjectFunctionEnum.Delete);

         Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, withRightValidationView);

         ValidationView removeValidationView = null;
         if (withRightValidationView == null || withRightValidationView.Value)
         {
            removeValidationView = PriceCategoryServiceManager.MyInstance.
               RemoveObject(_login, _priceCategory);
         }
         Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, removeValidationView);
      }

      /// <summary>
      /// Reloads the full view by the current Id and replaces the wrapped one; a null result swaps
      /// in an empty PriceCategoryView, so later reads see an empty object instead of failing.
      /// </summary>
      public override void Retrieve()
      {
         _priceCategory = (PriceCategoryView)PriceCategoryServiceManager.MyInstance.
            GetFullView(_login, Id);

         if (_priceCategory == null)
            _priceCategory = new PriceCategoryView();
      }

      #endregion Inherited

      #region INotifyPropertyChanged

      public event PropertyChangedEventHandler PropertyChanged;

      /// <summary>
      /// Handlers are notified first; OnSaveRequired then runs whether or not any handler is
      /// attached.
      /// </summary>
      protected void OnPropertyChanged(PropertyChangedEventArgs e)
      {
         if (PropertyChanged != null)
            PropertyChanged(this, e);

         OnSaveRequired(new EventArgs());
      }

      #endregion

      #region ToString

      /// <summary>
      /// Example: an empty representation with reference "AD" gives "(AD)" with no leading space;
      /// an empty reference returns the representation unchanged.
      /// </summary>
      public override string ToString()
      {
         string result = _priceCategory.StringRepresentation;
         if (!string.IsNullOrEmpty(result) && !string.IsNullOrEmpty(InternalReference))
            result += " ";
         if (!string.IsNullOrEmpty(InternalReference))
            result += "(" + InternalReference + ")";

         return result;
      }

      #endregion

      #region Conversion To And From PriceCategoryView

      /// <summary>
      /// Builds a fresh view holding only Id, InternalReference and the raw representation; a null
      /// input returns null.
      /// </summary>
      internal static PriceCategoryView PriceCategoryToPriceCategoryView(PriceCategory pc)
      {
         if (pc == null)
            return null;

         PriceCategoryView pcv = new PriceCategoryView();
         pcv.Id = pc.Id;
         pcv.InternalReference = pc.InternalReference;

         // This stores the raw representation, not the composed text. Wrapping the result and
         // calling ToString again yields "Adult (AD)".
         pcv.StringRepresentation = pc._priceCategory.StringRepresentation;

         return pcv;
      }

			/// <summary>
			/// Used for the rights checks in Save and Delete; its display text comes from
			/// PriceCategoryView.ToString, not from the composed PriceCategory text.
			/// </summary>
			internal static ShortView PriceCategoryViewToShortView(PriceCategoryView priceCategoryView)
      {
				if (priceCategoryView == null)
				{
					return null;
				}

				ShortView sv = new ShortView();
				sv.Id = priceCategoryView.Id;
				sv.ShortName = priceCategoryView.InternalReference;

				sv.StringRepresentation = priceCategoryView.ToString();

				return sv;
      }

			/// <summary>
			/// The window manager caches this result; its display text is the composed ToString
			/// form, such as "(AD)" when only a reference is set.
			/// </summary>
			internal static ShortView PriceCategoryToShortView(PriceCategory priceCategory)
      {
				if (priceCategory == null)
				{
					return null;
				}

				ShortView sv = new ShortView();
				sv.Id = priceCategory.Id;
				sv.ShortName = priceCategory.InternalReference;

				sv.StringRepresentation = priceCategory.ToString();

				return sv;
      }

      #endregion

      #endregion Methods
   }
}
