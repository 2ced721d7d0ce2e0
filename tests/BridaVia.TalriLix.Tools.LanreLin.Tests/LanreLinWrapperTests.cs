/*
 * Exercises the Twofish wrapper through buffer-to-buffer round trips, in-place encryption and
 * decryption of print and DPF files with the built-in key, and explicit keys that the wrapper
 * rejects. Each test writes the same 42-byte ASCII plaintext into a fresh temporary directory,
 * which Dispose deletes.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using Xunit;

namespace BridaVia.TalriLix.Tools.LanreLin.Tests
{
    public class LanreLinWrapperTests : IDisposable
    {
        private static readonly byte[] Plain = Encoding.ASCII.GetBytes("PRINT FILE 0001 HEADER\r\nFORM 1040 LINE 7\r\n");
        private readonly string dir = Path.Combine(Path.GetTempPath(), "lanrelin-" + Guid.NewGuid().ToString("N"));
        private readonly LanreLinWrapper wrapper = new LanreLinWrapper();

        public LanreLinWrapperTests() => Directory.CreateDirectory(dir);

        public void Dispose() => Directory.Delete(dir, true);

        private string WritePlainFile()
        {
            string path = Path.Combine(dir, "00ECB570.PI6");
            File.WriteAllBytes(path, Plain);
            return path;
        }

        [Fact]
        public void BufferRoundTripsThroughWholeBlocks()
        {
            // Worked: 42 plain bytes come back as whole 16-byte blocks, at least 48 bytes, so the
            // output is longer than the input.
            byte[] encrypted = wrapper.EncryptBufferToBuffer(Plain);

            Assert.Equal(0, encrypted.Length % 16);
            Assert.True(encrypted.Length > Plain.Length);
            Assert.NotEqual(Plain, encrypted.Take(Plain.Length).ToArray());
            Assert.Equal(Plain, wrapper.DecryptBufferToBuffer(encrypted));
        }

        [Fact]
        public void PrintAndDpfFilesRoundTripInPlaceAndToBuffers()
        {
            string path = WritePlainFile();
            // EncryptToBuffer leaves the file plain, and its result matches the in-place output,
            // so the same input and key give the same bytes.
            byte[] expected = wrapper.EncryptToBuffer(path);

            wrapper.EncryptPrintFile(path);
            Assert.Equal(expected, File.ReadAllBytes(path));
            Assert.Equal(Plain, wrapper.DecryptToBuffer(path));
            Assert.Equal(Encoding.ASCII.GetString(Plain), wrapper.DecryptToString(path));

            // Print and DPF files share the built-in key.
            wrapper.DecryptDpfFile(path);
            Assert.Equal(Plain, File.ReadAllBytes(path));
            wrapper.EncryptDpfFile(path);
            wrapper.DecryptPrintFile(path);
            Assert.Equal(Plain, File.ReadAllBytes(path));
            // No .temp file may be left next to the file after the in-place calls.
            Assert.False(File.Exists(path + ".temp"));
        }

        [Fact]
        public void BadKeysFailAndLeaveTheFile()
        {
            string path = WritePlainFile();
            wrapper.EncryptFile("0123456789abcdef", path);
            byte[] encrypted = File.ReadAllBytes(path);

            // Twofish keys are at most 256 bits: the native library writes nothing for a longer key.
            Assert.Throws<LanreLinWrapper.ZaldetecTwoFishWrapperException>(
                () => wrapper.DecryptFile(new string('k', 33), path));
            // A key character above U+00FF is rejected with a message naming a unicode character.
            var ex = Assert.Throws<LanreLinWrapper.ZaldetecTwoFishWrapperException>(
                () => wrapper.DecryptFile("0123456789abcde\u0100", path));
            Assert.Contains("unicode character", ex.Message);
            // Both failed calls leave the encrypted bytes untouched, so the right key still
            // restores the plaintext.
            Assert.Equal(encrypted, File.ReadAllBytes(path));

            wrapper.DecryptFile("0123456789abcdef", path);
            Assert.Equal(Plain, File.ReadAllBytes(path));
        }
    }
}
