/*
 * Pairs a PropertySheetControl with an array of IStorableObject values;
 * TopicServiceManager.GetPropertySheet returns this type.
 */
using TorvoZo.Windows.Forms;

namespace Torvozo.ConfiguratorServices
{
    public class PropertySheetView
    {
        public PropertySheetView(PropertySheetControl control, IStorableObject[] storableObjects)
        {
            Control = control;
            // The array reference is stored as given, so later changes to its items show through
            // here.
            StorableObjects = storableObjects;
        }

        public PropertySheetControl Control
        {
            get;
            set;
        }

        public IStorableObject[] StorableObjects
        {
            get;
            set;
        }
    }
}
