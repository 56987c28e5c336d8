/*
 * Provides updateDB2's single shared, synchronized, thread-safe application settings instance.
 */
namespace updateDB2.My
{
    internal sealed class MySettings : global::System.Configuration.ApplicationSettingsBase
    {
        public static MySettings Default { get; } = (MySettings)Synchronized(new MySettings());
    }
}
