namespace TorvoZo.Devices.Properties
{
    /// <summary>User settings of the device library (the access system last applied).</summary>
    internal sealed class Settings : global::System.Configuration.ApplicationSettingsBase
    {
        private static Settings defaultInstance = (Settings)global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings());

        public static Settings Default
        {
            get { return defaultInstance; }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string AccessSystemDeviceSerial
        {
            get { return (string)this["AccessSystemDeviceSerial"]; }
            set { this["AccessSystemDeviceSerial"] = value; }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("None")]
        public global::TorvoZo.Devices.AccessSystemConfig AccessSystemConfig
        {
            get { return (global::TorvoZo.Devices.AccessSystemConfig)this["AccessSystemConfig"]; }
            set { this["AccessSystemConfig"] = value; }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("1970-01-01")]
        public global::System.DateTime AccessSystemUpdate
        {
            get { return (global::System.DateTime)this["AccessSystemUpdate"]; }
            set { this["AccessSystemUpdate"] = value; }
        }
    }
}
