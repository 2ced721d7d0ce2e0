using System;
using System.IO;
using ObroLin;
using Xunit;

namespace ObroLin.Tests
{
    /// <summary>
    /// The tests in this collection run against the s3rver stand-in (stubs/s3rver), which must be
    /// started first; AWS_ENDPOINT_URL_S3 points the SDK at it (127.0.0.1:4569 when unset).
    /// Each test works under its own key prefix, so earlier runs leave nothing in its way.
    /// </summary>
    [CollectionDefinition("s3rver")]
    public class S3ServerCollection { }

    public abstract class S3TestBase : IDisposable
    {
        protected const string Credentials = "S3RVER||||S3RVER||||session-token";
        protected readonly S3Utilities S3;
        protected readonly string Prefix;
        protected readonly string LocalDir;

        protected S3TestBase()
        {
            if (string.IsNullOrEmpty(Environment.GetEnvironmentVariable("AWS_ENDPOINT_URL_S3")))
                Environment.SetEnvironmentVariable("AWS_ENDPOINT_URL_S3", "http://127.0.0.1:4569");
            // The development bucket of the library settings; the start script creates it.
            S3 = new S3Utilities(Credentials, "securefilepro-dev");
            Prefix = "firms/t" + Guid.NewGuid().ToString("N").Substring(0, 10) + "/";
            LocalDir = Path.Combine(Path.GetTempPath(), "obrolin-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(LocalDir);
        }

        protected string MakeFile(string name, int size)
        {
            var bytes = new byte[size];
            new Random(size).NextBytes(bytes);
            var path = Path.Combine(LocalDir, name);
            File.WriteAllBytes(path, bytes);
            return path;
        }

        public void Dispose()
        {
            Directory.Delete(LocalDir, true);
        }
    }
}
