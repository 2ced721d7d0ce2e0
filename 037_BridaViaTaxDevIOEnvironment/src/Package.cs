/*
 * Maps each BelritecPackage value to a fixed record of its long, one-letter, short and source
 * names, and converts between packages and those names. GetPackageInfo is the lookup the To...Name
 * helpers and the list builders use, with unmapped values getting an out-of-context record. The
 * name lists are built on first use from the enum and cached in static fields, and each call
 * returns a fresh copy. ToBelritecPackage goes the other way, choosing which name to compare by
 * the input's length.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace BridaVia.TaxDev.IO.Environment
{
    public class BelritecPackageInfo
    {
        internal BelritecPackageInfo() { }

        public string LongName { get; set; } = "";
        public string CharacterName { get; set; } = "";
        public string ShortName { get; set; } = "";
        public string SourceName { get; set; } = "";

        public bool IsInContext { get; set; } = true;
    }

    public static class BelritecPackages
    {
        /// <summary>
        /// None and All carry empty names and IsInContext false, so ToList(All) leaves them out;
        /// the other eight entries keep the default IsInContext true.
        /// </summary>
        private static readonly Dictionary<BelritecPackage, BelritecPackageInfo> Map = new Dictionary<BelritecPackage, BelritecPackageInfo>()
        {
            {BelritecPackage.None, new BelritecPackageInfo() { IsInContext = false } },
            {BelritecPackage.Individual, new BelritecPackageInfo() { LongName = "Individual", CharacterName = "I", ShortName = "PER", SourceName = "PERB" } },
            {BelritecPackage.Fiduciary, new BelritecPackageInfo() { LongName = "Fiduciary", CharacterName = "F", ShortName = "FID", SourceName = "FIDB" } },
            {BelritecPackage.Corporation, new BelritecPackageInfo() { LongName = "Corporation", CharacterName = "C", ShortName = "CRP", SourceName = "CRPB" } },
            {BelritecPackage.SCorporation, new BelritecPackageInfo() { LongName = "S-Corporation", CharacterName = "S", ShortName = "SBS", SourceName = "SBSB" } },
            {BelritecPackage.Partnership, new BelritecPackageInfo() { LongName = "Partnership", CharacterName = "P", ShortName = "PTR", SourceName = "PTRB" } },
            {BelritecPackage.TaxExempt, new BelritecPackageInfo() { LongName = "TaxExempt", CharacterName = "T", ShortName = "TEX", SourceName = "TEXB" } },
            {BelritecPackage.Estate, new BelritecPackageInfo() { LongName = "Estate", CharacterName = "E", ShortName = "EST", SourceName = "ESTB" } },
            {BelritecPackage.Gift, new BelritecPackageInfo() { LongName = "Gift", CharacterName = "G", ShortName = "GFT", SourceName = "GFTB" } },
            {BelritecPackage.All, new BelritecPackageInfo() { IsInContext = false } },
        };

        /// <summary>
        /// Filled on the first call to the matching GetAll method and reused after that; never
        /// rebuilt, so later edits to Map entries don't reach them.
        /// </summary>
        private static List<string> shortNames = null;
        private static List<string> longNames = null;
        private static List<string> sourceNames = null;

        public static BelritecPackageInfo GetPackageInfo(this BelritecPackage package)
        {
            // A mapped value returns the shared Map instance, whose setters are public, so a
            // change made through it is seen by every later lookup; an unmapped value gets a new
            // empty record on each call.
            return Map.ContainsKey(package) ? Map[package] : new BelritecPackageInfo() { IsInContext = false };
        }

        public static string ToLongName(this BelritecPackage package)
        {
            return package.GetPackageInfo().LongName;
        }

        public static string ToCharacterName(this BelritecPackage package)
        {
            return package.GetPackageInfo().CharacterName;
        }

        public static string ToShortName(this BelritecPackage package)
        {
            return package.GetPackageInfo().ShortName;
        }

        public static string ToSourceName(this BelritecPackage package)
        {
            return package.GetPackageInfo().SourceName;
        }

        public static List<string> GetAllShortNames(bool leadingBlank = false, bool trailingBlank = false)
        {
            // A new list on each call, so callers can add to it without touching the cache; e.g.
            // GetAllShortNames(true) gives "" followed by the short names.
            var names = new List<string>();
            if (leadingBlank) names.Add("");
            if (shortNames == null) shortNames = GenerateList(p => p.GetPackageInfo().ShortName);
            shortNames.ForEach(names.Add);
            if (trailingBlank) names.Add("");
            return names;
        }

        public static List<string> GetAllLongNames(bool leadingBlank = false, bool trailingBlank = false)
        {
            var names = new List<string>();
            if (leadingBlank) names.Add("");
            if (longNames == null) longNames = GenerateList(p => p.GetPackageInfo().LongName);
            longNames.ForEach(names.Add);
            if (trailingBlank) names.Add("");
            return names;
        }
        public static List<string> GetAllSourceNames(bool leadingBlank = false, bool trailingBlank = false)
        {
            var names = new List<string>();
            if (leadingBlank) names.Add("");
            if (sourceNames == null) sourceNames = GenerateList(p => p.GetPackageInfo().SourceName);
            sourceNames.ForEach(names.Add);
            if (trailingBlank) names.Add("");
            return names;
        }

        private static List<string> GenerateList(Func<BelritecPackage, string> listAction)
        {
            var names = new List<string>();
            // Enum.GetValues yields values ordered by underlying number, so the lists follow enum
            // order rather than Map order; any value other than None or All with no Map entry
            // still adds an empty string.
            foreach (var package in Enum.GetValues(typeof(BelritecPackage)))
            {
                switch ((BelritecPackage)package)
                {
                    case BelritecPackage.None:
                    case BelritecPackage.All:
                        break;
                    default:
                        names.Add(listAction(((BelritecPackage)package)));
                        break;
                }
            }
            return names;
        }

        public static List<BelritecPackage> ToList(this BelritecPackage package)
        {
            var list = new List<BelritecPackage>();
            // Any value other than None or All, even an unmapped one, gives a one-item list.
            if (package == BelritecPackage.None) return list;
            if (package == BelritecPackage.All)
            {
                // Adds every Map key whose info is in context, which leaves out None and All
                // themselves.
                foreach (var item in Map)
                {
                    if ((item.Value).IsInContext) list.Add(item.Key);
                }
            }
            else list.Add(package);
            return list;
        }

        /// <summary>
        /// The input length picks which name to compare, after upper-casing. Longer than 4 compares
        /// against LongName, e.g. "ESTATE" gives Estate. Exactly 4 and ending in B compares against
        /// SourceName ("PERB"). Lengths 2 to 4 compare against ShortName ("PER") or LongName ("GIFT"). A single
        /// character compares against CharacterName ("I"). An empty string matches None, whose
        /// CharacterName is empty.
        /// </summary>
        public static BelritecPackage ToBelritecPackage(this string package)
        {
            if (package == null) return BelritecPackage.None;
            var passedIn = package.ToUpper();
            if (passedIn.Length > 4)
            {
                foreach (var item in Map)
                {
                    // None and All have an empty LongName, which can't equal input longer than 4;
                    // e.g. "S-CORPORATION" matches SCorporation.
                    if (item.Value.LongName.ToUpper().Equals(passedIn)) return item.Key;
                }
                return BelritecPackage.None;
            }
            // A four-letter input ending in B that is no SourceName returns None here without
            // being tried as a LongName.
            if (passedIn.Length == 4 && passedIn.EndsWith("B"))
            {
                foreach (var item in Map)
                {
                    if (item.Value.SourceName.Equals(passedIn)) return item.Key;
                }
                return BelritecPackage.None;
            }
            if (passedIn.Length > 1)
            {
                foreach (var item in Map)
                {
                    // Input of 2 to 4 characters, e.g. "FID" or "GIFT", reaches here;
                    // two-character input never matches, since every ShortName has 3 characters
                    // and every LongName at least 4.
                    if (item.Value.ShortName.Equals(passedIn) || item.Value.LongName.ToUpper().Equals(passedIn)) return item.Key;
                }
                return BelritecPackage.None;
            }
            foreach (var item in Map)
            {
                // CharacterName holds one upper-case letter, so e.g. "c" becomes "C" and gives
                // Corporation.
                if (item.Value.CharacterName.Equals(passedIn)) return item.Key;
            }
            return BelritecPackage.None;
        }
    }
}
