/*
 * Holds the application's settings behind one synchronized shared instance: a user-changeable
 * output folder and a read-only database connection string.
 */
namespace SagCalcOneInstalation.Properties
{
    internal sealed class Settings : global::System.Configuration.ApplicationSettingsBase
    {
        public static Settings Default { get; } = (Settings)Synchronized(new Settings());

        /// <summary>The folder for the run logs and result files; the temp folder until one is set.</summary>
        [global::System.Configuration.UserScopedSetting()]
        [global::System.Configuration.DefaultSettingValue("")]
        public string OutLogDir
        {
            get
            {
                string dir = (string)this["OutLogDir"];
                // An empty stored value, which is the default, falls back to the system temp path,
                // so an unset folder yields a real path instead of empty text.
                return dir.Length > 0 ? dir : global::System.IO.Path.GetTempPath();
            }
            // Assigning only changes the value in memory; it is written to the user's settings
            // once Save is called on the settings object.
            set { this["OutLogDir"] = value; }
        }

        [global::System.Configuration.ApplicationScopedSetting()]
        [global::System.Configuration.DefaultSettingValue("Data Source=|DataDirectory|\\SagConductorCEDB.sdf")]
        public string SagConductorCEDBConnectionString
        {
            get { return (string)this["SagConductorCEDBConnectionString"]; }
        }
    }
}
