/*
 * Serves catalogs to the generic object pad: it fetches or creates them through
 * CatalogServiceManager and builds their property sheets through HelperClass. The short view of
 * the catalog that GetObject or AddNewObject last returned is kept. GetPropertySheetControl uses
 * that view when it is called next with the same id, which saves a service round trip. The manager
 * tracks the sheets it creates and disposes them along with itself.
 */
using TorvoZo.Windows.Forms;
using Torvozo.Application;
using Torvozo.ConfiguratorServices;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ObjectPadWindowManager = Torvozo.Application.ObjectPadWindowManager;
using PropertySheetControl = TorvoZo.Windows.Forms.PropertySheetControl;

namespace Torvozo.ConfiguratorApplication
{
  public class CatalogObjectPadWindowManager : ObjectPadWindowManager
  {
    /// <summary>
    /// Localization domain used for this class's texts.
    /// </summary>
    private const int _cLocalizationDomain = 7;
    private enum LocalizationEnum
    {
      WaitingMessage,
    }

    /// <summary>
    /// The enum member's ordinal is the requested text number, so WaitingMessage maps to text 0;
    /// inserting members ahead of it would change the text.
    /// </summary>
    static string FindMessage(LocalizationEnum localizationNumber)
    {
      return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
    }

    #region Constructors

    /// <summary>
    /// Unlimited pad: limitation kind None and no id list.
    /// </summary>
    public CatalogObjectPadWindowManager(LoginView login)
      : this(login, new CatalogLimitationView(CatalogLimitationEnum.None, null))
    { }

    bool _isMyTypeDisplayInitNeeded = true;
    readonly LoginView _login;
    /// <summary>
    /// Lazily created list of the sheets handed out, released in Dispose.
    /// </summary>
    List<PropertySheetControl> _createdPropertySheets;

    protected internal CatalogObjectPadWindowManager(LoginView login, CatalogLimitationView limitation)
      : base(login, CatalogServiceManager.MyInstance, limitation)
    {
      _login = login;
      WaitingMessage = FindMessage(LocalizationEnum.WaitingMessage);
    }

    #endregion

    #region IObjectPadWindowManager Members

    /// <summary>
    /// Stored in a static on Catalog, so every catalog manager shares one selected id.
    /// </summary>
    public override string LastUpdatedObjectId
    {
      get
      {
        return Catalog.LastSavedObjectIdToSelect;
      }
      set
      {
        Catalog.LastSavedObjectIdToSelect = value;
      }
    }

    /// <summary>
    /// Short view cached by the last GetObject or AddNewObject call, or null after a failed or
    /// skipped load.
    /// </summary>
    ShortView _lastLoadedShortView = null;
    TypeDisplay[] _handledTypes;
    public override TypeDisplay[] HandledTypes
    {
      get
      {
        if (_handledTypes == null)
        {
          _handledTypes = new TypeDisplay[] { HelperClass.CatalogTypeDisplay };
        }
        return _handledTypes;
      }
    }

    TypeDisplay _myTypeDisplay;
    public override TypeDisplay MyTypeDisplay
    {
      get
      {
        // The flag is never cleared here, so each read takes the display again from HelperClass.
        if (_isMyTypeDisplayInitNeeded)
        {
          _myTypeDisplay = HelperClass.CatalogTypeDisplay;
        }
        return _myTypeDisplay;
      }
    }

    public override IStorableObject GetObject(object id)
    {
      Catalog catalog = null;
      // Reset before the id check so a stale view cannot be matched after an empty id or failed
      // lookup.
      _lastLoadedShortView = null;
      if (id == null || string.IsNullOrEmpty(id.ToString()))
      {
        return null;
      }
      CatalogView catalogView = (CatalogView)CatalogServiceManager.MyInstance.GetFullView(_login, id.ToString());
      if (catalogView != null)
      {
        catalog = new Catalog(this, _login, catalogView);
      }
      _lastLoadedShortView = Catalog.CatalogToShortView(catalog);
      return catalog;
    }

    public override IStorableObject AddNewObject(Type objectType)
    {
      Catalog catalog = null;
      _lastLoadedShortView = null;
      // Only the Catalog type is created; anything else returns null.
      if (objectType == typeof(Catalog))
      {
        ValidationView validationView = CatalogServiceManager.MyInstance.GetObjectPadRight(_login, ObjectPadFunctionEnum.AddNew);
        // Missing validation is treated as allowed; only a Value of false shows the message and
        // leaves the result null.
        if (validationView != null && !validationView.Value)
        {
          Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);
        }
        else
        {
          CatalogView catalogView = CatalogServiceManager.MyInstance.CreateNewCatalog(_login);
          if (catalogView != null)
          {
            catalog = new Catalog(this, _login, catalogView);
          }
        }
      }
      _lastLoadedShortView = Catalog.CatalogToShortView(catalog);
      return catalog;
    }

    public override PropertySheetControl GetPropertySheetControl(object id, out Size propertySheetSize)
    {
      propertySheetSize = PresentationLayerHelper.cStandardWindowSize;
      if (id == null || string.IsNullOrEmpty(id.ToString()))
      {
        return null;
      }
      ShortView shortView = null;
      // Matching by the string form of the id lets the sheet reuse the view just loaded by
      // GetObject.
      if (_lastLoadedShortView != null && _lastLoadedShortView.Id == id.ToString())
      {
        shortView = _lastLoadedShortView;
      }
      else
      {
        shortView = CatalogServiceManager.MyInstance.GetShortView(_login, id.ToString());
      }
      if (shortView != null)
      {
        // True only for more than one filtered object, e.g. 3 allows navigation and 1 does not.
        bool allowNavigation = FilteredObjectsNumber > 1 ? true : false;
        PropertySheetControl result = HelperClass.CreatePropertySheetCatalog(this, _login, shortView, false, allowNavigation);
        if (result != null)
        {
          if (_createdPropertySheets == null)
          {
            _createdPropertySheets = new List<PropertySheetControl>();
          }
          _createdPropertySheets.Add(result);
        }
        return result;
      }
      return null;
    }

    #endregion IObjectPadWindowManager Members

    #region IDisposable Members

    protected override void Dispose(bool disposing)
    {
      // Tracked sheets are disposed only on the first explicit Dispose, before base.Dispose runs.
      if (!this.Disposed && disposing && _createdPropertySheets != null && _createdPropertySheets.Count > 0)
      {
        foreach (PropertySheetControl propertySheetControl in _createdPropertySheets)
        {
          propertySheetControl.Dispose();
        }
      }
      base.Dispose(disposing);
    }

    #endregion IDisposable Members
  }
}
