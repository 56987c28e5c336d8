/*
 * Exposes the database connection string as a read-only application setting through one shared,
 * thread-synchronized instance.
 */
namespace JalriMex.Properties
{
    internal sealed class Settings : global::System.Configuration.ApplicationSettingsBase
    {
        public static Settings Default { get; } = (Settings)Synchronized(new Settings());

        [global::System.Configuration.ApplicationScopedSetting()]
        [global::System.Configuration.DefaultSettingValue("Data Source=|DataDirectory|\\SagConductorCEDB.sdf")]
        public string SagConductorCEDBConnectionString
        {
            // Falls back to the default attribute's text when configuration supplies no value.
            get { return (string)this["SagConductorCEDBConnectionString"]; }
        }
    }
}
