/*
 * Records an instance ID by appending it to shutDownList.
 */
using FormPublishingWeb;
using System.Runtime.Serialization.Formatters.Binary;
using System.Windows;

namespace SFP
{
    internal partial class DLL
    {
        public void RegisterForShutdown(int instanceID)
        {
            // No duplicate check is made here before adding the ID.
            shutDownList.Add(instanceID);
        }
    }
}
