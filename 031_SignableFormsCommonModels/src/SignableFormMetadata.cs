/*
 * Holds a form's metadata, its signing entities and its signature fields, and converts the whole
 * object to and from XML with XmlSerializer. Deserialize parses UTF-8 bytes in memory with DTDs
 * prohibited and no resolver. Serialize writes indented XML straight to a named file. The two
 * counters read the Signatures list that the constructor creates.
 */
#region

using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

#endregion

namespace SignableFormsCommon.Models
{
    public class SignableFormMetadata
    {
        public SignableFormMetadata()
        {
            // Both lists start empty, so the counters below work on a new instance without
            // throwing.
            Signatures = new List<SignatureInfo>();
            SigningEntities = new List<SigningEntity>();
        }

        [XmlAttribute(AttributeName = "Name")]
        public string Name { get; set; }
        public string Comment { get; set; }
        public DateTime? WantedBy { get; set; }
        public int PageCount { get; set; }

        public List<SigningEntity> SigningEntities { get; set; }
        public List<SignatureInfo> Signatures { get; set; }

        public int GetTotalSignatureFields()
        {
            return Signatures.Count;
        }

        public int GetSignatureFieldsSigned()
        {
            // Counts only the fields whose SignatureCommitted flag is set. For example, 3 fields
            // with 1 committed gives 1 here and 3 from GetTotalSignatureFields.
            return Signatures.Count(s => s.SignatureCommitted);
        }

        public string S3FileName { get; set; }

        public string TempFileGUID { get; set; }

        public static SignableFormMetadata Deserialize(byte[] xmlBytes)
        {
            SignableFormMetadata ret = null;
            // The bytes are decoded as UTF-8 before parsing, honouring any byte-order mark.
            using (TextReader input = new StreamReader(new MemoryStream(xmlBytes), Encoding.UTF8, true))
            {
                var serializer = new XmlSerializer(typeof (SignableFormMetadata));
                using (var reader = new XmlTextReader(input))
                {
                    // Prohibiting DTDs and clearing the resolver stops the parser from expanding
                    // declared entities or fetching external resources named in the input.
                    reader.DtdProcessing = DtdProcessing.Prohibit;
                    reader.XmlResolver = null;
                    ret = serializer.Deserialize(reader) as SignableFormMetadata;
                }
            }

            return ret;
        }

        public static void Serialize(string fileName, SignableFormMetadata data)
        {
            var serializer = new XmlSerializer(typeof (SignableFormMetadata));
            using (
                var writer = XmlWriter.Create(fileName,
                    new XmlWriterSettings {Indent = true, NewLineHandling = NewLineHandling.Entitize}))
            {
                serializer.Serialize(writer, data);
            }
        }
    }
}
