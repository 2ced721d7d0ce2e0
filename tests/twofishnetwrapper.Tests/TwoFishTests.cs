/*
 * Round-trips data through the TwoFish wrapper in three ways: an in-memory buffer, a ten-byte file
 * encrypted and decrypted in place with the built-in print and DPF key, and a file under a key the
 * caller supplies. Each test writes into its own temporary folder, which Dispose removes. Rejected
 * keys must raise the wrapper's exception and leave the file unchanged.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using Xunit;

namespace twofishnetwrapper.Tests
{
    public class TwoFishTests : IDisposable
    {
        private static readonly byte[] Plain = Encoding.ASCII.GetBytes("0123456789");
        private readonly string dir = Path.Combine(Path.GetTempPath(), "twofish-" + Guid.NewGuid().ToString("N"));
        private readonly TwoFish twoFish = new TwoFish();

        public TwoFishTests() => Directory.CreateDirectory(dir);

        public void Dispose() => Directory.Delete(dir, true);

        private string WritePlainFile()
        {
            string path = Path.Combine(dir, "00ECB570.PI6");
            File.WriteAllBytes(path, Plain);
            return path;
        }

        [Fact]
        public void BufferRoundTripsThroughOnePaddedBlock()
        {
            // The ten plain bytes are padded to one 16-byte block.
            byte[] encrypted = twoFish.EncryptBufferToBuffer(Plain);

            Assert.Equal(16, encrypted.Length);
            Assert.NotEqual(Plain, encrypted.Take(Plain.Length).ToArray());
            Assert.Equal(Plain, twoFish.DecryptBufferToBuffer(encrypted));
        }

        [Fact]
        public void PrintAndDpfFilesRoundTripInPlaceAndToBuffers()
        {
            string path = WritePlainFile();
            // Taken before the in-place encryption, so the file's result can be checked against
            // the buffer result.
            byte[] expected = twoFish.EncryptToBuffer(path);

            twoFish.EncryptPrintFile(path);
            Assert.Equal(expected, File.ReadAllBytes(path));
            Assert.Equal(Plain, twoFish.DecryptToBuffer(path));
            Assert.Equal("0123456789", twoFish.DecryptToString(path));

            // Print and DPF files share the built-in key.
            twoFish.DecryptDPFFile(path);
            Assert.Equal(Plain, File.ReadAllBytes(path));
            twoFish.EncryptDPFFile(path);
            twoFish.DecryptPrintFile(path);
            Assert.Equal(Plain, File.ReadAllBytes(path));
            // In-place runs leave no .temp file behind.
            Assert.False(File.Exists(path + ".temp"));
        }

        [Fact]
        public void BadKeysFailAndLeaveTheFile()
        {
            string path = WritePlainFile();
            // The key is 32 characters long, so adding one more goes over the 256-bit limit quoted
            // below.
            string key = "0123456789abcdef0123456789abcdef";
            twoFish.EncryptFile(key, path);
            byte[] encrypted = File.ReadAllBytes(path);

            // "key sizes up to 256 bits": the native library writes nothing for a longer key.
            Assert.Throws<TwoFish.ZaldetecTwoFishWrapperException>(() => twoFish.DecryptFile(key + "!", path));
            // A character above U+00FF is refused with its own message.
            var ex = Assert.Throws<TwoFish.ZaldetecTwoFishWrapperException>(() => twoFish.DecryptFile("key\u0100", path));
            Assert.Contains("unicode character present", ex.Message);
            // Neither failed attempt changed the file.
            Assert.Equal(encrypted, File.ReadAllBytes(path));

            twoFish.DecryptFile(key, path);
            Assert.Equal(Plain, File.ReadAllBytes(path));
        }
    }
}
