using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.Application
{
    /// <summary>
    /// Property sheet of the objects of one object pad service, shown for one login.
    /// </summary>
    public class PropertySheetControl : TorvoZo.Windows.Forms.PropertySheetControl
    {
        private readonly LoginView _login;
        private readonly IObjectPadService _service;

        /// <summary>
        /// For the designer: no login and no service.
        /// </summary>
        protected PropertySheetControl()
        {
        }

        public PropertySheetControl(LoginView login, IObjectPadService service, TypeDisplay typeDisplay)
            : base(typeDisplay)
        {
            _login = login;
            _service = service;
        }

        /// <summary>
        /// Tells the form whether the mandatory data of the sheet are filled.
        /// </summary>
        protected void SetMandatoryDataFilled(bool mandatoryDataFilled)
        {
            MandatoryDataFilled = mandatoryDataFilled;
        }
    }
}
