using System;
using System.Collections.Generic;
using System.IO;

namespace ObroLin
{
    /// <summary>
    /// Reads and writes one value of a Windows INI file ("[Section]" lines, then "Key=Value"
    /// lines). Section and key names match without regard to case.
    /// </summary>
    public static class IniFile
    {
        /// <summary>
        /// The value of key in section, or "" when the file, the section or the key is missing.
        /// </summary>
        public static string Read(string key, string path, string section)
        {
            if (!File.Exists(path)) return string.Empty;
            string current = null;
            foreach (var raw in File.ReadAllLines(path))
            {
                var line = raw.Trim();
                if (line.StartsWith("[") && line.EndsWith("]"))
                    current = line.Substring(1, line.Length - 2).Trim();
                else if (SameName(current, section) && SameName(KeyOf(line), key))
                    return line.Substring(line.IndexOf('=') + 1).Trim();
            }
            return string.Empty;
        }

        /// <summary>
        /// Sets key in section to value, adding the section, the key or the file when missing.
        /// </summary>
        public static void Write(string key, string value, string path, string section)
        {
            var lines = new List<string>(File.Exists(path) ? File.ReadAllLines(path) : new string[0]);
            string current = null;
            int sectionEnd = -1;
            for (int i = 0; i < lines.Count; i++)
            {
                var line = lines[i].Trim();
                if (line.StartsWith("[") && line.EndsWith("]"))
                {
                    current = line.Substring(1, line.Length - 2).Trim();
                    if (SameName(current, section)) sectionEnd = i + 1;
                }
                else if (SameName(current, section))
                {
                    if (SameName(KeyOf(line), key))
                    {
                        lines[i] = key + "=" + value;
                        File.WriteAllLines(path, lines);
                        return;
                    }
                    if (line.Length > 0) sectionEnd = i + 1;
                }
            }
            if (sectionEnd < 0)
            {
                lines.Add("[" + section + "]");
                sectionEnd = lines.Count;
            }
            lines.Insert(sectionEnd, key + "=" + value);
            File.WriteAllLines(path, lines);
        }

        private static string KeyOf(string line)
        {
            int eq = line.IndexOf('=');
            return eq > 0 && !line.StartsWith(";") ? line.Substring(0, eq).Trim() : null;
        }

        private static bool SameName(string a, string b)
        {
            return a != null && string.Equals(a, b, StringComparison.OrdinalIgnoreCase);
        }
    }
}
