using System;

namespace Torvozo.PresentationLayer
{
    /// <summary>
    /// E-Mail control manager
    /// </summary>
    public class EMailControlManager : StringControlManager, IEMailControlManager
    {
        /// <summary>
        /// Create a new instance of the control
        /// </summary>
        public EMailControlManager() : this(null, null, false, false, null, 0, false)
        {
        }

        /// <summary>
        /// Create a new instance of the control
        /// </summary>
        /// <param name="text">Text</param>
        /// <param name="value">Value</param>
        /// <param name="allowUpdate">Allow user to update the value</param>
        /// <param name="useTouchScreenExtension">Use touch screen extension</param>
        /// <param name="sourceId">Source Id to use with source/value concept</param>
        /// <param name="maxLength">Max length of text</param>
        /// <param name="displayAsMandatory">Display the control as mandatory</param>
        public EMailControlManager(string text, object value, bool allowUpdate, bool useTouchScreenExtension, string sourceId, int maxLength, bool displayAsMandatory) : base(text, value, allowUpdate, useTouchScreenExtension, sourceId, maxLength, displayAsMandatory)
        {
        }

        /// <summary>
        /// Send E-Mail
        /// </summary>
        public virtual void SendEMail()
        {
            // Sending is the only action here, and it refuses to run on a disposed manager.
            if (Disposed)
            {
                throw new ObjectDisposedException(GetType().Name);
            }
        }

        /// <summary>
        /// Local disposed flag; it is private, so the base class keeps its own state apart from
        /// this one.
        /// </summary>
        private bool Disposed
        {
            get;
            set;
        }
        /// <summary>
        /// Release object
        /// </summary>
        /// <param name="disposing">Disposing</param>
        protected override void Dispose(bool disposing)
        {
            // The flag is set once and the base dispose still runs on every call.
            if (!Disposed)
            {
                Disposed = true;
            }
            base.Dispose(disposing);
        }
    }
}
