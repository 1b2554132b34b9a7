using System;
using TorvoZo.Windows.Forms;
using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
    /// <summary>
    /// Object which contain data and help transfer
    /// </summary>
    [Serializable]
    public class ActionPadView : BaseView
    {
        /// <summary>
        /// Initialize value
        /// </summary>
        public ActionPadView()
            : this(Guid.NewGuid().ToString(), string.Empty)
        {
        }

        /// <summary>
        /// Initialize value with parameters
        /// </summary>
        /// <param name="id">Primary key</param>
        /// <param name="stringRepresentation">Remarkable data</param>
        public ActionPadView(string id, string stringRepresentation)
        {
            // The parameterless constructor passes a new Guid string here, so every default view
            // has a distinct id.
            Id = id;
            StringRepresentation = stringRepresentation;
        }

        /// <summary>
        /// Get or set the internal reference
        /// </summary>
        public string InternalReference
        {
            // Not set by either constructor, so it stays null until assigned.
            get;
            set;
        }
    }
}
