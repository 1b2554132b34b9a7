using System;

namespace TorvoZo.Devices {
    /// <summary>
    /// Setting objects for the coder light.
    /// </summary>
    [Serializable]
    public class CoderLightConfig : OposConfig {
        /// <summary>
        /// Construct the configuration for the coder light.
        /// </summary>
        public CoderLightConfig(string name, string description)
            : base(name, description) {
        }

        /// <summary>
        /// Creates an empty configuration object.
        /// </summary>
        public CoderLightConfig()
            : base("Coder Light") {
        }
    }
}
