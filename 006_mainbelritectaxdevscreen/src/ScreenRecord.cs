/*
 * Turns a raw fixed-size screen record, in either the current ScreenRecordRaw layout or the legacy
 * layout, into a ScreenRecord holding 170 field-slot entries and a list of bilingual labels. The
 * raw structs keep every field as marshalled byte arrays, and their getters decode those bytes
 * through BelritecEncoder on each access, with nothing cached. The constructor picks the layout by
 * runtime type and copies TEXTMAX and FLDTYPE for each of the 170 slots into DataLocationInfo
 * objects. It then walks SCREENIMAGE as packed header, English bytes and Spanish bytes, stopping
 * at a space or zero byte where a header would start. Header fields nest in the same way: HDRFLDS
 * decodes to HEADERFIELDS, which holds six 64-byte HEADERFIELD entries.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Runtime.InteropServices;
using main.belritec.taxdev.screen.legacy;

namespace main.belritec.taxdev.screen
{
    /// <summary>
    /// One entry per field slot, pairing the slot's TEXTMAX value with its FLDTYPE byte, both
    /// copied from the raw record at the same index.
    /// </summary>
    public class DataLocationInfo
    {
        public Int16 TextMax { get; private set; }

        public byte FldType { get; private set; }

        public DataLocationInfo(Int16 textMax, byte fldType)
        {
            TextMax = textMax;
            FldType = fldType;
        }
    }

    public class ScreenRecord<T>
    {
        public string SourceFileName { get; private set; }

        public DataLocationInfo[] DataLocationInfos { get; private set; }

        public List<ZaldetecLabel> Labels { get; private set; }

        /// <summary>
        /// A ScreenRecordRaw goes to the current parser, and anything else goes to the legacy
        /// parser as a ScreenRecordRawLegacy. The 170-slot array must exist before either parser
        /// runs, because both fill it by index.
        /// </summary>
        public ScreenRecord (T obj)
        {
            DataLocationInfos = new DataLocationInfo[170];

            if (obj is ScreenRecordRaw)
            {
                // The is check above guarantees the nullable has a value here, so
                // GetValueOrDefault in the parser returns the real record.
                var unboxed = obj as ScreenRecordRaw?;

                MakeScreenRecord(unboxed);
            }
            else
            {
                var unboxed = obj as ScreenRecordRawLegacy?;

                MakeScreenRecord(unboxed);
            }
        }

        private void MakeScreenRecord(ScreenRecordRaw? raw)
        {
            Labels = new List<ZaldetecLabel>();

            var unboxedValue = raw.GetValueOrDefault();
        
            //store data objects
            for(int x = 0; x < 170; x++)
            {
                // TEXTMAX and FLDTYPE each build a new 170-element array on every access, so each
                // pass of this loop decodes both arrays in full before taking element x.
                DataLocationInfos[x] = new DataLocationInfo(unboxedValue.TEXTMAX[x], unboxedValue.FLDTYPE[x]);
            }

            int i = 0;
            var headerInfo = new FixedLengthRecordIO<LabelHeader>();
            // SCREENIMAGE holds repeated header, English bytes and Spanish bytes with no gaps.
            // Example: a header at 0 with DATALEN 5 and SPANISHDATALEN 6 puts the English bytes at
            // 16–20, the Spanish bytes at 21–26 and the next header at 27.
            while (i < unboxedValue.SCREENIMAGE.Length)
            {
                //Just out of caution, let's read until we see a space or end of file character.
                if (unboxedValue.SCREENIMAGE[i] == 32 || unboxedValue.SCREENIMAGE[i] == 0)
                {
                    return;
                }

                //read and store the labels
                LabelHeader info = headerInfo.Read(unboxedValue.SCREENIMAGE, i);
                
                // The Read call above throws ArgumentException when fewer than 16 bytes remain
                // after i. This step then moves the index past the header to the first English
                // caption byte.
                i += Marshal.SizeOf(typeof(LabelHeader));
                // A negative DATALEN or SPANISHDATALEN makes these allocations throw
                // OverflowException. Lengths that run past the 10240-byte image make Array.Copy
                // throw. Either way a malformed image fails the whole constructor.
                byte[] engLabel = new byte[info.DATALEN];
                byte[] spaLabel = new byte[info.SPANISHDATALEN];
                Array.Copy(unboxedValue.SCREENIMAGE, i, engLabel, 0, engLabel.Length);
                i += engLabel.Length;
                Array.Copy(unboxedValue.SCREENIMAGE, i, spaLabel, 0, spaLabel.Length);
                i += spaLabel.Length;

                // Captions are decoded byte for byte with no trimming, so any spaces or zeros
                // inside the counted bytes stay in the caption text.
                string eng = BelritecEncoder.GetString(engLabel);
                string spa = BelritecEncoder.GetString(spaLabel);

                Labels.Add(new ZaldetecLabel(eng, spa));
            }
        }

        /// <summary>
        /// Follows the same walk as the current parser but uses the 15-byte LabelHeaderLegacy. Here
        /// Labels is created after the slot loop, which is harmless because nothing reads it in
        /// between.
        /// </summary>
        private void MakeScreenRecord(ScreenRecordRawLegacy? raw)
        {
            var unboxedValue = raw.GetValueOrDefault();

            //store data objects
            for (int x = 0; x < 170; x++)
            {
                DataLocationInfos[x] = new DataLocationInfo(unboxedValue.TEXTMAX[x], unboxedValue.FLDTYPE[x]);
            }

            //iterate over all the labels and store them
            Labels = new List<ZaldetecLabel>();

            int i = 0;
            var headerInfo = new FixedLengthRecordIO<LabelHeaderLegacy>();
            while (i < unboxedValue.SCREENIMAGE.Length)
            {
                //Just out of caution, let's read until we see a space or end of file character.
                if (unboxedValue.SCREENIMAGE[i] == 32 || unboxedValue.SCREENIMAGE[i] == 0)
                {
                    return;
                }

                //read and store the labels
                LabelHeaderLegacy info = headerInfo.Read(unboxedValue.SCREENIMAGE, i);

                // The index advances by 15 here; advancing by LabelHeader's 16 would skip the
                // first English byte of every legacy label and misalign every later header.
                i += Marshal.SizeOf(typeof(LabelHeaderLegacy));
                byte[] engLabel = new byte[info.DATALEN];
                byte[] spaLabel = new byte[info.SPANISHDATALEN];
                Array.Copy(unboxedValue.SCREENIMAGE, i, engLabel, 0, engLabel.Length);
                i += engLabel.Length;
                Array.Copy(unboxedValue.SCREENIMAGE, i, spaLabel, 0, spaLabel.Length);
                i += spaLabel.Length;

                string eng = BelritecEncoder.GetString(engLabel);
                string spa = BelritecEncoder.GetString(spaLabel);

                Labels.Add(new ZaldetecLabel(eng, spa));
            }
        }
    }

    /// <summary>
    /// The field order and SizeConst values fix the byte layout, and the sizes add up to 16384
    /// bytes. SCREENIMAGE starts at byte 2102 and HDRFLDS at byte 12342. Changing any size shifts
    /// every field after it.
    /// </summary>
    public struct ScreenRecordRaw : FixedLengthRecord
    {
        /// <summary>
        /// Each of the five 340-byte arrays holds 170 two-byte values, one per field slot, while
        /// FLDTYPE, CTLTYPE, FLDREQGRP and FLDCAPGRP hold one byte per slot.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 340)]
        readonly byte[] _NLEFT;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 340)]
        readonly byte[] _NTOP;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 340)]
        readonly byte[] _NWIDTH;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 340)]
        readonly byte[] _NHEIGHT;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 340)]
        readonly byte[] _TEXTMAX;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 170)]
        readonly byte[] _FLDTYPE;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 170)]
        readonly byte[] _CTLTYPE;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        readonly byte[] _PGUP;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        readonly byte[] _PGDN;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        readonly byte[] _MULT;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        readonly byte[] _WNDSTYLE;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 54)]
        readonly byte[] _SCREENTITLE;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 10240)]
        readonly byte[] _SCREENIMAGE;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 385)]
        readonly byte[] _HDRFLDS;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly byte[] _TABBEDSCREEN;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly byte[] _TABINDEX;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly byte[] _TSCD_001;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly byte[] _TSCD_002;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly byte[] _ISGRIDSCREEN;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly byte[] _TSCD_SUB_001;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly byte[] _TSCD_SUB_002;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly byte[] _TSCD_SUB_003;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly byte[] _TSCD_SUB_004;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 16)]
        readonly byte[] _GRIDCOLS;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly byte[] _HASREQUIREDFLDS;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 170)]
        readonly byte[] _FLDREQGRP;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 170)]
        readonly byte[] _FLDCAPGRP;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 3291)]
        readonly byte[] _FILLER;
        
        /// <summary>
        /// Every get allocates and decodes a new 170-element array, so keep the result when reading
        /// many slots instead of indexing the property again each time.
        /// </summary>
        public Int16[] NLEFT {
            get {
                // Each array is 170 elements long. Byte values get copied into
                // sets of 2.
                Int16[] conv = new Int16[170];
                //Each value is two bytes.
                for (int i = 0; i < 170; i++)
                {
                    byte[] x = new byte[2];
                    // Slot i uses bytes 2i and 2i+1, so slot 3 reads bytes 6 and 7. They are
                    // decoded in the byte order of the machine running the code.
                    Array.Copy(_NLEFT, i * 2, x, 0, 2);
                    conv[i] = BelritecEncoder.GetTwosComplementInt16(x);
                }
                return conv;
            }
        }

        public Int16[] NTOP
        {
            get
            {
                // See comment above.
                Int16[] conv = new Int16[170];
                //Each value is two bytes.
                for (int i = 0; i < 170; i++)
                {
                    byte[] x = new byte[2];
                    Array.Copy(_NTOP, i * 2, x, 0, 2);
                    conv[i] = BelritecEncoder.GetTwosComplementInt16(x);
                }
                return conv;
            }
        }

        public Int16[] NWIDTH
        {
            get
            {
                // See comment above.
                Int16[] conv = new Int16[170];
                //Each value is two bytes.
                for (int i = 0; i < 170; i++)
                {
                    byte[] x = new byte[2];
                    Array.Copy(_NWIDTH, i * 2, x, 0, 2);
                    conv[i] = BelritecEncoder.GetTwosComplementInt16(x);
                }
                return conv;
            }
        }

        public Int16[] NHEIGHT
        {
            get
            {
                // See comment above.
                Int16[] conv = new Int16[170];
                //Each value is two bytes.
                for (int i = 0; i < 170; i++)
                {
                    byte[] x = new byte[2];
                    Array.Copy(_NHEIGHT, i * 2, x, 0, 2);
                    conv[i] = BelritecEncoder.GetTwosComplementInt16(x);
                }
                return conv;
            }
        }

        public Int16[] TEXTMAX
        {
            get
            {
                // See comment above.
                Int16[] conv = new Int16[170];
                //Each value is two bytes.
                for (int i = 0; i < 170; i++)
                {
                    byte[] x = new byte[2];
                    Array.Copy(_TEXTMAX, i * 2, x, 0, 2);
                    conv[i] = BelritecEncoder.GetTwosComplementInt16(x);
                }
                return conv;
            }
        }

        public byte[] FLDTYPE
        {
            get
            {
                // The 170 bytes are copied one by one into a new array, so writing to the result
                // does not change the record.
                byte[] rtn = new byte[170];
                for (int i = 0; i < 170; i++)
                {
                    rtn[i] = BelritecEncoder.GetByte(_FLDTYPE[i]);
                }
                return rtn;
            }
        }


        public byte[] CTLTYPE
        {
            get
            {
                byte[] rtn = new byte[170];
                for (int i = 0; i < 170; i++)
                {
                    rtn[i] = BelritecEncoder.GetByte(_CTLTYPE[i]);
                }
                return rtn;
            }
        }

        public Int16 PGUP
        {
            get { return BelritecEncoder.GetTwosComplementInt16(_PGUP); }
        }

        public Int16 PGDN
        {
            get { return BelritecEncoder.GetTwosComplementInt16(_PGDN); }
        }

        public Int16 MULT
        {
            get { return BelritecEncoder.GetTwosComplementInt16(_MULT); }
        }

        public Int16 WNDSTYLE
        {
            get { return BelritecEncoder.GetTwosComplementInt16(_WNDSTYLE); }
        }

        public string SCREENTITLE
        {
            get { return BelritecEncoder.GetString(_SCREENTITLE); }
        }

        public byte[] SCREENIMAGE
        {
            // This returns the record's own array, not a copy, so a caller that writes to it
            // changes what later reads see, including the label walk.
            get { return _SCREENIMAGE; }
        }

        public HEADERFIELDS HDRFLDS
        {
            get{
                // The 385 bytes form one HEADERFIELDS record, a 1-byte flag plus six 64-byte
                // entries, which is decoded anew on every get.
                FixedLengthRecordIO<HEADERFIELDS> iorec = new FixedLengthRecordIO<HEADERFIELDS>();
                return iorec.Read (_HDRFLDS, 0);
            }
        }

        public byte TABBEDSCREEN
        {
            get { return BelritecEncoder.GetByte(_TABBEDSCREEN); }
        }
        
        public byte TABINDEX
        {
            get { return BelritecEncoder.GetByte(_TABINDEX); }
        }
        
        public byte TSCD_001
        {
            get { return BelritecEncoder.GetByte(_TSCD_001); }
        }
        
        public byte TSCD_002
        {
            get { return BelritecEncoder.GetByte(_TSCD_002); }
        }

        public byte ISGRIDSCREEN
        {
            get { return BelritecEncoder.GetByte(_ISGRIDSCREEN); }
        }

        public byte TSCD_SUB_001
        {
            get { return BelritecEncoder.GetByte(_TSCD_SUB_001); }
        }

        public byte TSCD_SUB_002
        {
            get { return BelritecEncoder.GetByte(_TSCD_SUB_002); }
        }

        public byte TSCD_SUB_003
        {
            get { return BelritecEncoder.GetByte(_TSCD_SUB_003); }
        }

        public byte TSCD_SUB_004
        {
            get { return BelritecEncoder.GetByte(_TSCD_SUB_004); }
        }

        public byte[] GRIDCOLS
        {
            // The 16 single-byte values are returned in a new array on each get.
            get { 
                byte[] rtn = new byte[16];
                for(int i = 0; i < 16; i++)
                {
                    rtn[i] = BelritecEncoder.GetByte(_GRIDCOLS[i]);
                }
                return rtn;
            }
        }

        public byte HASREQUIREDFLDS
        {
            get { return BelritecEncoder.GetByte(_HASREQUIREDFLDS); }
        }

        public byte[] FLDREQGRP
        {
            get {
                byte[] rtn = new byte[170];
                for (int i = 0; i < 170; i++)
                {
                    rtn[i] = BelritecEncoder.GetByte(_FLDREQGRP[i]);
                }
                return rtn;
            }
        }

        public byte[] FLDCAPGRP
        {
            get {
                byte[] rtn = new byte[170];
                for(int i = 0; i < 170; i++)
                {
                    rtn[i] = BelritecEncoder.GetByte(_FLDCAPGRP[i]);
                }
                return rtn;
            }
        }

        public string FILLER
        {
            // These 3291 bytes bring the record to 16384 bytes in total and are decoded as ASCII
            // without trimming.
            get { return BelritecEncoder.GetString(_FILLER); }
        }
    }

    public struct HEADERFIELDS : FixedLengthRecord
    {
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly byte[] _HASHEADERFIELDS;

        /// <summary>
        /// Six HEADERFIELD entries of 64 bytes each, stored back to back.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 6 * 64)]
        readonly byte[] _HDRFLD;

        public byte HASHEADERFIELDS 
        {
            get { return BelritecEncoder.GetByte(_HASHEADERFIELDS); } 
        }

        public HEADERFIELD[] HDRFLD
        { 
            get {
                FixedLengthRecordIO<HEADERFIELD> iorec = new FixedLengthRecordIO<HEADERFIELD>();
                HEADERFIELD[] rtn = new HEADERFIELD[6];
                for(int i = 0; i < 6; i++)
                {
                    // Entry i starts at byte i*64, so entry 5 covers bytes 320–383 of the 384-byte
                    // array.
                    rtn[i] = iorec.Read (_HDRFLD, i*64);
                }
                return rtn;
            }
        }
    }

    /// <summary>
    /// The layout is 64 bytes: a one-byte field number followed by a 63-byte ASCII description.
    /// </summary>
    public struct HEADERFIELD: FixedLengthRecord
    {
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
        readonly byte[] _FIELDNUMBER;
        
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 63)]
        readonly byte[] _FIELDDESCRIPTION;

        public byte FIELDNUMBER
        {
            get { return BelritecEncoder.GetByte(_FIELDNUMBER); }
        }
        
        public string FIELDDESCRIPTION
        {
            // All 63 bytes are decoded with no trimming, so a shorter description keeps whatever
            // trailing bytes the record holds.
            get { return BelritecEncoder.GetString(_FIELDDESCRIPTION); }
        }
    }
}
