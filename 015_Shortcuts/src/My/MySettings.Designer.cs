namespace Shortcuts.My
{
    /// <summary>
    /// The part's settings class behind My.Settings (MySettingsProperty); the part defines no settings.
    /// </summary>
    internal sealed partial class MySettings : global::System.Configuration.ApplicationSettingsBase
    {
        private static MySettings defaultInstance = (MySettings)Synchronized(new MySettings());

        public static MySettings Default
        {
            get { return defaultInstance; }
        }
    }
}
