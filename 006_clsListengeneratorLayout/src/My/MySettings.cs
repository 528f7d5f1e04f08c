namespace clsListengeneratorLayout.My
{
    /// Einstellungen der Bibliothek (My.Settings); die Bibliothek hat keine eigenen Werte.
    internal sealed class MySettings : System.Configuration.ApplicationSettingsBase
    {
        private static MySettings defaultInstance = (MySettings)Synchronized(new MySettings());

        public static MySettings Default
        {
            get
            {
                return defaultInstance;
            }
        }
    }
}
