using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using BridaVia.TaxDev.IO.Environment;

namespace BridaVia.TaxDev.Files.Print
{
    /// <summary>
    /// Represents a print file header.
    /// Contains information about the actual print file within the print file.
    /// </summary>
    public class Header
    {
        /// <summary>
        /// Protected so that HeaderOrgPro can assign the raw bytes before running its own parser.
        /// </summary>
        protected byte[] headerBytes;

        private string nameOnReturn = "";
        /// <summary>
        /// Gets or sets the name that will appear in the MeF transmission.
        /// (First name, Middle name, Last name)
        /// Maximum 22 characters.
        /// </summary>
        public string NameOnReturn
        {
            get { return nameOnReturn; }
            set { nameOnReturn = value ?? ""; }
        }

        private string residentState = "";
        
        /// <summary>
        /// Gets or sets the resident state of the client.
        /// Maximum 2 characters.
        /// </summary>
        public string ResidentState
        {
            get { return residentState; }
            set { residentState = value ?? ""; }
        }

        /// <summary>
        /// Gets or sets the federal refund.
        /// </summary>
        public long FederalRefund { get; set; }

        /// <summary>
        /// Gets or sets the state refund.
        /// </summary>
        public long StateRefund { get; set; }

        /// <summary>
        /// Gets or sets the package used to produce this print file.
        /// </summary>
        public BelritecPackage Package { get; set; }

        /// <summary>
        /// Gets or sets the year of the return.
        /// </summary>
        public int Year { get; set; }

        private string dcn = "";
        /// <summary>
        /// Gets or sets the Document Control Number of this return.
        /// Maximum 14 characters.
        /// </summary>
        public string Dcn
        {
            get { return dcn; }
            set { dcn = value ?? ""; }
        }

        /// <summary>
        /// Gets or sets the form number to open when opening the print file.
        /// </summary>
        public byte MessagePage { get; set; }

        /// <summary>
        /// Gets or sets the status of this return.
        /// </summary>
        public char ReturnStatus { get; set; } = ' ';

        /// <summary>
        /// Gets or sets the status of if this return is ready for filing.
        /// </summary>
        public char EfReady { get; set; }

        /// <summary>
        /// Gets or sets the direct state refund.
        /// </summary>
        public long DirectStateRefund { get; set; }

        /// <summary>
        /// Gets or sets the flags that specify the type of extensions transmitted with the return.
        /// See PrintFile Util class for specific flag constants.
        /// </summary>
        public byte EtdType { get; set; }
        
        /// <summary>
        /// Gets or sets an indicator that specifies if the SSN transmitted with the return matches the
        /// SSN in the database.
        /// </summary>
        public byte SsnMismatch { get; set; }

        private string password = "";
        /// <summary>
        /// Gets or sets the password used for transmissions of this return using a secure transportation.
        /// </summary>
        public string Password
        {
            get { return password; }
            set { password = value ?? ""; }
        }
        
        private string preparerNumber = "";
        /// <summary>
        /// Gets or sets the PTIN of the preparer.
        /// </summary>
        public string PreparerNumber
        {
            get { return preparerNumber; }
            set { preparerNumber = value ?? ""; }
        }

        /// <summary>
        /// Gets or sets the refund method of this return.
        /// 
        /// Value:  0 - None
        /// Value:  1 - Direct Deposit
        /// Value:  2 - Direct Debit
        /// Value:  4 - Advanced
        /// Value:  8 - Refund with D2C
        /// Value: 16 - Reserved
        /// Value: 32 - Refund with check
        /// Value: 64 - Refund with direct deposit
        /// Value: 128 - Refund with card
        /// Value: 35 - Advance with refund check
        /// Value: 38 - Advance with refund direct deposit
        /// Value: 67 - Advance with refund card
        /// Value: 11 - Advance with refund D2C
        /// </summary>
        public byte RefundMethod { get; set; }
        
        /// <summary>
        /// Gets or sets the author (e-filer) of this return.
        /// 
        /// Value: 0 - Line 8878
        /// Value: 1 - Line 8879
        /// </summary>
        public byte EfChoice { get; set; }

        /// <summary>
        /// Gets or sets the PIN type of the client.
        /// 1 - 8878 style
        /// 2 - 8879 style
        /// </summary>
        public byte PinType { get; set; }

        /// <summary>
        /// Gets or sets the software version that builds this file.
        /// If the software is newer than this version then a warning will be displayed.
        /// 
        /// Value: 0 - Special version
        /// Value: 1 - Version one
        /// Value: 2 - Version two
        /// </summary>
        public byte SoftwareVersion { get; set; }

        /// <summary>
        /// Gets or sets the number of states the client filed returns for.
        /// </summary>
        public byte NumberOfStates { get; set; }

        /// <summary>
        /// Gets or sets a status of whether a return is incomplete (i.e. some pages are missing his return).
        ///  Value:  N - none
        ///  Value:  Y - yes
        /// </summary>
        public char ImperfectReturn { get; set; }
        
        /// <summary>
        /// Gets or sets a value indicating this return is a tax planner return.
        ///  Value:  N - none
        ///  Value:  Y - yes
        /// </summary>
        public char TaxPlannerReturn { get; set; }

        /// <summary>
        /// Gets a read only collection of state headers for this return.
        /// </summary>
        public List<StateHeader> StateHeaders { get; } = new List<StateHeader>();


        /// <summary>
        /// Gets the raw bytes of this header.
        /// </summary>
        public byte[] HeaderBytes { get { return headerBytes; } }

        /// <summary>
        /// Initializes a new instance of the <see cref="Header"/> class.
        /// </summary>
        public Header()
        {
            // An empty header still owns a zeroed buffer of the full header length, so HeaderBytes
            // is never null.
            headerBytes = new byte[PrintFileUtils.HeaderLength];
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="Header"/> class, with the specified header bytes.
        /// </summary>
        /// <param name="headerBytes">The header bytes that will be parsed and loaded into this header instance.</param>
        /// <exception cref="System.Exception">Thrown when there is an error processing the header bytes.</exception>
        public Header(byte[] headerBytes)
        {
            // A null argument is replaced by a zeroed buffer, so parsing still runs and produces
            // default values instead of failing.
            this.headerBytes = headerBytes ?? new byte[PrintFileUtils.HeaderLength];
            ParseHeader();
        }

        /// <summary>
        /// Fields are read in a fixed order at fixed widths, so reordering or resizing any read
        /// shifts every field after it.
        /// </summary>
        private void ParseHeader()
        {
            var ascii = new ASCIIEncoding();
            
            // Encoding.ASCII makes each ReadChar consume exactly one byte, which keeps the fixed
            // offsets below aligned.
            var br = new BinaryReader(new MemoryStream(headerBytes), Encoding.ASCII);

            NameOnReturn = ascii.GetString(br.ReadBytes(22)).Trim();
            ResidentState = ascii.GetString(br.ReadBytes(2)).Trim();
            // The federal refund is stored with the opposite sign of the state refund, so it is
            // negated here; a stored -1500 becomes 1500.
            FederalRefund = -br.ReadInt32();
            StateRefund = br.ReadInt32();
            string packageShortName = ascii.GetString(br.ReadBytes(3)).Trim();
            Package = BelritecPackages.ToBelritecPackage(packageShortName);

            int yearNumber;
            // A two-digit year that fails to parse leaves 0, which maps to 2000.
            int.TryParse(ascii.GetString(br.ReadBytes(2)).Trim(), out yearNumber);
            // Values above 80 belong to the 1900s, for example 95 becomes 1995 and 17 becomes
            // 2017.
            Year = yearNumber > 80 ? yearNumber + 1900 : yearNumber + 2000;

            Dcn = ascii.GetString(br.ReadBytes(14)).Trim();
            MessagePage = br.ReadByte();
            EfReady = br.ReadChar();
            DirectStateRefund = br.ReadInt32();
            // These ten bytes are skipped so the reader stays aligned with the fixed layout.
            br.ReadBytes(10);
            EtdType = br.ReadByte();
            SsnMismatch = br.ReadByte();
            // The password is not trimmed, so any padding characters are kept as stored.
            Password = ascii.GetString(br.ReadBytes(8));
            PreparerNumber = ascii.GetString(br.ReadBytes(6)).Trim();
            // Single skipped bytes here and below keep the following fields at their fixed
            // offsets.
            br.ReadByte();
            RefundMethod = br.ReadByte();
            EfChoice = br.ReadByte();
            PinType = br.ReadByte();
            SoftwareVersion = br.ReadByte();
            NumberOfStates = br.ReadByte();
            ImperfectReturn = br.ReadChar();
            br.ReadByte();
            ReturnStatus = br.ReadChar();
            TaxPlannerReturn = br.ReadChar();
            br.ReadBytes(4);

            // Each state entry is 18 bytes. Capping at 64 entries keeps the loop from running past
            // the end of the header when the count byte is corrupt.
            for (int i = 0; i < NumberOfStates && i < 64; i++)
            {
                var sh = new StateHeader();
                sh.StateCode = ascii.GetString(br.ReadBytes(2)).Trim();
                sh.TransmissionMethod = br.ReadByte();
                sh.FormName = ascii.GetString(br.ReadBytes(8)).Trim();
                sh.RefundAmount = br.ReadInt32();
                sh.MessagePage = br.ReadByte();
                sh.SendEf = br.ReadByte();
                sh.PaymentMethod = br.ReadByte();
                StateHeaders.Add(sh);
            }
        }
    }
}
