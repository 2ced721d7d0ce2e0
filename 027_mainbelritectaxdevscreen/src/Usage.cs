/*
 * Maps the 385-byte header field block of a screen record: one flag byte followed by six 64-byte
 * entries, each made of a field number byte and 63 bytes of ASCII description.
 */
using System.Text;
using System.Runtime.InteropServices;

namespace main.belritec.taxdev.screen
{
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    public struct HEADERFIELDS : FixedLengthRecord
    {
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        private readonly byte[] _HASHEADERFIELDS;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 64*6)]
        private readonly byte[] _HDRFLD;

        public byte HASHEADERFIELDS {get { return BelritecEncoder.GetByte(_HASHEADERFIELDS); }}
        /// <summary>
        /// Unmarshals the six entries at offsets 0, 64, 128, 192, 256 and 320 of _HDRFLD on every
        /// access.
        /// </summary>
        public HEADERFIELD[] HDRFLD 
        {
            get
            {
                FixedLengthRecordIO<HEADERFIELD> hfio = new FixedLengthRecordIO<HEADERFIELD>();
                HEADERFIELD[] hfOut = new HEADERFIELD[6];
                for (int i = 0; i < 6; i++ )
                {
                    hfOut[i] = hfio.Read(_HDRFLD, i * 64);
                }
                return hfOut;
            }
        }
    }

    /// <summary>
    /// Pack = 1 keeps this struct at exactly 64 bytes, the stride that HDRFLD steps by.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    public struct HEADERFIELD : FixedLengthRecord
    {
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        private readonly byte[] _FIELDNUMBER;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 63)]
        private readonly byte[] _FIELDDESCRIPTION;

        public byte FIELDNUMBER { get { return BelritecEncoder.GetByte(_FIELDNUMBER); } }
        /// <summary>
        /// The returned string keeps any NUL and space padding from the 63-byte field.
        /// </summary>
        public string FIELDDESCRIPTION { get { return BelritecEncoder.GetString(_FIELDDESCRIPTION); } }
    }
}
