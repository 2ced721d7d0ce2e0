using ApiServices;
using ApiServices.Models;
using System;
using System.IO;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace ApiServices.Tests
{
    /// <summary>
    /// Signs in to the running portal stand-in (stubs/SfpPortal, SFP_API_URL or
    /// http://127.0.0.1:61372/api/) with the seeded firm 12345 and preparer1.
    /// </summary>
    internal static class Portal
    {
        public static readonly string Url = Environment.GetEnvironmentVariable("SFP_API_URL") ?? "http://127.0.0.1:61372/api/";
        public const string Account = "12345";
        public const string Preparer = "TESTPREP";

        static Portal()
        {
            // Token files of the tests go to a folder of their own, not the user's settings.
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Path.GetTempPath(), "apiservices-tests-" + Guid.NewGuid().ToString("N")));
        }

        public static GlobalsLite SignIn()
        {
            ApiOperations.SetBaseApiCall(IntPtr.Zero, Url, Account, "", Preparer);
            var glb = ApiOperations.AuthenticateUser("preparer1", "Secret#1", out string code);
            Assert.True(glb != null, "sign-in failed with " + code + "; is the stand-in running?");
            return glb;
        }

        public static string Unique(string prefix) => prefix + Guid.NewGuid().ToString("N").Substring(0, 6);
    }
}
