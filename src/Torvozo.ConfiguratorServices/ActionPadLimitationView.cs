/*
 * Wraps an action pad limit kind in the shared ObjectPadLimitationView base and passes null where
 * the other limitation views pass an id array.
 */
using System;
using TorvoZo.Windows.Forms;
using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
    [Serializable]
    public class ActionPadLimitationView : ObjectPadLimitationView
    {
        public ActionPadLimitationView(ActionPadLimitationEnum limitation)
            : base(limitation, null)
        {

        }

        /// <summary>
        /// Because this hides rather than overrides, a caller holding the base type still gets the
        /// untyped base value.
        /// </summary>
        new public ActionPadLimitationEnum LimitationType
        {
            get
            {
                return (ActionPadLimitationEnum)base.LimitationType;
            }
        }
    }
}
