/*
 * Maps a fixed-length legacy screen record onto read-only structs. Each private byte array holds
 * one field's raw bytes at the size given by its MarshalAs SizeConst, and each public property
 * decodes those bytes on demand through BelritecEncoder. The sizes in ScreenRecordRawLegacy add up
 * to 16384 bytes, 385 of which are the nested HEADERFIELDS block; that block is read again with
 * FixedLengthRecordIO and splits into six 64-byte HEADERFIELD entries. Nothing is decoded ahead of
 * time or cached: every property access decodes again and returns a new value or array, except
 * SCREENIMAGE.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;

namespace main.belritec.taxdev.screen.legacy
{
    /// <summary>
    /// Structs default to sequential layout, so each field's position in the record is the sum of
    /// the sizes before it. Changing or reordering any SizeConst shifts every later field and the
    /// 16384-byte total.
    /// </summary>
    public struct ScreenRecordRawLegacy : FixedLengthRecord
    {
        /// <summary>
        /// Holds 170 two-byte values back to back, 170 × 2 = 340 bytes.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 340)]
        readonly private byte[] _NLEFT;  //170 Twos complement value

        public Int16[] NLEFT
        {
            get {
                // Value i comes from bytes i*2 and i*2+1, so for i = 3 that is bytes 6 and 7. Each
                // pair is copied into its own two-byte array because GetTwosComplementInt16 is
                // given a whole array, not an offset. On a default instance the field is null and
                // Array.Copy throws ArgumentNullException.
                Int16[] v = new Int16[170];
                for (int i = 0; i < 170; i++)
                {
                    byte[] b = new byte[2];
                    Array.Copy(_NLEFT, i * 2, b, 0, 2);
                    v[i] = BelritecEncoder.GetTwosComplementInt16(b);
                }
                // A new array is built on every access, so writing to it does not change the
                // record. Callers reading many entries should keep one copy rather than calling
                // the property once per index.
                return v;
            }
        }

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 340)]
        readonly private byte[] _NTOP; //170 Twos complement value

        /// <summary>
        /// Uses the same 340-byte layout and pairwise decoding as NLEFT.
        /// </summary>
        public Int16[] NTOP
        {
            get
            {
                Int16[] v = new Int16[170];
                for (int i = 0; i < 170; i++)
                {
                    byte[] b = new byte[2];
                    Array.Copy(_NTOP, i * 2, b, 0, 2);
                    v[i] = BelritecEncoder.GetTwosComplementInt16(b);
                }
                return v;
            }
        }

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 340)]
        readonly private byte[] _NWIDTH; //170 Twos complement value

        /// <summary>
        /// Uses the same 340-byte layout and pairwise decoding as NLEFT.
        /// </summary>
        public Int16[] NWIDTH
        {
            get
            {
                Int16[] v = new Int16[170];
                for (int i = 0; i < 170; i++)
                {
                    byte[] b = new byte[2];
                    Array.Copy(_NWIDTH, i * 2, b, 0, 2);
                    v[i] = BelritecEncoder.GetTwosComplementInt16(b);
                }
                return v;
            }
        }

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 340)]
        readonly private byte[] _NHEIGHT; //170 Twos complement value

        /// <summary>
        /// Uses the same 340-byte layout and pairwise decoding as NLEFT.
        /// </summary>
        public Int16[] NHEIGHT
        {
            get
            {
                Int16[] v = new Int16[170];
                for (int i = 0; i < 170; i++)
                {
                    byte[] b = new byte[2];
                    Array.Copy(_NHEIGHT, i * 2, b, 0, 2);
                    v[i] = BelritecEncoder.GetTwosComplementInt16(b);
                }
                return v;
            }
        }

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 340)]
        readonly private byte[] _TEXTMAX; //170 Twos complement values

        /// <summary>
        /// Uses the same 340-byte layout and pairwise decoding as NLEFT.
        /// </summary>
        public Int16[] TEXTMAX
        {
            get
            {
                Int16[] v = new Int16[170];
                for (int i = 0; i < 170; i++)
                {
                    byte[] b = new byte[2];
                    Array.Copy(_TEXTMAX, i * 2, b, 0, 2);
                    v[i] = BelritecEncoder.GetTwosComplementInt16(b);
                }
                return v;
            }
        }

        /// <summary>
        /// One byte per slot, giving the same 170-slot count as the two-byte arrays above.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 170)]
        readonly private byte[] _FLDTYPE; //170 EBCDIC bytes

        public byte[] FLDTYPE
        {
            get
            {
                byte[] v = new byte[170];
                for (int i = 0; i < 170; i++)
                {
                    // Each byte goes through the single-byte GetByte overload. The struct's own
                    // array stays undecoded.
                    v[i] = BelritecEncoder.GetByte(_FLDTYPE[i]);
                }
                return v;
            }
        }

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 170)]
        readonly private byte[] _CTLTYPE; //170 EBCDIC bytes

        public byte[] CTLTYPE
        {
            get
            {
                byte[] v = new byte[170];
                for (int i = 0; i < 170; i++)
                {
                    v[i] = BelritecEncoder.GetByte(_CTLTYPE[i]);
                }
                return v;
            }
        }

        /// <summary>
        /// The field array is already exactly two bytes, so it is passed straight to
        /// GetTwosComplementInt16 without copying.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        readonly private byte[] _PGUP; //Twos complement value

        public Int16 PGUP
        {
            get
            {
                return BelritecEncoder.GetTwosComplementInt16(_PGUP);
            }
        }

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        readonly private byte[] _PGDN; //Twos complement value

        public Int16 PGDN
        {
            get
            {
                return BelritecEncoder.GetTwosComplementInt16(_PGDN);
            }
        }

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        readonly private byte[] _MULT; //Twos complement value

        public Int16 MULT
        {
            get
            {
                return BelritecEncoder.GetTwosComplementInt16(_MULT);
            }
        }

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        readonly private byte[] _WNDSTYLE; //Twos complement value

        public Int16 WNDSTYLE
        {
            get
            {
                return BelritecEncoder.GetTwosComplementInt16(_WNDSTYLE);
            }
        }

        /// <summary>
        /// The whole 54-byte array is handed to GetString in one call.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 54)]
        readonly private byte[] _SCREENTITLE; //EBCDIC bytes

        public string SCREENTITLE
        {
            get { 
                return BelritecEncoder.GetString(_SCREENTITLE);
            }
        }

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 10240)]
        readonly private byte[] _SCREENIMAGE; //EBCDIC bytes

        /// <summary>
        /// Unlike the other properties, this returns the stored 10240-byte array itself, with no
        /// decoding. Arrays are reference types, so changes made through the result show up in the
        /// record and in any copy of the struct, because copies share the array.
        /// </summary>
        public byte[] SCREENIMAGE
        {
            get { return _SCREENIMAGE; }
        }

        /// <summary>
        /// 385 bytes = 1 flag byte + 6 × 64-byte entries, which is exactly the size of
        /// HEADERFIELDS.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 385)]
        readonly private byte[] _HDRFLDS;

        public HEADERFIELDS HDRFLDS
        {
            get {
                // A new reader is created and the block is parsed from offset 0 on each access.
                // Keep the result when reading several header fields.
                FixedLengthRecordIO<HEADERFIELDS> fio = new FixedLengthRecordIO<HEADERFIELDS>();
                HEADERFIELDS r = fio.Read(_HDRFLDS, 0);
                return r;
            }
        }

        /// <summary>
        /// One-byte fields like this use the GetByte overload that takes the whole array.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly private byte[] _TABBEDSCREEN;

        public byte TABBEDSCREEN
        {
            get
            {
                return BelritecEncoder.GetByte(_TABBEDSCREEN);
            }
        }

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly private byte[] _TABINDEX;

        public byte TABINDEX
        {
            get
            {
               return BelritecEncoder.GetByte(_TABINDEX);
            }
        }

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly private byte[] _TSCD_001;

        public byte TSCD_001
        {
            get
            {
                return BelritecEncoder.GetByte(_TSCD_001);
            }
        }

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly private byte[] _TSCD_002;

        public byte TSCD_002
        {
            get
            {
                return BelritecEncoder.GetByte(_TSCD_002);
            }
        }

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly private byte[] _ISGRIDSCREEN;

        public byte ISGRIDSCREEN
        {
            get
            {
                return BelritecEncoder.GetByte(_ISGRIDSCREEN);
            }
        }

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly private byte[] _TSCD_SUB_001;

        public byte TSCD_SUB_001
        {
            get
            {
                return BelritecEncoder.GetByte(_TSCD_SUB_001);
            }
        }

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly private byte[] _TSCD_SUB_002;

        public byte TSCD_SUB_002
        {
            get
            {
                return BelritecEncoder.GetByte(_TSCD_SUB_002);
            }
        }

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly private byte[] _TSCD_SUB_003;

        public byte TSCD_SUB_003
        {
            get
            {
                return BelritecEncoder.GetByte(_TSCD_SUB_003);
            }
        }

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly private byte[] _TSCD_SUB_004;

        public byte TSCD_SUB_004
        {
            get
            {
                return BelritecEncoder.GetByte(_TSCD_SUB_004);
            }
        }

        /// <summary>
        /// 16 bytes, decoded one by one into a new array in the same way as FLDTYPE.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 16)]
        readonly private byte[] _GRIDCOLS;

        public byte[] GRIDCOLS
        {
            get
            {
                byte[] v = new byte[16];
                for (int i = 0; i < 16; i++)
                {
                    v[i] = BelritecEncoder.GetByte(_GRIDCOLS[i]);
                }
                return v;
            }
        }

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly private byte[] _HASREQUIREDFLDS;

        public byte HASREQUIREDFLDS
        {
            get
            {
                return BelritecEncoder.GetByte(_HASREQUIREDFLDS);
            }
        }

        /// <summary>
        /// 170 entries, the same slot count as FLDTYPE and the two-byte arrays.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 170)]
        readonly private byte[] _FLDREQGRP;

        public byte[] FLDREQGRP
        {
            get
            {
                byte[] v = new byte[170];
                for (int i = 0; i < 170; i++)
                {
                    v[i] = BelritecEncoder.GetByte(_FLDREQGRP[i]);
                }
                return v;
            }
        }

        /// <summary>
        /// Everything before this field takes 12923 bytes, and 3461 more bring the record to
        /// exactly 16384. Resizing any earlier field means adjusting this one to keep the total.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 3461)]
        readonly private byte[] _FILLER; //EBCDIC bytes

        public string FILLER
        {
            get {
                return BelritecEncoder.GetString(_FILLER);
            }
        }
    }

    /// <summary>
    /// Its two fields take 1 + 384 = 385 bytes, the size reserved for _HDRFLDS in
    /// ScreenRecordRawLegacy, so the two sizes must change together.
    /// </summary>
    public struct HEADERFIELDS : FixedLengthRecord
    {
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly private byte[] _HASHEADERFIELDS; //EBCDIC Byte

        public byte HASHEADERFIELDS
        {
            get
            {
                return BelritecEncoder.GetByte(_HASHEADERFIELDS);
            }
        }

        /// <summary>
        /// Six entries of 64 bytes each, 6 × 64 = 384.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 384)]
        readonly private byte[] _HDRFLD; //6 HEADERFIELD

        public HEADERFIELD[] HDRFLD
        {
            get
            {
                FixedLengthRecordIO<HEADERFIELD> fio = new FixedLengthRecordIO<HEADERFIELD>();
                HEADERFIELD[] v = new HEADERFIELD[6];
                for (int i = 0; i < 6; i++)
                {
                    // Entry i starts at i * 64, the size of one HEADERFIELD. Entry 5 starts at 320
                    // and ends at byte 383, the last byte of the 384-byte block.
                    v[i] = fio.Read(_HDRFLD, i * 64);
                }
                return v;
            }
        }
    }

    /// <summary>
    /// 1 + 63 = 64 bytes, which must match the stride used by HEADERFIELDS.HDRFLD.
    /// </summary>
    public struct HEADERFIELD : FixedLengthRecord
    {
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly private byte[] _FIELDNUMBER; //EBCDIC Byte

        public byte FIELDNUMBER
        {
            get
            {
                return BelritecEncoder.GetByte(_FIELDNUMBER);
            }
        }

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 63)]
        readonly private byte[] _FIELDDESCRIPTION; //EBCDIC Byte

        public string FIELDDESCRIPTION
        {
            // The 63-byte description is decoded as a whole by GetString on each access.
            get { return BelritecEncoder.GetString(_FIELDDESCRIPTION); }
        }
    }
}
