using System;
using System.Collections.Generic;
using System.Linq;

namespace BackupRestore
{
    /// <summary>
    /// Lookups for the pricing file names in the PR folder: "&lt;FED|ORG|PRF|state&gt;.&lt;type&gt;[.nnn]".
    /// </summary>
    public static class Common
    {
        /// <summary>The return-type codes of the pricing files (1040, 1120, 1120S, 1065, 1041, 706, 990).</summary>
        public static readonly IEnumerable<string> PricingReturnTypes = new[] { "PER", "CRP", "SBS", "PTR", "FID", "EST", "TEX" };

        private static readonly HashSet<string> States = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        {
            "AL", "AK", "AZ", "AR", "CA", "CO", "CT", "DE", "DC", "FL", "GA", "HI", "ID", "IL", "IN", "IA", "KS", "KY", "LA", "ME",
            "MD", "MA", "MI", "MN", "MS", "MO", "MT", "NE", "NV", "NH", "NJ", "NM", "NY", "NC", "ND", "OH", "OK", "OR", "PA", "RI",
            "SC", "SD", "TN", "TX", "UT", "VT", "VA", "WA", "WV", "WI", "WY"
        };

        /// <summary>True when the code is a state's two-letter postal code.</summary>
        public static bool IsState(string code)
        {
            return code != null && States.Contains(code);
        }
    }
}
