using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;
using BridaVia.TaxDev.IO.Environment;

namespace BridaVia.TaxDev.Files.Print
{
    /// <summary>
    /// Represents a print file header.
    /// Contains information about the actual print file within the print file.
    /// This header specifies that this print file comes from an organizer or pro forma.
    /// </summary>
    public class HeaderOrgPro : Header
    {
        /// <summary>
        /// Gets or sets the program that produced this print file.
        /// None (0)
        /// Organizer (1)
        /// Proforma (2)
        /// </summary>
        public PeriphealProgram Program { get; set; }

        /// <summary>
        /// Gets or sets the program type used when running organizer.
        /// None (0)
        /// Summary (1)
        /// Comprehensive (2)
        /// NewClient (3)
        /// </summary>
        public ProgramType ProgramType { get; set; }

        private string email = "";
        /// <summary>
        /// Gets or sets the email address of the client.
        /// </summary>
        public string Email
        {
            get { return email; }
            set { email = value ?? ""; }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="HeaderOrgPro"/> class.
        /// </summary>
        public HeaderOrgPro()
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="HeaderOrgPro"/> class with the specified header bytes.
        /// </summary>
        /// <param name="headerBytes">The header bytes that will be parsed and loaded into this header instance.</param>
        /// <exception cref="System.Exception">Thrown when there is an error processing the header bytes.</exception>
        public HeaderOrgPro(byte[] headerBytes)
        {
            this.headerBytes = headerBytes ?? new byte[PrintFileUtils.HeaderLength];
            ParseHeader();
        }

        /// <summary>
        /// The organizer and pro forma layout differs from Header and shares only the name at the
        /// start; the base parser does not run, because this constructor does not chain to it.
        /// </summary>
        private void ParseHeader()
        {
            var ascii = new ASCIIEncoding();
            var br = new BinaryReader(new MemoryStream(HeaderBytes), Encoding.ASCII);

            NameOnReturn = ascii.GetString(br.ReadBytes(22)).Trim();
            // These ten bytes are skipped to reach the two-character program code.
            br.ReadBytes(10);
            switch (ascii.GetString(br.ReadBytes(2)).ToLower())
            {
                case "or":
                    Program = PeriphealProgram.Organizer;
                    break;
                case "pr":
                    Program = PeriphealProgram.Proforma;
                    break;
                default:
                    Program = PeriphealProgram.None;
                    break;
            }

            // Organizer output is always treated as the individual package, and its next byte
            // gives the program type. Otherwise that byte gives the package.
            if (Program == PeriphealProgram.Organizer)
            {
                Package = BelritecPackage.Individual;
                switch (ascii.GetString(br.ReadBytes(1)).ToLower())
                {
                    case "s":
                        ProgramType = ProgramType.Summary;
                        break;
                    case "c":
                        ProgramType = ProgramType.Comprehensive;
                        break;
                    case "n":
                        ProgramType = ProgramType.NewClient;
                        break;
                    default:
                        ProgramType = ProgramType.None;
                        break;
                }
            }
            else
            {
                switch (ascii.GetString(br.ReadBytes(1)).ToLower())
                {
                    case "i":
                        Package = BelritecPackage.Individual;
                        break;
                    case "c":
                        Package = BelritecPackage.Corporation;
                        break;
                    case "s":
                        Package = BelritecPackage.SCorporation;
                        break;
                    case "p":
                        Package = BelritecPackage.Partnership;
                       break;
                    case "t":
                        Package = BelritecPackage.TaxExempt;
                        break;
                    case "f":
                        Package = BelritecPackage.Fiduciary;
                        break;
                    default:
                        Package = BelritecPackage.None;
                        break;
                }
            }

            // The 65-byte tail holds loose XML fragments, which are wrapped in one root element so
            // they load as a single document.
            var xml = ascii.GetString(br.ReadBytes(65)).Replace('\0', ' ').Trim();
            var xDoc = new XmlDocument();
            // With no resolver, the fragment cannot pull in external entities or DTDs.
            xDoc.XmlResolver = null;
            xDoc.LoadXml("<rootelement>" + xml + "</rootelement>");
            // When no email element exists, the null from the indexer becomes an empty string
            // through the Email setter.
            Email = xDoc.GetElementsByTagName("email")[0]?.InnerText;
        }
    }
}
