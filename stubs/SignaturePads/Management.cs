// Stand-in for the WMI pad probe (System.Management; Mono's assembly throws NotImplementedException).
// It answers "SELECT * FROM Win32_PnPEntity WHERE <property> Like '<pattern>'" from the pad that
// PadStandIn says is plugged in; any other class gives no objects.
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using SignaturePads;

namespace System.Management
{
  public class ManagementObjectSearcher : IDisposable
  {
    private readonly string query;

    public ManagementObjectSearcher(string queryString)
    {
      query = queryString;
    }

    public ManagementObjectCollection Get()
    {
      Match m = Regex.Match(query, @"FROM\s+(\w+)(?:\s+WHERE\s+(\w+)\s+Like\s+'([^']*)')?", RegexOptions.IgnoreCase);
      if (!m.Success || !m.Groups[1].Value.Equals("Win32_PnPEntity", StringComparison.OrdinalIgnoreCase))
        return new ManagementObjectCollection(new List<ManagementObject>());
      IEnumerable<ManagementObject> entities = PnPEntities();
      if (m.Groups[2].Success)
      {
        // Only % becomes a wildcard; real WQL LIKE also treats _ and [ ] as patterns.
        var like = new Regex("^" + string.Join(".*", m.Groups[3].Value.Split('%').Select(Regex.Escape)) + "$", RegexOptions.IgnoreCase);
        entities = entities.Where(e => like.IsMatch(Convert.ToString(e[m.Groups[2].Value])));
      }
      return new ManagementObjectCollection(entities.ToList());
    }

    private static IEnumerable<ManagementObject> PnPEntities()
    {
      if (PadStandIn.TopazUsb)
        yield return new ManagementObject("Topaz Systems USB signature pad", @"HID\VID_06A8&PID_0043\1");
      if (PadStandIn.TopazComPort > 0)
        yield return new ManagementObject($"USB Serial Port (COM{PadStandIn.TopazComPort})", @"FTDIBUS\VID_0403+PID_6001+TOPAZ\0000");
      if (PadStandIn.Scriptel)
        yield return new ManagementObject("Scriptel ScripTouch signature pad", @"HID\VID_18FB&PID_01C0\1");
    }

    public void Dispose()
    {
    }
  }

  public class ManagementObjectCollection : IEnumerable<ManagementObject>, IDisposable
  {
    private readonly List<ManagementObject> objects;

    internal ManagementObjectCollection(List<ManagementObject> objects)
    {
      this.objects = objects;
    }

    public int Count => objects.Count;

    public IEnumerator<ManagementObject> GetEnumerator() => objects.GetEnumerator();

    IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();

    public void Dispose()
    {
    }
  }

  public class ManagementObject
  {
    internal ManagementObject(string name, string deviceId)
    {
      // Real Win32_PnPEntity objects carry many more properties, such as Manufacturer; only these
      // three exist here.
      Properties = new PropertyDataCollection
      {
        ["Name"] = name,
        ["DeviceID"] = deviceId,
        ["PNPDeviceID"] = deviceId
      };
    }

    public PropertyDataCollection Properties { get; }

    public object this[string propertyName] => Properties[propertyName];
  }

  /// <summary>
  /// Properties[name] gives the value here; the real collection gives a PropertyData holding it in
  /// Value.
  /// </summary>
  public class PropertyDataCollection : Dictionary<string, object>
  {
    public PropertyDataCollection() : base(StringComparer.OrdinalIgnoreCase)
    {
    }
  }
}
