using System.Collections.Generic;

namespace SFP
{
    internal partial class DLL
    {
        /// <summary>The instance IDs that RegisterForShutdown collects, shut down together on close.</summary>
        private readonly List<int> shutDownList = new List<int>();
    }
}
