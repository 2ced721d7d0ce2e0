/*
 * Copies the four device options between the application settings and a per-user registry key.
 * SetUserSettings writes them out, and GetUserSettings reads them back with defaults, records a
 * hosting environment variable and saves.
 */
using System;
using Microsoft.Win32;
using SignatureStamp.Properties;

namespace SignatureStamp
{
    public static class UserSettings
    {
        public static void SetUserSettings()
        {
            Registry.SetValue(@"HKEY_CURRENT_USER\SOFTWARE\BridaVia\DDM\eSig", "LCD", Settings.Default.LCD, RegistryValueKind.DWord);
            Registry.SetValue(@"HKEY_CURRENT_USER\SOFTWARE\BridaVia\DDM\eSig", "UseCom", Settings.Default.UseCom, RegistryValueKind.DWord);
            Registry.SetValue(@"HKEY_CURRENT_USER\SOFTWARE\BridaVia\DDM\eSig", "ComPort", Convert.ToString(Settings.Default.ComPort), RegistryValueKind.String);
            Registry.SetValue(@"HKEY_CURRENT_USER\SOFTWARE\BridaVia\DDM\eSig", "USB", Settings.Default.USB, RegistryValueKind.DWord);
        }
        public static void GetUserSettings()
        {
            Settings.Default.LCD = Convert.ToInt64(Registry.GetValue(@"HKEY_CURRENT_USER\SOFTWARE\BridaVia\DDM\eSig", "LCD", 0));
            // Registry.GetValue yields null when the key is absent, so the port becomes an empty
            // string, TryParse fails and ComPort is 0; if only the value is missing, the default
            // parses to 999.
            var port = Convert.ToString(Registry.GetValue(@"HKEY_CURRENT_USER\SOFTWARE\BridaVia\DDM\eSig", "ComPort", "999"));
            int.TryParse(port, out var comPort);
            Settings.Default.ComPort = comPort;
            Settings.Default.UseCom = Convert.ToInt64(Registry.GetValue(@"HKEY_CURRENT_USER\SOFTWARE\BridaVia\DDM\eSig", "UseCom", 0));
            // This must run after UseCom is loaded, because a missing USB value defaults to the
            // opposite of UseCom: for example, UseCom 1 gives USB 0.
            Settings.Default.USB = Convert.ToInt64(Registry.GetValue(@"HKEY_CURRENT_USER\SOFTWARE\BridaVia\DDM\eSig", "USB", Convert.ToBoolean(Settings.Default.UseCom) ? 0 : 1));
            Settings.Default.Hosted = Environment.GetEnvironmentVariable("BelritecHosted") ?? string.Empty;
            Settings.Default.Save();
        }
    }
}
