/*
 * Wraps a PropertySheetControl in a BaseView. It is not marked Serializable, and the parameterless
 * constructor leaves the control null and never sets an id.
 */
using TorvoZo.Windows.Forms;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    #region PropertySheetView

    public class PropertySheetView : BaseView
    {
        #region constructors

        public PropertySheetView() : this(null)
        {
        }

        public PropertySheetView(PropertySheetControl ctrlPropertySheet)
        {
            CtrlPropertySheet = ctrlPropertySheet;
        }

        #endregion

        #region properties

        public PropertySheetControl CtrlPropertySheet { get; set; }

        #endregion
    }
    #endregion
}
