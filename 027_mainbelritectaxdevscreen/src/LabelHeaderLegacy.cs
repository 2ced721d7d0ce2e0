/*
 * Same header as LabelHeader but without the trailing FLDCAPGRP byte, so it is 15 bytes long.
 * ScreenRecord uses it when parsing the screen image of a ScreenRecordRawLegacy. The fields are
 * packed with no padding, in declaration order.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;

namespace main.belritec.taxdev.screen
{
    /// <summary>
    /// Pack = 1 matters here: the header size, taken from Marshal.SizeOf, is how far ScreenRecord
    /// advances before reading the caption text.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    public struct LabelHeaderLegacy : FixedLengthRecord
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

        public string LABELTYPE { get { return BelritecEncoder.GetString(_LABELTYPE); } }
        public byte WndStyle { get { return BelritecEncoder.GetByte(_CTRLINFO); } }
        /// <summary>
        /// Index and WndStyle read the same _CTRLINFO byte.
        /// </summary>
        public byte Index { get { return BelritecEncoder.GetByte(_CTRLINFO); } }
        public Int16 NLEFT { get { return BelritecEncoder.GetTwosComplementInt16(_NLEFT); } }
        public Int16 NTOP { get { return BelritecEncoder.GetTwosComplementInt16(_NTOP); } }
        public Int16 NWIDTH { get { return BelritecEncoder.GetTwosComplementInt16(_NWIDTH); } }
        public Int16 NHEIGHT { get { return BelritecEncoder.GetTwosComplementInt16(_NHEIGHT); } }
        /// <summary>
        /// Length in bytes of the first caption, which starts right after this 15-byte header.
        /// </summary>
        public Int16 DATALEN { get { return BelritecEncoder.GetTwosComplementInt16(_DATALEN); } }
        public byte FLDASSOC { get { return BelritecEncoder.GetByte(_FLDASSOC); } }
        /// <summary>
        /// Length in bytes of the second caption, which follows the first caption directly in the
        /// screen image.
        /// </summary>
        public Int16 SPANISHDATALEN { get { return BelritecEncoder.GetTwosComplementInt16(_SPANISHDATALEN); } }
    }
}
