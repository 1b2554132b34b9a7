using System;
using System.Collections.Generic;
using Torvozo.Application;
using TorvoZo.Windows.Forms;
using Torvozo.Services;
using Torvozo.ConfiguratorServices;
using Torvozo.ConfiguratorPresentationLayer.CashDeskManagement;
using Torvozo.ConfiguratorPresentationLayer.PreferenceManagement;
using Torvozo.PresentationLayer;
using PropertySheetControl = TorvoZo.Windows.Forms.PropertySheetControl;
using ObjectPadWindowManager = Torvozo.Application.ObjectPadWindowManager;

namespace Torvozo.ConfiguratorApplication
{
    /// <summary>
    /// Gestione in memoria dello stato delle Preferenze in consultazione e modifica.
    /// </summary>
    public class PreferenceObjectPadWindowManager : ObjectPadWindowManager
    {
        #region private fields

        /// <summary>
        /// Identifica il localization domain di riferimento.
        /// </summary>
        private const int _cLocalizationDomain = 4;
        /// <summary>
        /// Oggetto di login dal quale trarre le autorizzazioni dell'utente in causa.
        /// </summary>
        private readonly LoginView _login;
        /// <summary>
        /// Lista dei controlli a lista dei dettagli creati. Utile per implementazione del Dispose(bool).
        /// </summary>
        private List<PropertySheetControl> _createdPropertySheets;
        /// <summary>
        /// Contiene l'ultima ShortView caricata durante il metodo GetObject.
        /// Valore da sfruttare (se si caricano le ShortView in modo parallelo)
        /// per estrarre in una condizione piú performatica la PropetySheet in quanto
        /// mancherà l'ulteriore roundtrip per la generazione della ShortView vera e propria.
        /// </summary>
        private ShortView _lastLoadedShortView;
        /// <summary>
        /// TypeDisplay gestita dal PreferenceObjectPadWindowManager.
        /// </summary>
        private TypeDisplay _myTypeDisplay;
        /// <summary>
        /// Indica se la TypeDisplay gestita deve essere inizializzata.
        /// </summary>
        private bool _isMyTypeDisplayInitNeeded = true;

        #endregion private fields

        #region private methods

        /// <summary>
        /// Looks up the text for the given key in this manager's fixed localization domain, so
        /// every message of this window comes from the same domain.
        /// </summary>
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return Torvozo.Internationalization.LocalizedText.MyInstance.GetLocalizedText(
                MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        #endregion private methods

        #region public constructors

        /// <summary>
        /// Inizializza una nuova instanza della classe PreferenceObjectPadWindowManager utilizzando il limit 
        /// per i servizi relativi alla funzionalità preferenze degli switch.
        /// </summary>
        /// <param name="login">Oggetto di login utilizzato durante le operazioni di servizio.</param>
        public PreferenceObjectPadWindowManager(
            LoginView login) : this(login, new PreferenceLimitationView(PreferenceLimitationEnum.None))
        { }

        #endregion public constructors

        #region protected constructors

        /// <summary>Inizializza una nuova instanza della classe PreferenceObjectPadWindowManager.</summary>
        /// <param name="login">Oggetto di login utilizzato durante le operazioni di servizio.</param>
        /// <param name="limitation">Limit in base al quale l'istanza della classe PreferenceObjectPadWindowManager identifica le macro tipologie da gestire
        /// all’interno del PreferenceObjectPad.</param>
        /// <remarks>Utilizzabile dai progetti derivati.</remarks>
        protected internal PreferenceObjectPadWindowManager(
            LoginView login,
            PreferenceLimitationView limitation)
            : base(
            login,
            PreferenceServiceManager.MyInstance,
            limitation)
        {
            // Kept for the whole lifetime of the manager: every rights check and every service
            // call below is made on behalf of this login.
            _login = login;

            // Resolved once at construction, so the waiting text stays the same until a new
            // manager is created.
            WaitingMessage = FindMessage(LocalizationEnum.WaitingMessage);

            // imposta il ValidationLayout di default a ValidationLayoutEnum.MultipleSelection 
            ValidationLayout = SecondaryWindowForm.ValidationLayoutEnum.MultipleSelection;
        }

        #endregion protected constructors

        #region public properties

        /// <summary>
        /// Kept in a static member of Preference rather than on this instance, so every preference
        /// manager reads and writes the same last-saved id.
        /// </summary>
        public override string LastUpdatedObjectId
        {
            get { return Preference.LastSavedObjectIdToSelect; }
            set { Preference.LastSavedObjectIdToSelect = value; }
        }

        /// <summary>
        /// Rebuilt and re-checked against the service on every read, so a change of rights shows up
        /// the next time the list is requested. The order is always cash desk, sale profile, user.
        /// If none is readable, the array is empty.
        /// </summary>
        public override TypeDisplay[] HandledTypes
        {
            get
            {
                List<TypeDisplay> result = new List<TypeDisplay>();

                //aggiunta CashDeskPreference se autorizzato
                ValidationView rightCashDeskPreference = PreferenceServiceManager.MyInstance.GetPreferenceRight(
                    _login,
                    PreferenceFunctionEnum.ReadPreferenceCashDesk);
                // A null answer counts as allowed: the type is hidden only when the service
                // explicitly returns a false value. The same rule applies to the two checks below.
                if (rightCashDeskPreference == null || rightCashDeskPreference.Value)
                {
                    result.Add(HelperClass.PreferenceCashDeskTypeDisplay);
                }

                //aggiunta SaleProfilePreference se autorizzato
                ValidationView rightSaleProfilePreference = PreferenceServiceManager.MyInstance.GetPreferenceRight(
                    _login,
                    PreferenceFunctionEnum.ReadPreferenceSaleProfile);
                if (rightSaleProfilePreference == null || rightSaleProfilePreference.Value)
                {
                    result.Add(HelperClass.PreferenceSaleProfileTypeDisplay);
                }

                //aggiunta UserPreference se autorizzato
                ValidationView rightUserPreference = PreferenceServiceManager.MyInstance.GetPreferenceRight(
                    _login,
                    PreferenceFunctionEnum.ReadPreferenceUser);
                if (rightUserPreference == null || rightUserPreference.Value)
                {
                    result.Add(HelperClass.PreferenceUserTypeDisplay);
                }

                return result.ToArray();
            }
        }

        /// <summary>
        /// The display comes from HelperClass and is cached in a field that is returned to callers.
        /// </summary>
        public override TypeDisplay MyTypeDisplay
        {
            get
            {
                if (_isMyTypeDisplayInitNeeded)
                {
                    _myTypeDisplay = HelperClass.PreferencePadTypeDisplay;
                }
                return _myTypeDisplay;
            }
        }

        #endregion public properties

        #region public methods

        /// <summary>
        /// Returns null for a null or empty id, and also when the service finds no view. It returns
        /// null too when the view's level is not one of the three handled ones.
        /// </summary>
        public override IStorableObject GetObject(object id)
        {
            Preference result = null;
            // Cleared first so that a failed or empty lookup never leaves the short view of an
            // earlier object in place.
            _lastLoadedShortView = null;

            if ((id == null) || String.IsNullOrEmpty(id.ToString()))
            {
                return null;
            }

            PreferenceView preferenceView =
                (PreferenceView)PreferenceServiceManager.MyInstance.GetFullView(_login, id.ToString());
            if (preferenceView != null)
            {
                if (preferenceView != null)
                {
                    // The concrete business type follows the level stored in the view, not the
                    // type requested by the caller.
                    if (preferenceView.Level == SettingsLevelEnum.CashDesk)
                        result = new PreferenceCashDesk(this, _login, preferenceView);
                    else if (preferenceView.Level == SettingsLevelEnum.SaleProfile)
                        result = new PreferenceSaleProfile(this, _login, preferenceView);
                    else if (preferenceView.Level == SettingsLevelEnum.User)
                        result = new PreferenceUser(this, _login, preferenceView);
                }
            }

            // Cached so that GetPropertySheetControl, when called next for the same id, can skip a
            // second round trip to the service.
            _lastLoadedShortView = PreferenceCashDesk.PreferenceToShortView(result);
            return result;
        }
        /// <summary>
        /// Crea un oggetto business Preference di default e invoca l'ObjectPad in modalità di aggiunta di un nuovo oggetto.
        /// </summary>
        /// <param name="objectType">Il tipo di oggetto da aggiungere.</param>
        /// <returns>Null, oppure, l'oggetto business aggiunto e salvato nel contesto del ObjectPadWindowManager</returns>
        public override IStorableObject AddNewObject(Type objectType)
        {
            Preference result = null;
            _lastLoadedShortView = null;
            if (objectType == typeof(PreferenceCashDesk))
            {
                ValidationView CreatePreferenceRight =
                    PreferenceServiceManager.MyInstance.GetObjectPadRight(
                        _login, ObjectPadFunctionEnum.ManageObjectPadCreate);
                // Only an explicit false blocks creation. A null right is treated as permission,
                // as in HandledTypes.
                if (CreatePreferenceRight != null && !CreatePreferenceRight.Value)
                {
                    Application.HelperClass.ShowValidationViewMessage(this, CreatePreferenceRight);
                }
                else
                {
                    //Aggiunta per creazione nuova preference
                    PreferenceView preferenceView = PreferenceServiceManager.MyInstance.CreateNewCashDeskPreference(
                        _login);
                    result = new PreferenceCashDesk(this, _login, preferenceView);
                }
            }
            else if (objectType == typeof(PreferenceSaleProfile))
            {
                ValidationView CreatePreferenceRight =
                    PreferenceServiceManager.MyInstance.GetObjectPadRight(
                        _login, ObjectPadFunctionEnum.ManageObjectPadCreate);
                if (CreatePreferenceRight != null && !CreatePreferenceRight.Value)
                {
                    Application.HelperClass.ShowValidationViewMessage(this, CreatePreferenceRight);
                }
                else
                {
                    //Aggiunta per creazione nuova preference
                    PreferenceView preferenceView = PreferenceServiceManager.MyInstance.CreateNewSaleProfilePreference(_login);
                    result = new PreferenceSaleProfile(this, _login, preferenceView);
                }
            }
            else if (objectType == typeof(PreferenceUser))
            {
                ValidationView CreatePreferenceRight =
                    PreferenceServiceManager.MyInstance.GetObjectPadRight(
                        _login, ObjectPadFunctionEnum.ManageObjectPadCreate);
                if (CreatePreferenceRight != null && !CreatePreferenceRight.Value)
                {
                    Application.HelperClass.ShowValidationViewMessage(this, CreatePreferenceRight);
                }
                else
                {
                    //Aggiunta per creazione nuova preference
                    PreferenceView preferenceView = PreferenceServiceManager.MyInstance.CreateNewUserPreference(_login);
                    result = new PreferenceUser(this, _login, preferenceView);
                }
            }

            // Stores the short view of the new object, or the result for null, so that the
            // property sheet opened right after creation can use it.
            _lastLoadedShortView = PreferenceCashDesk.PreferenceToShortView(result);
            return result;
        }

        /// <summary>
        /// Crea un controllo a lista dei dettagli per la visualizzazione degli elementi
        /// del tipo trattato dall’ObjectPadWindowManager.
        /// </summary>
        /// <param name="id">Id dell’oggetto selezionato nel SelectionPad durante il login.</param>
        /// <param name="propertySheetSize">Dimensione predefinita del controllo.</param>
        /// <returns>Istanza del PropertySheetControl generato.</returns>
        /// <remarks>Richiamato dal metodo ObjectPadWindowManager.CreateObjectPad()</remarks>
        public override PropertySheetControl GetPropertySheetControl(object id, out System.Drawing.Size propertySheetSize)
        {
            propertySheetSize = PresentationLayerHelper.cStandardWindowSize;

            if (id == null || string.IsNullOrEmpty(id.ToString()))
            {
                return null;
            }

            ShortView shortView = null;

            // Reuses the short view stored by GetObject or AddNewObject only when the ids match as
            // strings. Otherwise it is fetched again from the service.
            if (_lastLoadedShortView != null && _lastLoadedShortView.Id == id.ToString())
            {
                shortView = _lastLoadedShortView;
            }
            else
            {
                shortView = PreferenceServiceManager.MyInstance.GetShortView(_login, id.ToString());
            }

            if (shortView != null)
            {
                // The first and previous buttons are shown only when the filtered list holds more
                // than one object, for example 2 or more.
                bool showFirstPrevButtons = (FilteredObjectsNumber > 1);
                PropertySheetControl preferencePropertySheetControl =
                    HelperClass.CreatePropertySheetPreference(this, _login, shortView, false, showFirstPrevButtons);
                if (preferencePropertySheetControl != null)
                {
                    // The list is created lazily on the first sheet. Every sheet created is kept
                    // so that Dispose can release it, and the list is never emptied here.
                    if (_createdPropertySheets == null)
                    {
                        //Allora serve....
                        _createdPropertySheets = new List<PropertySheetControl>();
                    }
                    //Memorizzazione oggetto...
                    _createdPropertySheets.Add(preferencePropertySheetControl);
                }
                return preferencePropertySheetControl;
            }
            else
            {
                return null;
            }

        }

        #endregion public methods

        /// <summary>
        /// The value is the text number passed to the localization lookup inside
        /// _cLocalizationDomain.
        /// </summary>
        private enum LocalizationEnum : int
        {
            WaitingMessage = 0
        }

        #region dispose

        /// <summary>Cleaning up resource used.</summary>
        /// <param name="disposing">Parametro di input.</param>
        protected override void Dispose(bool disposing)
        {
            // Sheets are disposed only on an explicit dispose, and only once. The base call still
            // runs on every path, including after an earlier dispose.
            if (!Disposed && disposing && _createdPropertySheets != null && _createdPropertySheets.Count > 0)
            {
                foreach (PropertySheetControl item in _createdPropertySheets)
                {
                    item.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #endregion dispose
    }
}
