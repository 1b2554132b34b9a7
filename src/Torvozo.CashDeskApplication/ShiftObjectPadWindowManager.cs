/*
 * Object pad window that lists shifts. It is wired to the shift service singleton and given a
 * localized waiting message at construction. Its overrides supply the shift type display, the
 * handled-type list and a consult label for the accept button, taken from HelperClass or
 * localization domain 65 on first use.
 */
using System.Windows.Forms;

using Torvozo.Application;
using Torvozo.Services;
using Torvozo.CashDeskServices;
using Torvozo.Helpers;

using TorvoZo.Resources.CashDeskServices;
using TorvoZo.Windows.Forms;
using Torvozo.Internationalization;

namespace Torvozo.CashDeskApplication
{
    internal class ShiftObjectPadWindowManager : ObjectPadWindowManager
    {
        #region Constructors

        /// <summary>
        /// Passes the shift service as the object source and null as the base constructor's third
        /// argument; the login is kept in _login as well as handed to the base.
        /// </summary>
        protected internal ShiftObjectPadWindowManager(Services.LoginView login) : base(login, ShiftServiceManager.MyInstance, null)
        {
            _login = login;
            WaitingMessage = FindMessage(LocalizationEnum.WaitingMessage);
        }

        #endregion Constructors

        #region Implementation of ObjectPadWindowManager

        /// <summary>
        /// Gets or sets the identifier of the last saved shift.
        /// </summary>
        public override string LastUpdatedObjectId { get => Transaction.LastSavedObjectIdToSelect; set => Transaction.LastSavedObjectIdToSelect = value; }

        /// <summary>
        /// Gets an array of objects that contains the handled types: shift.
        /// </summary>
        public override TypeDisplay[] HandledTypes
        {
            // Built on first read and cached, so every caller gets the same one-element array.
            get
            {
                if (_handledTypes==null)
                {
                    _handledTypes=new TypeDisplay[]{HelperClass.ShiftTypeDisplay};
                }
                return _handledTypes;
            }
        }
        
        /// <summary>
        /// Gets the TypeDisplay associated to all objects handled by this object pad.
        /// </summary>
        public override TypeDisplay MyTypeDisplay
        {
            get
            {
                // Reads HelperClass.ShiftTypeDisplay while the init flag is set; the flag starts
                // true, so the first read always fills the field.
                if (_isMyTypeDisplayInitNeeded)
                {
                    _myTypeDisplay=HelperClass.ShiftTypeDisplay;
                }
                return _myTypeDisplay;
            }
        }

        /// <summary>
        /// Gets the consulting acceptButton text.
        /// </summary>
        public override string AcceptButtonText
        {
            get
            {
                // Looked up once and cached; if localization returns null, the lookup is repeated
                // on the next read.
                if (_acceptButtonText==null)
                {
                    _acceptButtonText=FindMessage(LocalizationEnum.Consult);
                }
                return _acceptButtonText;
            }
        }
        #endregion Implementation of ObjectPadWindowManager

        #region Private members

        private enum LocalizationEnum
        {
            WaitingMessage=0,
            Consult = 1
        }

        /// <summary>
        /// Entries 0 and 1 of this domain supply the waiting message and the accept button text.
        /// </summary>
        private const int _cLocalizationDomain = 65;


        private readonly Services.LoginView _login;
        private TypeDisplay[] _handledTypes;
        private TypeDisplay _myTypeDisplay;
        private string _acceptButtonText;
        private bool _isMyTypeDisplayInitNeeded = true;

        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }
        
        #endregion Private members
    }
}
