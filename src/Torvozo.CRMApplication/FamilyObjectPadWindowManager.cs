/*
 * Manages the family object pad on top of ObjectPadWindowManager, fetching and creating family
 * views through FamilyServiceManager for the given login. GetObject and AddNewObject wrap each
 * view in a Family and cache its short view. GetPropertySheetControl reuses that cached short view
 * when asked for the same id. Property sheets and nested window managers created here are kept in
 * lists so that Dispose can release them along with this manager.
 */
using System;
using System.Collections.Generic;
using Torvozo.Internationalization;
using TorvoZo.Windows.Forms;
using Torvozo.Services;
using Torvozo.CRMServices;
using System.Windows.Forms;
using Torvozo.Application;
using System.Drawing;
using PropertySheetControl = TorvoZo.Windows.Forms.PropertySheetControl;

namespace Torvozo.CRMApplication
{
    public class FamilyObjectPadWindowManager : ObjectPadWindowManager
    {
        #region constructor

        /// <summary>
        /// Passes the base a family limitation of Nolimitation and resolves the waiting message
        /// once, at construction.
        /// </summary>
        public FamilyObjectPadWindowManager(LoginView login, string defaultFamilyName)
            : base(login, FamilyServiceManager.MyInstance, new FamilyLimitationView(FamilyLimitationEnum.Nolimitation))
        {
            _login = login;
            _defaultFamilyName = defaultFamilyName;
            WaitingMessage = FindMessage(LocalizationEnum.WaitingMessage);
        }

        #endregion

        #region Localization

        private const int _cLocalizationDomain = 18;

        private enum LocalizationEnum
        {
            WaitingMessage = 0
        }

        /// <summary>
        /// Looks up an entry of this class's localization domain in the MDB file named by
        /// MyLocalization, using the enum value as the entry number.
        /// </summary>
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        #endregion


        #region LastUpdatedObjectId

        /// <summary>
        /// The id is kept in Family.LastSavedObjectIdToSelect rather than in a field of this
        /// manager.
        /// </summary>
        public override string LastUpdatedObjectId
        {
            get
            {
                return Family.LastSavedObjectIdToSelect;
            }
            set
            {
                Family.LastSavedObjectIdToSelect = value;
            }
        }

        #endregion

        #region HandledTypes

        private TypeDisplay[] _handledTypes;
        /// <summary>
        /// Builds a one-element array holding the family type display on first read, then returns
        /// that same array on later reads.
        /// </summary>
        public override TypeDisplay[] HandledTypes
        {
            get
            {
                if (_handledTypes == null)
                {
                    _handledTypes = new TypeDisplay[] { HelperClass.FamilyTypeDisplay };
                }
                return _handledTypes;
            }
        }

        #endregion

        #region MyTypeDisplay

        private TypeDisplay _myTypeDisplay;
        private bool _isMyTypeDisplayInitNeeded = true;

        /// <summary>
        /// Returns HelperClass.FamilyTypeDisplay, the same display listed in HandledTypes.
        /// </summary>
        public override TypeDisplay MyTypeDisplay
        {
            get
            {
                if (_isMyTypeDisplayInitNeeded)
                {
                    _myTypeDisplay = HelperClass.FamilyTypeDisplay;
                }
                return _myTypeDisplay;
            }
        }

        #endregion

        #region AllowMassiveEdition

        public override bool AllowMassiveEdition
        {
            get
            {
                return true;
            }
        }

        #endregion

        #region GetObject

        /// <summary>
        /// Short view of the family most recently loaded or created, reused by
        /// GetPropertySheetControl to skip a service call for the same id.
        /// </summary>
        private Torvozo.Services.ShortView _lastLoadedShortView;

        /// <summary>
        /// The cache is cleared before the id check, so a null or empty id returns null and also
        /// leaves no cached short view.
        /// </summary>
        public override IStorableObject GetObject(object id)
        {
		    Family family = null;
            // Clear cached shortview:
            _lastLoadedShortView = null;

            if (id == null || string.IsNullOrEmpty(id.ToString()))
            {
                return null;
            }

            FamilyView familyView = (FamilyView)FamilyServiceManager.MyInstance.GetFullView(_login, id.ToString());
            if (familyView != null)
            {
                family = new Family(this, _login, familyView);
            }
            // The cache is refreshed even when no view came back and family is still null.
            _lastLoadedShortView = Family.FamilyToShortView(family);
            return family;
        }

        #endregion

        #region AddNewObject

        /// <summary>
        /// Only typeof(Family) creates anything; any other type returns null after the cache
        /// refresh.
        /// </summary>
        public override IStorableObject AddNewObject(Type objectType)
        {
            Family family = null;
            // Clear cached shortview:
            _lastLoadedShortView = null;

            if (objectType == typeof(Family))
            {
                // Check first, if current user has the necessary rights...
                ValidationView validationView = FamilyServiceManager.MyInstance.GetObjectPadRight(_login, ObjectPadFunctionEnum.New);
                // A null validation view counts as permission; only an explicit false Value blocks
                // creation and shows the message, and family then stays null.
                if (validationView != null && !validationView.Value)
                {
                    // NOT allowed to create new family !!!! SHow error
                    Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);
                }
                else
                {

                    FamilyView familyView = FamilyServiceManager.MyInstance.CreateNewFamily(_login);
                    if (familyView != null)
                    {
                        family = new Family(this, _login, familyView);
                    }
                }
            }
            _lastLoadedShortView = Family.FamilyToShortView(family);
            return family;
        }

        #endregion

        #region GetPropertySheetControl

        public override TorvoZo.Windows.Forms.PropertySheetControl GetPropertySheetControl(object id, out System.Drawing.Size propertySheetSize)
        {
            // The out size is assigned first so that it is set on every return path, including the
            // early null return.
            propertySheetSize = PresentationLayer.PresentationLayerHelper.cStandardWindowSize;
		    if (id == null || string.IsNullOrEmpty(id.ToString()))
		    {
			    return null;
		    }

            Torvozo.Services.ShortView shortView = null;
            // Reuses the cached short view only on an exact string match, so after GetObject("42")
            // a sheet for "42" needs no second service lookup.
            if (_lastLoadedShortView != null && (_lastLoadedShortView.Id == id.ToString()))
            {
                shortView = _lastLoadedShortView;
            }
            else
            {
                shortView = (Torvozo.Services.ShortView)FamilyServiceManager.MyInstance.GetShortView(_login, id.ToString());
            }

            if (shortView != null)
            {
                // Several-objects mode is on only when more than one object is filtered, so 3
                // filtered objects give true and 1 gives false.
                bool isSeveralObjectsMode = (FilteredObjectsNumber > 1);
                PropertySheetFamily propertySheetControl = HelperClass.CreatePropertySheetFamily(this, _login, shortView, false, isSeveralObjectsMode, _defaultFamilyName);
                if (propertySheetControl != null)
                {
                    if (_createdPropertySheets == null)
                    {
                        _createdPropertySheets = new List<PropertySheetControl>();
                    }
                    // Each created sheet is recorded so that Dispose can release it later.
                    _createdPropertySheets.Add(propertySheetControl);
                }
                return propertySheetControl;
            }
            return null;
        }

        #endregion

        #region GetObjectPadWindowManagerFromAttribute

        /// <summary>
        /// A null attribute returns null without calling the helper; a non-null manager that comes
        /// back is recorded for disposal.
        /// </summary>
        public override ObjectPadWindowManager GetObjectPadWindowManagerFromAttribute(Torvozo.Services.ObjectPadAttributeTypeView objectPadAttribute)
        {
            if (objectPadAttribute != null)
            {
                ObjectPadWindowManager objectPadWindowManagerFromAttribute = HelperClass.CreateObjectPadWindowManagerFromAttribute(_login, objectPadAttribute);
                if (objectPadWindowManagerFromAttribute != null)
                {
                    if (_createdObjectPadWM == null)
                    {
                        _createdObjectPadWM = new List<ObjectPadWindowManager>();
                    }
                    _createdObjectPadWM.Add(objectPadWindowManagerFromAttribute);
                }
                return objectPadWindowManagerFromAttribute;
            }
            return null;
        }

        #endregion


        #region properties

        private List<ObjectPadWindowManager> _createdObjectPadWM;
        private List<TorvoZo.Windows.Forms.PropertySheetControl> _createdPropertySheets;
        private readonly LoginView _login;
        private string _defaultFamilyName;

        #endregion

        #region methods

        #region IDisposable Members

        /// <summary>
        /// Nested managers and property sheets are disposed only on an explicit dispose that has
        /// not already run. The base Dispose is called on every path, including finalization.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (!Disposed)
            {
                if (disposing)
                {
                    if (_createdObjectPadWM != null && _createdObjectPadWM.Count > 0)
                    {
                        foreach (ObjectPadWindowManager op in _createdObjectPadWM)
                        {
                            op.Dispose();
                        }
                    }
                    if (_createdPropertySheets != null && _createdPropertySheets.Count > 0)
                    {
                        foreach (PropertySheetControl ps in _createdPropertySheets)
                        {
                            ps.Dispose();
                        }
                    }
                }
            }
            base.Dispose(disposing);
        }

        #endregion
        #endregion

    }
}
