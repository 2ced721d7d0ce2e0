using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using BridaVia.TaxDev.Tools.Networking;
using Xunit;

// The tests share the machine's table of mapped drives, so they run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace BridaVia.TaxDev.Tools.Networking.Tests
{
    /// <summary>
    /// The sandbox is a temp folder of this machine that serves as product folder and share.
    /// </summary>
    public class BelritecSandboxTests : IDisposable
    {
        readonly string sandbox = Path.Combine(Path.GetTempPath(), "networking-sandbox-" + Guid.NewGuid().ToString("N"));
        readonly List<string> mapped = new List<string>();

        /// <summary>
        /// A program sets the sandbox settings in its .config; Mono's test host reads no settings
        /// from a test assembly's config, so they are set in memory here.
        /// </summary>
        static void SetSetting(string name, string value)
        {
            var settings = typeof(BelritecSandbox).Assembly.GetType("BridaVia.TaxDev.Tools.Networking.Properties.Settings");
            ((System.Configuration.SettingsBase)settings.GetProperty("Default").GetValue(null))[name] = value;
        }

        public BelritecSandboxTests()
        {
            SetSetting("SandboxShare", Path.Combine(sandbox, "Belritec{0}Dev"));
            SetSetting("SandboxRoot", Path.Combine(sandbox, "Belritec{0}Dev"));
            SetSetting("SandboxExclusionFile", Path.Combine(sandbox, "{0}sandboxexclusion.txt"));
            foreach (var product in new[] { "FED", "AL", "Custom1" })
                Directory.CreateDirectory(Path.Combine(sandbox, "Belritec24Dev", product));
        }

        public void Dispose()
        {
            var sandbox24 = new BelritecSandbox("24");
            foreach (var drive in mapped)
                try { sandbox24.RemovedMappedDrive(drive); } catch (Exception) { }
            Directory.Delete(sandbox, true);
        }

        [Fact]
        public void ListsTheProductsAndTheCustomOnes()
        {
            var all = new BelritecSandbox("2024").GetAllProducts();
            Assert.Equal(new[] { "AL", "Custom1", "FED" }, all.OrderBy(p => p, StringComparer.Ordinal));

            File.WriteAllLines(Path.Combine(sandbox, "24sandboxexclusion.txt"), new[] { "FED", "AL" });
            Assert.Equal(new[] { "Custom1" }, new BelritecSandbox("24").GetCustomProducts());
            Assert.Empty(new BelritecSandbox("23").GetAllProducts());
        }

        [Fact]
        public void MapsAProductToAFreeLetterFindsItAndUnmapsIt()
        {
            var sandbox24 = new BelritecSandbox("24");
            string drive = sandbox24.MapProduct("FED");
            mapped.Add(drive);
            Assert.Matches("^[A-Z]:$", drive);
            // Once mapped, the product is cached as a drive root.
            Assert.Equal(drive + "\\", sandbox24.MapProduct("FED"));
            string other = sandbox24.MapProduct("AL");
            mapped.Add(other);
            Assert.NotEqual(drive, other);

            Assert.Equal(drive + "\\", sandbox24.GetMappedDrive("FED"));
            Assert.Equal("FED", sandbox24.GetMappedProduct(drive + "\\"));

            // A new sandbox finds the mappings that already exist.
            var reopened = new BelritecSandbox("2024");
            Assert.Equal("FED", reopened.GetMappedProduct(drive + "\\"));
            Assert.Equal(new[] { drive + "\\", other + "\\" }.OrderBy(d => d), reopened.GetMappedDrives().OrderBy(d => d));

            sandbox24.RemovedMappedDrive(drive + "\\");
            Assert.Equal("", sandbox24.GetMappedDrive("FED"));
            Assert.Equal("", new BelritecSandbox("24").GetMappedProduct(drive + "\\"));
        }

        [Fact]
        public void AProductIsNotFoundThroughTheMappingOfALongerName()
        {
            var sandbox24 = new BelritecSandbox("24");
            mapped.Add(sandbox24.MapProduct("Custom1"));
            Assert.Equal("", sandbox24.GetMappedDrive("Custom"));
        }

        [Fact]
        public void GivesUpWhenEveryDriveLetterIsInUse()
        {
            var sandbox24 = new BelritecSandbox("24");
            var ex = Assert.Throws<Exception>(() =>
            {
                for (int i = 0; i < 30; i++)
                    mapped.Add(sandbox24.MapFolder(Path.Combine(sandbox, "Belritec24Dev", "AL")));
            });
            Assert.StartsWith("All Drive Letters are in use.", ex.Message);
        }

        [Fact]
        public void RejectsATaxYearThatIsNotYYOrYYYY()
        {
            Assert.Throws<Exception>(() => new BelritecSandbox("202"));
        }

        [Fact]
        public void PathResolverTellsNetworkFromLocalPaths()
        {
            Assert.True(PathResolver.IsNetworkDrive(@"\\devshare\sandbox\Belritec24Dev"));
            Assert.False(PathResolver.IsNetworkDrive(sandbox));
            Assert.Throws<ArgumentException>(() => PathResolver.IsNetworkDrive("relative" + Path.DirectorySeparatorChar + "path"));
            Assert.Throws<ArgumentNullException>(() => PathResolver.IsNetworkDrive(""));
            Assert.Throws<ArgumentException>(() => PathResolver.GetDriveLetter(@"\\devshare\sandbox"));
        }
    }
}
