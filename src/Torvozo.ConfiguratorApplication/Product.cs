/*
 * Wraps a ProductView as an editable business object for the object pad, sending every load, save,
 * delete and duplicate to ProductServiceManager.MyInstance with the stored login. Save and Delete
 * first request the right for the operation on a ShortView of the current view; a null answer is
 * taken as allowed. Changing InternalReference notifies listeners and flags the object as needing
 * a save. After a save that is allowed and accepted, the Id goes into a static slot shared by all
 * products, read back by ProductObjectPadWindowManager.LastUpdatedObjectId.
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
   internal class Product : StorableObject, INotifyPropertyChanged
   {
      // Necessary to move cursor on new row, updated row and findnext row.
      private static string _lastSavedObjectIdToSelect;
      /// <summary>
      /// One value for all Product instances; set only by Save, after both the right and the update
      /// result are null or true.
      /// </summary>
      internal static string LastSavedObjectIdToSelect { get { return _lastSavedObjectIdToSelect; } set { _lastSavedObjectIdToSelect = value; } }

      readonly LoginView _login;
      readonly IWindowManager _windowManagerOwner;
      /// <summary>
      /// Kept non-null by the fallbacks in the constructor and Retrieve, so property getters never
      /// check it.
      /// </summary>
      ProductView _product;

      #region Constructor

      public Product(IWindowManager windowManagerOwner, LoginView login, ProductView product)
      {
         _login = login;
         _windowManagerOwner = windowManagerOwner;
         _product = product == null ? new ProductView() : product;
      }

      #endregion Constructor

      #region Properties

      public string Id { get { return _product.Id; } }

      public string InternalReference
      {
         get { return _product.InternalReference; }
         set
         {
            // Setting the value already held raises no event and does not request a save.
            if (value != InternalReference)
            {
               _product.InternalReference = value;
               OnPropertyChanged(new PropertyChangedEventArgs("InternalReference"));
            }
         }
      }

      public override object UniqueId
      {
         get { return Id; }
      }

      #endregion Properties

      #region Methods

      #region Inherited

      /// <summary>
      /// A null duplicate from the service becomes an empty ProductView, so Clone always returns a
      /// Product sharing this owner and login.
      /// </summary>
      public override Object Clone()
      {
         ProductView pcv = (ProductView)ProductServiceManager.MyInstance.
            DuplicateObject(_login, _product);

         if (pcv == null)
            pcv = new ProductView();

         return new Product(_windowManagerOwner, _login, pcv);
      }

      public override void Save()
      {
         ValidationView withRightValidationView = ProductServiceManager.MyInstance.
            GetObjectRight(_login, ProductViewToShortView(_product), ObjectFunctionEnum.Update);
         ValidationView updateValidationView = null;
         // A false Value skips UpdateObject and leaves updateValidationView null, which later
         // counts as no error.
         if (withRightValidationView == null || withRightValidationView.Value)
         {
            updateValidationView = ProductServiceManager.MyInstance.
               UpdateObject(_login, _product);
         }
         // Raised for every public property even when the update was skipped. These raises do not
         // signal OnSaveRequired.
         foreach (System.Reflection.PropertyInfo p in typeof(Product).GetProperties())
         {
            if (PropertyChanged != null)
               PropertyChanged(this, new PropertyChangedEventArgs(p.Name));
         }
         // Messages appear after the raises: the right result first, then the update result.
         Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, withRightValidationView);
         Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, updateValidationView);

         // Example: right Value true and update Value false leaves the slot untouched; both null
         // records Id.
         if (withRightValidationView == null || withRightValidationView.Value)
         {
            if (updateValidationView == null || updateValidationView.Value)
               LastSavedObjectIdToSelect = Id;
         }
      }

      /// <summary>
      /// The right message is shown before RemoveObject, and deleting never writes
      /// LastSavedObjectIdToSelect.
      /// </summary>
      public override void Delete()
      {
         ValidationView withRightValidationView = ProductServiceManager.MyInstance.
            GetObjectRight(_login, ProductViewToShortView(_product), ObjectFunctionEnum.Delete);

         Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, withRightValidationView);

         ValidationView removeValidationView = null;
         if (withRightValidationView == null || withRightValidationView.Value)
         {
            removeValidationView = ProductServiceManager.MyInstance.
               RemoveObject(_login, _product);
         }
         Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, removeValidationView);
      }

      /// <summary>
      /// Fetches the full view for the current Id; when the service returns null, an empty
      /// ProductView replaces the old one so reads still work.
      /// </summary>
      public override void Retrieve()
      {
         _product = (ProductView)ProductServiceManager.MyInstance.
            GetFullView(_login, Id);

         if (_product == null)
            _product = new ProductView();
      }

      #endregion Inherited

      #region INotifyPropertyChanged

      public event PropertyChangedEventHandler PropertyChanged;

      /// <summary>
      /// Runs OnSaveRequired after notifying handlers, even when none are attached.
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
      /// Example: representation "Ski" with reference "SK" gives "Ski (SK)"; an empty reference
      /// returns the representation unchanged, and an empty representation gives just "(SK)".
      /// </summary>
      public override string ToString()
      {
         string result = _product.StringRepresentation;
         if (!string.IsNullOrEmpty(result) && !string.IsNullOrEmpty(InternalReference))
            result += " ";
         if (!string.IsNullOrEmpty(InternalReference))
            result += "(" + InternalReference + ")";

         return result;
      }

      #endregion

      #region Conversion To And From ProductView

      /// <summary>
      /// Returns null for null input; otherwise a new view with only Id, InternalReference and the
      /// raw representation copied.
      /// </summary>
      internal static ProductView ProductToProductView(Product pc)
      {
         if (pc == null)
            return null;

         ProductView pd = new ProductView();
         pd.Id = pc.Id;
         pd.InternalReference = pc.InternalReference;

         // Holds the raw text, so wrapping this view again and calling ToString appends " (SP)"
         // once.
         pd.StringRepresentation = pc._product.StringRepresentation;

         return pd;
      }

      /// <summary>
      /// Feeds the right checks in Save and Delete; the display text comes from
      /// ProductView.ToString instead of the composed Product text.
      /// </summary>
      internal static ShortView ProductViewToShortView(ProductView product)
      {
         if (product == null)
            return null;

         ShortView sv = new ShortView();
         sv.Id = product.Id;
         sv.ShortName = product.InternalReference;

         sv.StringRepresentation = product.ToString();

         return sv;
      }

      /// <summary>
      /// Cached by the window manager after loads; the display text is the composed
      /// Product.ToString result.
      /// </summary>
      internal static ShortView ProductToShortView(Product product)
      {
         if (product == null)
            return null;

         ShortView sv = new ShortView();
         sv.Id = product.Id;
         sv.ShortName = product.InternalReference;

         sv.StringRepresentation = product.ToString();

         return sv;
      }

      #endregion

      #endregion Methods
   }
}
