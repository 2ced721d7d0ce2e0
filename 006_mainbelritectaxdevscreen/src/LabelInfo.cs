/*
 * Describes the header that comes before each label in a screen image, in a current 16-byte layout
 * and a legacy 15-byte layout without the final FLDCAPGRP byte. The marshaller lays out every
 * field as a fixed-size byte array in declaration order with no padding, so the struct size is the
 * sum of the SizeConst values. FixedLengthRecordIO uses that size to copy a header out of a
 * buffer. ScreenRecord reads a header, then takes DATALEN English caption bytes and SPANISHDATALEN
 * Spanish caption bytes straight after it.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;

namespace main.belritec.taxdev.screen
{
    /// <summary>
    /// Field order fixes the byte offsets: LABELTYPE is at 0, CTRLINFO at 1, NLEFT at 2–3, NTOP at
    /// 4–5, NWIDTH at 6–7, NHEIGHT at 8–9, DATALEN at 10–11, FLDASSOC at 12, SPANISHDATALEN at
    /// 13–14 and FLDCAPGRP at 15. Moving or resizing a field shifts every field after it.
    /// </summary>
    public struct LabelHeader : FixedLengthRecord
    {
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly byte[] _LABELTYPE;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly byte[] _CTRLINFO;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        readonly byte[] _NLEFT;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        readonly byte[] _NTOP;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        readonly byte[] _NWIDTH;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        readonly byte[] _NHEIGHT;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        readonly byte[] _DATALEN;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly byte[] _FLDASSOC;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        readonly byte[] _SPANISHDATALEN;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly byte[] _FLDCAPGRP;

        /// <summary>
        /// The single byte becomes a one-character string. A zero byte gives a string holding one
        /// null character, not an empty string.
        /// </summary>
        public string LABELTYPE
        {
            get { return BelritecEncoder.GetString(_LABELTYPE); }
        }

        public byte WndStyle { get { return BelritecEncoder.GetByte(_CTRLINFO); } }

        public byte Index { get { return BelritecEncoder.GetByte(_CTRLINFO); } }

        public Int16 NLEFT { get { return BelritecEncoder.GetTwosComplementInt16(_NLEFT); } }

        public Int16 NTOP { get { return BelritecEncoder.GetTwosComplementInt16(_NTOP); } }

        public Int16 NWIDTH { get { return BelritecEncoder.GetTwosComplementInt16(_NWIDTH); } }

        public Int16 NHEIGHT { get { return BelritecEncoder.GetTwosComplementInt16(_NHEIGHT); } }

        /// <summary>
        /// This is the count of English caption bytes after the header. ScreenRecord allocates an
        /// array of this size, so a negative value makes that allocation throw.
        /// </summary>
        public Int16 DATALEN { get { return BelritecEncoder.GetTwosComplementInt16(_DATALEN); } }

        public byte FLDASSOC { get { return BelritecEncoder.GetByte(_FLDASSOC); } }

        public Int16 SPANISHDATALEN { get { return BelritecEncoder.GetTwosComplementInt16(_SPANISHDATALEN); } }

        public byte FLDCAPGRP { get { return BelritecEncoder.GetByte(_FLDCAPGRP); } }
    }

    /// <summary>
    /// Matches LabelHeader up to byte 14 but has no FLDCAPGRP byte, so it is 15 bytes long. The
    /// captions of a legacy label therefore start at header start plus 15 rather than 16.
    /// </summary>
    public struct LabelHeaderLegacy : FixedLengthRecord
    {
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly byte[] _LABELTYPE;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly byte[] _CTRLINFO;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        readonly byte[] _NLEFT;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        readonly byte[] _NTOP;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        readonly byte[] _NWIDTH;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        readonly byte[] _NHEIGHT;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        readonly byte[] _DATALEN;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly byte[] _FLDASSOC;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        readonly byte[] _SPANISHDATALEN;


        public string LABELTYPE
        {
            get { return BelritecEncoder.GetString(_LABELTYPE); }
        }

        public byte WndStyle { get { return BelritecEncoder.GetByte(_CTRLINFO); } }

        public byte Index { get { return BelritecEncoder.GetByte(_CTRLINFO); } }

        public Int16 NLEFT { get { return BelritecEncoder.GetTwosComplementInt16(_NLEFT); } }

        public Int16 NTOP { get { return BelritecEncoder.GetTwosComplementInt16(_NTOP); } }

        public Int16 NWIDTH { get { return BelritecEncoder.GetTwosComplementInt16(_NWIDTH); } }

        public Int16 NHEIGHT { get { return BelritecEncoder.GetTwosComplementInt16(_NHEIGHT); } }

        public Int16 DATALEN { get { return BelritecEncoder.GetTwosComplementInt16(_DATALEN); } }

        public byte FLDASSOC { get { return BelritecEncoder.GetByte(_FLDASSOC); } }

        public Int16 SPANISHDATALEN { get { return BelritecEncoder.GetTwosComplementInt16(_SPANISHDATALEN); } }
    }
}
