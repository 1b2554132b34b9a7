namespace Torvozo.CashDeskApplication.Properties {
    /// <summary>
    /// Strongly typed resource accessor for Properties/Resources.resx (embedded as
    /// "Torvozo.CashDeskApplication.Properties.Resources").
    /// </summary>
    internal class Resources {

        private static global::System.Resources.ResourceManager resourceMan;

        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("Torvozo.CashDeskApplication.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        /// <summary>The HTML page of the about box, with the ##...## fields AboutBoxManager fills in.</summary>
        internal static string AboutBoxContent {
            get { return ResourceManager.GetString("AboutBoxContent"); }
        }

        /// <summary>The icon of the coder maintenance window.</summary>
        internal static global::System.Drawing.Icon CoderMaintenance {
            get { return (global::System.Drawing.Icon)ResourceManager.GetObject("CoderMaintenance"); }
        }
    }
}
