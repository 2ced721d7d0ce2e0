/*
 * Describes the 16-byte header that comes before each caption in a screen image. ScreenRecord
 * reads it with FixedLengthRecordIO and uses DATALEN and SPANISHDATALEN to find how many caption
 * bytes follow. Pack = 1 with sequential layout puts the fields back to back with no padding:
 * 1+1+2+2+2+2+2+1+2+1 bytes.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;

namespace main.belritec.taxdev.screen
{
    /// <summary>
    /// The field order and the SizeConst values fix the byte layout. Changing either shifts every
    /// later field and changes the header size that ScreenRecord steps past.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    public struct LabelHeader : FixedLengthRecord
    {
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        private readonly byte[] _LABELTYPE;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        private readonly byte[] _CTRLINFO;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        private readonly byte[] _NLEFT;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        private readonly byte[] _NTOP;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        private readonly byte[] _NWIDTH;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        private readonly byte[] _NHEIGHT;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        private readonly byte[] _DATALEN;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        private readonly byte[] _FLDASSOC;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        private readonly byte[] _SPANISHDATALEN;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        private readonly byte[] _FLDCAPGRP;

        public string LABELTYPE { get { return BelritecEncoder.GetString(_LABELTYPE); } }
        /// <summary>
        /// WndStyle and Index both return the single _CTRLINFO byte, so they always give the same
        /// value.
        /// </summary>
        public byte WndStyle { get { return BelritecEncoder.GetByte(_CTRLINFO); } }
        public byte Index { get { return BelritecEncoder.GetByte(_CTRLINFO); } }
        public Int16 NLEFT { get { return BelritecEncoder.GetTwosComplementInt16(_NLEFT); } }
        public Int16 NTOP { get { return BelritecEncoder.GetTwosComplementInt16(_NTOP); } }
        public Int16 NWIDTH { get { return BelritecEncoder.GetTwosComplementInt16(_NWIDTH); } }
        public Int16 NHEIGHT { get { return BelritecEncoder.GetTwosComplementInt16(_NHEIGHT); } }
        /// <summary>
        /// Count of caption bytes that follow this header; a negative value makes the array
        /// allocation in ScreenRecord throw.
        /// </summary>
        public Int16 DATALEN { get { return BelritecEncoder.GetTwosComplementInt16(_DATALEN); } }
        public byte FLDASSOC { get { return BelritecEncoder.GetByte(_FLDASSOC); } }
        public Int16 SPANISHDATALEN { get { return BelritecEncoder.GetTwosComplementInt16(_SPANISHDATALEN); } }
        public byte FLDCAPGRP { get { return BelritecEncoder.GetByte(_FLDCAPGRP); } }
    }
}
