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

        protected LoginView Login
        {
            get { return _login; }
        }

        protected IObjectPadService Service
        {
            get { return _service; }
        }
    }
}
