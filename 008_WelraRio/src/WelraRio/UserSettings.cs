/*
 * Copies the LCD, UseCom, ComPort and USB values between the application Settings and one per-user
 * registry key. SetUserSettings writes them, with ComPort stored as a string. GetUserSettings
 * reads them back with defaults, also fills Hosted from an environment variable, and saves.
 */
using Microsoft.Win32;
using WelraRio.Properties;
using System;

namespace WelraRio {
    public class UserSettings {
        public static void SetUserSettings() {
            string reg = @"HKEY_CURRENT_USER\SOFTWARE\BridaVia\DDM\eSig";
            Registry.SetValue(reg, "LCD", Properties.Settings.Default.LCD, RegistryValueKind.DWord);
            Registry.SetValue(reg, "UseCom", Settings.Default.UseCom, RegistryValueKind.DWord);
            Registry.SetValue(reg, "ComPort", Convert.ToString(Settings.Default.ComPort), RegistryValueKind.String);
            Registry.SetValue(reg, "USB", Settings.Default.USB, RegistryValueKind.DWord);
        }

        public static void GetUserSettings() {
            string reg = @"HKEY_CURRENT_USER\SOFTWARE\BridaVia\DDM\eSig";
            Settings.Default.LCD = Convert.ToInt64(Registry.GetValue(reg, "LCD", 0));
            string comPort = Convert.ToString(Registry.GetValue(reg, "ComPort", "999"));
            // If the key is missing, GetValue gives null and ComPort becomes 0. A non-numeric
            // value also gives 0, since a failed TryParse leaves result at 0.
            int.TryParse(comPort, out int result);
            Settings.Default.ComPort = result;
            Settings.Default.UseCom = Convert.ToInt64(Registry.GetValue(reg, "UseCom", 0));
            // The USB default depends on the UseCom just read: UseCom 1 makes USB default to 0.
            Settings.Default.USB = Convert.ToInt64(Registry.GetValue(reg, "USB", (Convert.ToBoolean(Settings.Default.UseCom) ? 0 : 1)));
            Settings.Default.Hosted = Environment.GetEnvironmentVariable("SolleVia") ?? string.Empty;
            Settings.Default.Save();
        }
    }
}
