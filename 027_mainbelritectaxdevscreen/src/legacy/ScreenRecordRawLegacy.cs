/*
 * Maps one 15999-byte legacy screen record. Its layout matches ScreenRecordRaw but lacks the
 * 385-byte HDRFLDS block, so every field after _SCREENIMAGE sits 385 bytes earlier.
 * Marshal.PtrToStructure fills the private arrays, and the public properties decode them on each
 * access. ScreenRecord parses SCREENIMAGE with the 15-byte LabelHeaderLegacy.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;


namespace main.belritec.taxdev.screen.legacy
{
    /// <summary>
    /// With Pack = 1 and sequential layout, the field sizes sum to 15999 bytes, the record length
    /// that FixedLengthRecordFile checks file sizes against; a file of two records must be 31998
    /// bytes.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    public struct ScreenRecordRawLegacy : FixedLengthRecord
    {
        /// <summary>
        /// Two bytes per field for 170 fields; _NTOP, _NWIDTH, _NHEIGHT and _TEXTMAX use the same
        /// packing.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 170 * 2)]
        private readonly byte[] _NLEFT;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 170 * 2)]
        private readonly byte[] _NTOP;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 170 * 2)]
        private readonly byte[] _NWIDTH;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 170 * 2)]
        private readonly byte[] _NHEIGHT;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 170 * 2)]
        private readonly byte[] _TEXTMAX;

        /// <summary>
        /// One type byte per field, which ScreenRecord copies into DataLocationInfo.FldType.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 170)]
        private readonly byte[] _FLDTYPE;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 170)]
        private readonly byte[] _CTLTYPE;

        /// <summary>
        /// Each of _PGUP, _PGDN, _MULT and _WNDSTYLE holds one Int16.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        private readonly byte[] _PGUP;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        private readonly byte[] _PGDN;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        private readonly byte[] _MULT;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        private readonly byte[] _WNDSTYLE;

        /// <summary>
        /// Holds 54 title bytes, decoded as ASCII by SCREENTITLE.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 54)]
        private readonly byte[] _SCREENTITLE;
        
        /// <summary>
        /// A chain of LabelHeaderLegacy headers and caption bytes, ended by a space or zero byte or
        /// by the end of the array.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 10240)]
        private readonly byte[] _SCREENIMAGE;

        /// <summary>
        /// Follows _SCREENIMAGE directly, at byte offset 12342, since no header field block sits
        /// between them.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        private readonly byte[] _TABBEDSCREEN;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        private readonly byte[] _TABINDEX;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        private readonly byte[] _TSCD_001;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        private readonly byte[] _TSCD_002;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        private readonly byte[] _ISGRIDSCREEN;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        private readonly byte[] _TSCD_SUB_001;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        private readonly byte[] _TSCD_SUB_002;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        private readonly byte[] _TSCD_SUB_003;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        private readonly byte[] _TSCD_SUB_004;

        /// <summary>
        /// 16 bytes, one per grid column, exposed through GRIDCOLS.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 16)]
        private readonly byte[] _GRIDCOLS;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        private readonly byte[] _HASREQUIREDFLDS;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 170)]
        private readonly byte[] _FLDREQGRP;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 170)]
        private readonly byte[] _FLDCAPGRP;
        
        /// <summary>
        /// Pads the record from 12708 bytes of data fields up to 15999.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 3291)]
        private readonly byte[] _FILLER;

        /// <summary>
        /// A new array is built on each access. Entry i is decoded from bytes 2i and 2i+1 in the
        /// machine's byte order, so on a little-endian machine bytes 0xFF 0xFF give -1.
        /// </summary>
        public Int16[] NLEFT 
        {
            get
            {
                Int16[] iOut = new Int16[170];
                for (int i = 0; i < 170; i++)
                {
                    byte[] tempArray = new byte[2];
                    Array.Copy(_NLEFT, i*2, tempArray, 0, 2);
                    iOut[i] = BelritecEncoder.GetTwosComplementInt16(tempArray); 
                }
                return iOut;
            }
        }

        /// <summary>
        /// Entry i lines up with entry i of NLEFT, NWIDTH and NHEIGHT.
        /// </summary>
        public Int16[] NTOP 
        {
            get
            {
                Int16[] iOut = new Int16[170];
                for (int i = 0; i < 170; i++)
                {
                    byte[] tempArray = new byte[2];
                    Array.Copy(_NTOP, i*2, tempArray, 0, 2);
                    iOut[i] = BelritecEncoder.GetTwosComplementInt16(tempArray); 
                }
                return iOut;
            }
        }

        /// <summary>
        /// Widths per field from _NWIDTH, decoded like NLEFT.
        /// </summary>
        public Int16[] NWIDTH 
        {
            get
            {
                Int16[] iOut = new Int16[170];
                for (int i = 0; i < 170; i++)
                {
                    byte[] tempArray = new byte[2];
                    Array.Copy(_NWIDTH, i*2, tempArray, 0, 2);
                    iOut[i] = BelritecEncoder.GetTwosComplementInt16(tempArray); 
                }
                return iOut;
            }
        }

        public Int16[] NHEIGHT 
        {
            get
            {
                Int16[] iOut = new Int16[170];
                for (int i = 0; i < 170; i++)
                {
                    byte[] tempArray = new byte[2];
                    Array.Copy(_NHEIGHT, i*2, tempArray, 0, 2);
                    iOut[i] = BelritecEncoder.GetTwosComplementInt16(tempArray); 
                }
                return iOut;
            }
        }

        /// <summary>
        /// ScreenRecord copies entry i into DataLocationInfo.TextMax for field i.
        /// </summary>
        public Int16[] TEXTMAX 
        {
            get
            {
                Int16[] iOut = new Int16[170];
                for (int i = 0; i < 170; i++)
                {
                    byte[] tempArray = new byte[2];
                    Array.Copy(_TEXTMAX, i*2, tempArray, 0, 2);
                    iOut[i] = BelritecEncoder.GetTwosComplementInt16(tempArray); 
                }
                return iOut;
            }
        }

        /// <summary>
        /// Returns a new 170-byte copy on each access, so changes to it do not reach the record.
        /// </summary>
        public byte[] FLDTYPE 
        {
            get
            {
                byte[] bOut = new byte[170];
                for (int i = 0; i < 170; i++)
                {
                    bOut[i] = BelritecEncoder.GetByte(_FLDTYPE[i]);
                }
                return bOut;
            }
        }

        /// <summary>
        /// One control byte per field, at the same index as the other 170-entry tables.
        /// </summary>
        public byte[] CTLTYPE
        {
            get
            {
                byte[] bOut = new byte[170];
                for (int i = 0; i < 170; i++)
                {
                    bOut[i] = BelritecEncoder.GetByte(_CTLTYPE[i]);
                }
                return bOut;
            }
        }

        /// <summary>
        /// Reads the first two bytes of _PGUP as a signed value; PGDN, MULT and WNDSTYLE work
        /// alike.
        /// </summary>
        public Int16 PGUP 
        {
            get
            {
                return BelritecEncoder.GetTwosComplementInt16(_PGUP);
            }
        }

        public Int16 PGDN
        {
            get
            {
                return BelritecEncoder.GetTwosComplementInt16(_PGDN);
            }
        }

        public Int16 MULT
        {
            get
            {
                return BelritecEncoder.GetTwosComplementInt16(_MULT);
            }
        }

        public Int16 WNDSTYLE
        {
            get
            {
                return BelritecEncoder.GetTwosComplementInt16(_WNDSTYLE);
            }
        }

        /// <summary>
        /// All 54 bytes are decoded, so any padding stays in the string.
        /// </summary>
        public string SCREENTITLE
        {
            get
            {
                return BelritecEncoder.GetString(_SCREENTITLE);
            }
        }

        /// <summary>
        /// Hands out the field's own array, not a copy; writing to it changes this record's bytes.
        /// </summary>
        public byte[] SCREENIMAGE
        {
            get
            {
                return _SCREENIMAGE;
            }
        }

        /// <summary>
        /// The single-byte properties below return their stored byte without conversion.
        /// </summary>
        public byte TABBEDSCREEN
        {
            get
            {
                return BelritecEncoder.GetByte(_TABBEDSCREEN);
            }
        }

        public byte TABINDEX
        {
            get
            {
                return BelritecEncoder.GetByte(_TABINDEX);
            }
        }

        public byte TSCD_001
        {
            get
            {
                return BelritecEncoder.GetByte(_TSCD_001);
            }
        }

        public byte TSCD_002
        {
            get
            {
                return BelritecEncoder.GetByte(_TSCD_002);
            }
        }
        
        public byte ISGRIDSCREEN
        {
            get
            {
                return BelritecEncoder.GetByte(_ISGRIDSCREEN);
            }
        }

        public byte TSCD_SUB_001
        {
            get
            {
                return BelritecEncoder.GetByte(_TSCD_SUB_001);
            }
        }

        public byte TSCD_SUB_002
        {
            get
            {
                return BelritecEncoder.GetByte(_TSCD_SUB_002);
            }
        }

        public byte TSCD_SUB_003
        {
            get
            {
                return BelritecEncoder.GetByte(_TSCD_SUB_003);
            }
        }

        public byte TSCD_SUB_004
        {
            get
            {
                return BelritecEncoder.GetByte(_TSCD_SUB_004);
            }
        }

        /// <summary>
        /// Copies the 16 grid column bytes into a new array.
        /// </summary>
        public byte[] GRIDCOLS
        {
            get
            {
                byte[] bOut = new byte[16];
                for (int i = 0; i < 16; i++)
                {
                    bOut[i] = BelritecEncoder.GetByte(_GRIDCOLS[i]);
                }
                return bOut;
            }
        }
        
        /// <summary>
        /// Any nonzero value is returned as it is; no conversion to bool is made.
        /// </summary>
        public byte HASREQUIREDFLDS
        {
            get
            {
                return BelritecEncoder.GetByte(_HASREQUIREDFLDS);
            }
        }

        /// <summary>
        /// Built afresh on each access, so calling it inside a loop over 170 fields, as
        /// ScreenRecord does, decodes all 170 bytes on every pass.
        /// </summary>
        public byte[] FLDREQGRP
        {
            get
            {
                byte[] bOut = new byte[170];
                for (int i = 0; i < 170; i++)
                {
                    bOut[i] = BelritecEncoder.GetByte(_FLDREQGRP[i]);
                }
                return bOut;
            }
        }

        /// <summary>
        /// Copied like FLDREQGRP, one byte per field, into a new array on each access.
        /// </summary>
        public byte[] FLDCAPGRP
        {
            get
            {
                byte[] bOut = new byte[170];
                for (int i = 0; i < 170; i++)
                {
                    bOut[i] = BelritecEncoder.GetByte(_FLDCAPGRP[i]);
                }
                return bOut;
            }
        }

        /// <summary>
        /// Decodes the 3291 padding bytes as ASCII.
        /// </summary>
        public string FILLER
        {
            get
            {
                return BelritecEncoder.GetString(_FILLER);
            }
        }
    }
}
