/*
 * Serves B2B customers to the generic object pad: it loads or creates them through
 * B2BCustomerServiceManager and builds their property sheets through HelperClass. GetObject and
 * AddNewObject cache the short view of what they return. A later GetPropertySheetControl call for
 * the same id reuses that view instead of asking the service again. Every sheet it creates is kept
 * and disposed together with the manager.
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
  public class B2BCustomerObjectPadWindowManager : ObjectPadWindowManager
  {
    /// <summary>
    /// Domain number passed to every localized text lookup in this class.
    /// </summary>
    private const int _cLocalizationDomain = 2;
    private enum LocalizationEnum
    {
      WaitingMessage,
    }

    /// <summary>
    /// The enum member's ordinal is the text number, so WaitingMessage reads text 0 of this domain;
    /// reordering the enum changes which text is read.
    /// </summary>
    static string FindMessage(LocalizationEnum localizationNumber)
    {
      return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
    }

    #region Constructors

    /// <summary>
    /// Default pad with limitation kind None and a null id list.
    /// </summary>
    public B2BCustomerObjectPadWindowManager(LoginView login)
      : this(login, new B2BCustomerLimitationView(B2BCustomerLimitationEnum.None, null))
    { }

    bool _isMyTypeDisplayInitNeeded = true;
    readonly LoginView _login;
    /// <summary>
    /// Created on the first sheet and holding every sheet GetPropertySheetControl returns, so
    /// Dispose can release them.
    /// </summary>
    List<PropertySheetControl> _createdPropertySheets;

    protected internal B2BCustomerObjectPadWindowManager(LoginView login, B2BCustomerLimitationView limitation)
      : base(login, B2BCustomerServiceManager.MyInstance, limitation)
    {
      _login = login;
      WaitingMessage = FindMessage(LocalizationEnum.WaitingMessage);
    }

    #endregion

    #region IObjectPadWindowManager Members

    /// <summary>
    /// Backed by a static on B2BCustomer, so every manager of this type reads and writes the same
    /// id.
    /// </summary>
    public override string LastUpdatedObjectId
    {
      get
      {
        return B2BCustomer.LastSavedObjectIdToSelect;
      }
      set
      {
        B2BCustomer.LastSavedObjectIdToSelect = value;
      }
    }

    /// <summary>
    /// Short view of the object last returned by GetObject or AddNewObject, or null;
    /// GetPropertySheetControl reuses it when the ids match.
    /// </summary>
    ShortView _lastLoadedShortView = null;
    TypeDisplay[] _handledTypes;
    public override TypeDisplay[] HandledTypes
    {
      get
      {
        if (_handledTypes == null)
        {
          _handledTypes = new TypeDisplay[] { HelperClass.B2BCustomerTypeDisplay };
        }
        return _handledTypes;
      }
    }

    TypeDisplay _myTypeDisplay;
    public override TypeDisplay MyTypeDisplay
    {
      get
      {
        // While the flag stays true, every read reloads the field from HelperClass.
        if (_isMyTypeDisplayInitNeeded)
        {
          _myTypeDisplay = HelperClass.B2BCustomerTypeDisplay;
        }
        return _myTypeDisplay;
      }
    }

    public override IStorableObject GetObject(object id)
    {
      B2BCustomer b2BCustomer = null;
      // Cleared first, so an empty id or a failed lookup never leaves the previous object's view
      // to be reused.
      _lastLoadedShortView = null;
      if (id == null || string.IsNullOrEmpty(id.ToString()))
      {
        return null;
      }
      B2BCustomerView b2BCustomerView = (B2BCustomerView)B2BCustomerServiceManager.MyInstance.GetFullView(_login, id.ToString());
      if (b2BCustomerView != null)
      {
        b2BCustomer = new B2BCustomer(this, _login, b2BCustomerView);
      }
      _lastLoadedShortView = B2BCustomer.B2BCustomerToShortView(b2BCustomer);
      return b2BCustomer;
    }

    public override IStorableObject AddNewObject(Type objectType)
    {
      B2BCustomer b2BCustomer = null;
      _lastLoadedShortView = null;
      // Any other type skips creation, and null is returned.
      if (objectType == typeof(B2BCustomer))
      {
        ValidationView validationView = B2BCustomerServiceManager.MyInstance.GetObjectPadRight(_login, ObjectPadFunctionEnum.AddNew);
        // A null validation counts as permission; only an explicit false shows the message, and
        // the method then returns null.
        if (validationView != null && !validationView.Value)
        {
          Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);
        }
        else
        {
          B2BCustomerView b2BCustomerView = B2BCustomerServiceManager.MyInstance.CreateNewB2BCustomer(_login);
          if (b2BCustomerView != null)
          {
            b2BCustomer = new B2BCustomer(this, _login, b2BCustomerView);
          }
        }
      }
      _lastLoadedShortView = B2BCustomer.B2BCustomerToShortView(b2BCustomer);
      return b2BCustomer;
    }

    public override PropertySheetControl GetPropertySheetControl(object id, out Size propertySheetSize)
    {
      propertySheetSize = PresentationLayerHelper.cStandardWindowSize;
      if (id == null || string.IsNullOrEmpty(id.ToString()))
      {
        return null;
      }
      ShortView shortView = null;
      // Ids are compared as strings, so the cache is used when the pad asks for the sheet of the
      // object it has just loaded.
      if (_lastLoadedShortView != null && _lastLoadedShortView.Id == id.ToString())
      {
        shortView = _lastLoadedShortView;
      }
      else
      {
        shortView = B2BCustomerServiceManager.MyInstance.GetShortView(_login, id.ToString());
      }
      if (shortView != null)
      {
        // Navigation is offered only when the filter holds several objects: 1 gives false, 2 gives
        // true.
        bool allowNavigation = FilteredObjectsNumber > 1 ? true : false;
        // forceReadOnly is false, so the Write right alone decides whether the sheet can be
        // edited.
        PropertySheetControl result = HelperClass.CreatePropertySheetB2BCustomer(this, _login, shortView, false, allowNavigation);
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
      // Sheets are released only on an explicit Dispose that has not already run, and before the
      // base class disposes.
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
