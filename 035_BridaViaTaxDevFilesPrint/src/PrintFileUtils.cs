namespace BridaVia.TaxDev.Files.Print
{
    /// <summary>
    /// Contains string constants used when dealing with print files.
    /// </summary>
    public static class PrintFileUtils
    {
        /// <summary>
        /// The length in bytes of the header in a print file.
        /// </summary>
        public const int HeaderLength = 1300;

        // --------------------------------------------------
        // Extensions transmitted flags
        // --------------------------------------------------

        /// <summary>
        /// Constant value used in the Header.EtdType property to signal that no extensions were transmitted with the return.
        /// </summary>
        public const int EtdNone = 0;

        /// <summary>
        /// Constant value used in the Header.EtdType property to signal that an extension for Form 2350 was transmitted with the return.
        /// </summary>
        public const int Etd2350 = 1;

        /// <summary>
        /// Constant value used in the Header.EtdType property to signal that an extension for Form 2688 was transmitted with the return.
        /// </summary>
        public const int Etd2688 = 2;

        /// <summary>
        /// Constant value used in the Header.EtdType property to signal that an extension for Form 8822 was transmitted with the return.
        /// </summary>
        public const int EtdPmt = 4;

        /// <summary>
        /// Constant value used in the Header.EtdType property to signal that an extension for Form 9465 was transmitted with the return.
        /// </summary>
        public const int Etd9465 = 8;

        /// <summary>
        /// Constant value used in the Header.EtdType property to signal that an extension for Form 4868 was transmitted with the return.
        /// </summary>
        public const int Etd4868 = 16;

        /// <summary>
        /// Constant value used in the Header.EtdType property to signal that an extension for Form 56 was transmitted with the return.
        /// </summary>
        public const int Etd56 = 32;

        /// <summary>
        /// Constant value used in the Header.EtdType property to signal that an extension for Form 1040 was transmitted with the return.
        /// </summary>
        public const int Etd1040 = 64;

        /// <summary>
        /// Constant value used in the Header.EtdType property to signal that an extension FinCEN was transmitted with the return.
        /// </summary>
        public const int EtdFinCen = 128;


        /// <summary>
        /// Constant value used in the Header.EtdType property to signal that form 7004 was transmitted with the return.
        /// </summary>
        public const int Etd7004 = 1;

        /// <summary>
        /// Constant value used in the Header.EtdType property to signal that form 1120X was transmitted with the return.
        /// </summary>
        public const int Etd1120X = 2;

        /// <summary>
        /// Constant value used in the Header.EtdType property to signal that an extension for Form 1120 was transmitted with the return.
        /// </summary>
        public const int Etd1120 = 64;

        /// <summary>
        /// Constant value used in the Header.EtdType property to signal that an amended extension for Form 1120S was transmitted with the return.
        /// </summary>
        public const int Etd1120SAmended = 2;

        /// <summary>
        /// Constant value used in the Header.EtdType property to signal that an extension for Form 1120S was transmitted with the return.
        /// </summary>
        public const int Etd1120S = 64;

        /// <summary>
        /// Constant value used in the Header.EtdType property to signal that an amended extension for Form 1065 was transmitted with the return.
        /// </summary>
        public const int Etd1065Amended = 2;

        /// <summary>
        /// Constant value used in the Header.EtdType property to signal that an extension for Form 1065 was transmitted with the return.
        /// </summary>
        public const int Etd1065 = 64;

        /// <summary>
        /// Constant value used in the Header.EtdType property to signal that an amended extension for Form 1041 was transmitted with the return.
        /// </summary>
        public const int Etd1041Amended = 2;

        /// <summary>
        /// Constant value used in the Header.EtdType property to signal that an extension for Form 1041 was transmitted with the return.
        /// </summary>
        public const int Etd1041 = 64;

        /// <summary>
        /// Constant value used in the Header.EtdType property to signal that an extension for Form 8868 was transmitted with the return.
        /// </summary>
        public const int Etd8868 = 1;

        /// <summary>
        /// Constant value used in the Header.EtdType property to signal that an amended extension for Form 990 was transmitted with the return.
        /// </summary>
        public const int Etd990XAmended = 2;

        /// <summary>
        /// Constant value used in the Header.EtdType property to signal that an amended extension for Form 990T was transmitted with the return.
        /// </summary>
        public const int Etd990T = 8;

        /// <summary>
        /// Constant value used in the Header.EtdType property to signal that an extension for Form 990 was transmitted with the return.
        /// </summary>
        public const int Etd990 = 16;

        /// <summary>
        /// Constant value used in the Header.EtdType property to signal that an amended extension for Form 8868T was transmitted with the return.
        /// </summary>
        public const int Etd8868T = 32;

        // --------------------------------------------------
        // Messages found constants
        // --------------------------------------------------

        /// <summary>
        /// Constant value used in individual message flags to signal that no messages were found.
        /// </summary>
        public const int MsgNone = 0;

        /// <summary>
        /// Constant value used in individual message flags to signal that form 1040 messages were found.
        /// </summary>
        public const int Msg1040 = 1;

        /// <summary>
        /// Constant value used in individual message flags to signal that form 2350 messages were found.
        /// </summary>
        public const int Msg2350 = 2;

        /// <summary>
        /// Constant value used in individual message flags to signal that FinCEN messages were found.
        /// </summary>
        public const int MsgFinCen = 4;

        /// <summary>
        /// Constant value used in individual message flags to signal that form 8822 messages were found.
        /// </summary>
        public const int MsgPmt = 8;

        /// <summary>
        /// Constant value used in individual message flags to signal that form 9465 messages were found.
        /// </summary>
        public const int Msg9465 = 16;

        /// <summary>
        /// Constant value used in individual message flags to signal that form 4868 messages were found.
        /// </summary>
        public const int Msg4868 = 32;

        /// <summary>
        /// Constant value used in individual message flags to signal that form 56 messages were found.
        /// </summary>
        public const int Msg56 = 64;

        /// <summary>
        /// Constant value used in individual message flags to signal that acknowledgement messages were found.
        /// </summary>
        public const int MsgAck = 128;


        /// <summary>
        /// Constant value used in corporation message flags to signal that form 7004 messages were found.
        /// </summary>
        public const int Msg7004 = 2;


        /// <summary>
        /// Constant value used in fiduciary message flags to signal that form 1041 messages were found.
        /// </summary>
        public const int Msg1041 = 1;

        /// <summary>
        /// Constant value used in corporation message flags to signal that form 1120 messages were found.
        /// </summary>
        public const int Msg1120 = 1;

        /// <summary>
        /// Constant value used in S corporation message flags to signal that form 1120S messages were found.
        /// </summary>
        public const int Msg1120S = 1;

        /// <summary>
        /// Constant value used in partnership message flags to signal that form 1065 messages were found.
        /// </summary>
        public const int Msg1065 = 1;


        /// <summary>
        /// Constant value used in tax exempt message flags to signal that form 990 messages were found.
        /// </summary>
        public const int Msg990 = 1;


        /// <summary>
        /// Constant value used in message flags to signal that form 8868 messages were found.
        /// </summary>
        public const int Msg8868 = 2;

        // --------------------------------------------------
        // SSN match constants
        // --------------------------------------------------

        /// <summary>
        /// Constant value used in the Header.SsnMismatch property that signals the client's SSN that were transmitted in this return matches.
        /// </summary>
        public const int SsnMatch = 0;

        /// <summary>
        /// Constant value used in the Header.SsnMismatch property that signals the client's SSN that were transmitted in this return does not match.
        /// </summary>
        public const int SsnMismatch = 1;

        /// <summary>
        /// Constant value used in the Header.SsnMismatch property that signals this data in this print files is a paid preparer computation.
        /// </summary>
        public const int PprNotPaid = 2;

        // --------------------------------------------------
        // Refund method constants
        // --------------------------------------------------

        /// <summary>
        /// Constant value used in the Header.RefundMethod that specifies that there is no refund method.
        /// </summary>
        public const int RmNone = 0;

        /// <summary>
        /// Constant value used in the Header.RefundMethod that specifies that the client wants to be direct deposited his refund.
        /// </summary>
        public const int RmDirectDeposit = 1;

        /// <summary>
        /// Constant value used in the Header.RefundMethod that specifies that the client wants to be direct debited his refund.
        /// </summary>
        public const int RmDirectDebit = 2;

        /// <summary>
        /// Constant value used in the Header.RefundMethod that specifies that the return is to be an advance return.
        /// </summary>
        public const int RmAdvanceOnly = 4;

        /// <summary>
        /// Constant value used in the Header.RefundMethod that specifies that the return is to be a 
        /// refund reduced with a D2C loan.
        /// </summary>
        public const int RmRtWithD2C = 8;

        /// <summary>
        /// Constant value used in the Header.RefundMethod that is reserved.
        /// </summary>
        public const int RmReserved = 16;

        /// <summary>
        /// Constant value used in the Header.RefundMethod that specifies that the client wants to receive his refund on a paper check.
        /// </summary>
        public const int RmRtWithCheck = 32;

        /// <summary>
        /// Constant value used in the Header.RefundMethod that specifies that the client wants to be direct deposited his refund.
        /// </summary>
        public const int RmRtWithDirectDeposit = 64;

        /// <summary>
        /// Constant value used in the Header.RefundMethod that specifies that the client wants to receive his refund on a card.
        /// </summary>
        public const int RmRtWithCard = 128;

        /// <summary>
        /// Constant value used in the Header.RefundMethod that specifies that the client wants to receive his refund on 
        /// a paper check and has applied his advanced refund.
        /// </summary>
        public const int RmAdvanceWithRtCheck = 35;

        /// <summary>
        /// Constant value used in the Header.RefundMethod that specifies that the client wants to be direct deposit his 
        /// refund and has applied his advanced refund.
        /// </summary>
        public const int RmAdvanceWithRtDd = 67;

        /// <summary>
        /// Constant value used in the Header.RefundMethod that specifies that the client wants to receive his refund on 
        /// a card and has applied his advanced refund.
        /// </summary>
        public const int RmAdvanceWithRtCard = 131;

        /// <summary>
        /// Constant value used in the Header.RefundMethod that specifies that the client is to have his refund direct debited, 
        /// has applied his advanced refund and is receiving a D2C loan.
        /// </summary>
        public const int RmAdvanceWithRtD2C = 11;

        // --------------------------------------------------
        // Pin Type constants
        // --------------------------------------------------

        /// <summary>
        /// Constant value used that compliments the Header.PinType that specifies that this return is to be transmitted 
        /// with no pin (electronic postmark only).
        /// </summary>
        public const int PinNone = 0;

        /// <summary>
        /// Constant value used that compliments the Header.PinType that specifies that this return is to be transmitted 
        /// using electronic filing.
        /// </summary>
        public const int Pin8878 = 1;

        /// <summary>
        /// Constant value used that compliments the Header.PinType that specifies that this return is to be transmitted 
        /// using electronic filing.
        /// </summary>
        public const int Pin8879 = 2;

        // --------------------------------------------------
        // Status constants
        // --------------------------------------------------

        /// <summary>
        /// Constant value used that compliments the Header.Status that specifies that no status messages from e-file
        /// have been received.
        /// </summary>
        public const char StatNone = ' ';

        /// <summary>
        /// Constant value used that compliments the Header.Status that specifies that an error message was received
        /// for this return from e-file.
        /// </summary>
        public const char StatErr = 'X';

        /// <summary>
        /// Constant value used that compliments the Header.Status that specifies that this return has been sent to
        /// the IRS from e-file.
        /// </summary>
        public const char StatBank = 'B';

        /// <summary>
        /// Constant value used that compliments the Header.Status that specifies that an successful message was 
        /// received for this return from the IRS.
        /// </summary>
        public const char StatAckA = 'A';

        /// <summary>
        /// Constant value used that compliments the Header.Status that specifies that a reject message was 
        /// received for this return from e-file.
        /// </summary>
        public const char StatAckR = 'R';

        /// <summary>
        /// Constant value used that compliments the Header.Status that specifies that a reject message was 
        /// received from the IRS.
        /// </summary>
        public const char StatAckD = 'D';

        /// <summary>
        /// Constant value used that compliments the Header.Status that specifies that a reject message was 
        /// received from the IRS.
        /// </summary>
        public const char StatAckP = 'T';
    }
}
