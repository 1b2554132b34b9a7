/*
 * Wraps a preference limit kind in ObjectPadLimitationView, passing null where the other views
 * pass ids.
 */
using System;
using TorvoZo.Windows.Forms;
using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
    [Serializable]
    public class PreferenceLimitationView : ObjectPadLimitationView
    {
        public PreferenceLimitationView(PreferenceLimitationEnum limitation)
            : base(limitation, null)
        {

        }

        /// <summary>
        /// Reads the stored kind back as PreferenceLimitationEnum for callers that hold this type.
        /// </summary>
        new public PreferenceLimitationEnum LimitationType
        {
            get
            {
                return (PreferenceLimitationEnum)base.LimitationType;
            }
        }
    }
}
