/*
 * Checks SignableFormMetadata against files and bytes: a Serialize/Deserialize round trip with the
 * byte-order mark stripped and left in, the signature counts on full and bare XML, rejection of a
 * DTD and of a wrong root element, and SigningEntity equality, which looks only at SSN and birth
 * date.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using SignableFormsCommon.Models;
using Xunit;

namespace SignableFormsCommon.Models.Tests
{
    public class SignableFormMetadataTests
    {
        [Fact]
        public void SerializedMetadataReadsBackWithItsSignatureCounts()
        {
            var data = new SignableFormMetadata { Name = "8879.pdf", PageCount = 2, WantedBy = new DateTime(2019, 4, 15) };
            data.SigningEntities.Add(new SigningEntity { FirstName = "Ann", SSN = "123456789", DOB = new DateTime(1980, 1, 2) });
            // Three signatures, of which the first and third are committed; this gives a total of
            // 3 and 2 signed below.
            data.Signatures.Add(new SignatureInfo { Title = "Taxpayer", Page = 2, X = 10.5, SignatureCommitted = true });
            data.Signatures.Add(new SignatureInfo { Title = "Spouse", Page = 2 });
            data.Signatures.Add(new SignatureInfo { Title = "Preparer", IsPreparerSignature = true, Page = 2, SignatureCommitted = true });
            var path = Path.GetTempFileName();
            try
            {
                SignableFormMetadata.Serialize(path, data);
                Assert.Contains("Name=\"8879.pdf\"", File.ReadAllText(path));

                // Serialize writes a UTF-8 byte-order mark; its callers strip those three bytes before Deserialize.
                var bytes = File.ReadAllBytes(path);
                Assert.Equal(new byte[] { 0xEF, 0xBB, 0xBF }, bytes.Take(3));
                var back = SignableFormMetadata.Deserialize(bytes.Skip(3).ToArray());
                Assert.Equal("8879.pdf", back.Name);
                Assert.Equal(new DateTime(2019, 4, 15), back.WantedBy);
                Assert.Equal(10.5, back.Signatures[0].X);
                // This comparison uses SigningEntity equality, so only SSN and DOB have to survive
                // the round trip.
                Assert.Equal(data.SigningEntities[0], back.SigningEntities[0]);
                Assert.Equal(3, back.GetTotalSignatureFields());
                Assert.Equal(2, back.GetSignatureFieldsSigned());
            }
            finally
            {
                File.Delete(path);
            }
        }

        [Fact]
        public void FileWrittenBySerializeReadsBackWithItsAccentedText()
        {
            var data = new SignableFormMetadata { Name = "Zo\u00eb 8879.pdf", Comment = "Se\u00f1or M\u00fcller" };
            var path = Path.GetTempFileName();
            try
            {
                SignableFormMetadata.Serialize(path, data);
                // Here the bytes are passed exactly as read, byte-order mark included, and
                // accented text must still come back unchanged.
                var back = SignableFormMetadata.Deserialize(File.ReadAllBytes(path));
                Assert.Equal(data.Name, back.Name);
                Assert.Equal(data.Comment, back.Comment);
            }
            finally
            {
                File.Delete(path);
            }
        }

        [Fact]
        public void MinimalXmlGivesEmptyListsAndBadXmlThrows()
        {
            // A root element with no children still gives zero counts rather than throwing, so the
            // lists come back empty.
            var bare = SignableFormMetadata.Deserialize(Encoding.ASCII.GetBytes("<SignableFormMetadata Name=\"a\" />"));
            Assert.Equal(0, bare.GetTotalSignatureFields());
            Assert.Equal(0, bare.GetSignatureFieldsSigned());

            // A document declaring an entity is rejected with InvalidOperationException instead of
            // having the entity expanded into Name.
            Assert.Throws<InvalidOperationException>(() => SignableFormMetadata.Deserialize(
                Encoding.ASCII.GetBytes("<!DOCTYPE SignableFormMetadata [<!ENTITY x \"y\">]><SignableFormMetadata Name=\"&x;\" />")));
            Assert.Throws<InvalidOperationException>(() => SignableFormMetadata.Deserialize(Encoding.ASCII.GetBytes("<Other />")));
        }

        [Fact]
        public void SigningEntitiesMatchOnSsnAndBirthDateOnly()
        {
            var a = new SigningEntity { FirstName = "Ann", SSN = "1", DOB = new DateTime(1980, 1, 2) };
            // Different first names still compare equal when SSN and DOB match. A missing DOB
            // breaks equality, and a string is never equal.
            Assert.Equal(a, new SigningEntity { FirstName = "Bob", SSN = "1", DOB = new DateTime(1980, 1, 2) });
            Assert.NotEqual(a, new SigningEntity { SSN = "1" });
            Assert.False(a.Equals("1"));
        }
    }
}
