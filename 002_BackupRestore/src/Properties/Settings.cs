namespace BackupRestore.Properties
{
    internal sealed partial class Settings
    {
        // Mono's settings provider reads the configuration file beside the entry assembly, and the
        // child AppDomains in which the watcher (004) runs this code have no entry assembly: there
        // the values come from the domain's own configuration file, as they do on Windows.
        public Settings()
        {
            SettingsLoaded += (sender, e) =>
            {
                var section = global::System.Configuration.ConfigurationManager.GetSection("applicationSettings/" + typeof(Settings).FullName) as global::System.Configuration.ClientSettingsSection;
                if (global::System.Reflection.Assembly.GetEntryAssembly() != null || section == null) return;
                foreach (global::System.Configuration.SettingElement setting in section.Settings)
                    this[setting.Name] = global::System.ComponentModel.TypeDescriptor.GetConverter(Properties[setting.Name].PropertyType).ConvertFromInvariantString(setting.Value.ValueXml.InnerText);
            };
        }
    }
}
