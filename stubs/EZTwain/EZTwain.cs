// Stand-in for the EZTwain TWAIN library: no scanner device here. It lists the TWAIN data sources
// named in the EZTWAIN_SOURCES environment variable (separated by ';'), or one built-in source,
// so that the scanner-choice dialog has something to choose from. Only the calls the code makes.
using System;
using System.Collections.Generic;
using System.Text;

public static class EZTwain
{
    private static readonly Queue<string> sources = new Queue<string>();

    /// <summary>Registers the caller's vendor key (the stand-in needs none).</summary>
    public static void SetVendorKey(string vendorName, int key) { }

    /// <summary>Starts a walk over the installed sources; false when there are none.</summary>
    public static bool GetSourceList()
    {
        lock (sources)
        {
            sources.Clear();
            string names = Environment.GetEnvironmentVariable("EZTWAIN_SOURCES");
            if (names == null) names = "TWAIN Stand-in Scanner";
            foreach (string name in names.Split(';'))
                if (name.Trim().Length > 0) sources.Enqueue(name.Trim());
            return sources.Count > 0;
        }
    }

    /// <summary>Puts the next source's name into sb; false when the walk is over.</summary>
    public static bool GetNextSourceName(StringBuilder sb)
    {
        lock (sources)
        {
            if (sources.Count == 0) return false;
            sb.Length = 0;
            sb.Append(sources.Dequeue());
            return true;
        }
    }
}
