/*
 * Turns one raw screen record, in the new or legacy layout, into per-field data settings and a
 * list of caption pairs. The constructor picks the layout by the runtime type of obj.
 * MakeScreenRecord then copies 170 entries of TEXTMAX, FLDTYPE and FLDREQGRP into
 * DataLocationInfos and walks SCREENIMAGE as a chain of header, first caption and second caption.
 * The two MakeScreenRecord overloads differ only in the header struct and its size.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Runtime.InteropServices;
using main.belritec.taxdev.screen.legacy;


namespace main.belritec.taxdev.screen
{
    /// <summary>
    /// Holds one field's entries from the raw record's TEXTMAX, FLDTYPE and FLDREQGRP arrays; the
    /// values are set once, in the constructor.
    /// </summary>
    public class DataLocationInfo
    {
        public Int16 TextMax { get; private set; }
        public byte FldType { get; private set; }
        public Int16 ReqFldGrp { get; private set; }

        public DataLocationInfo(Int16 textMax, byte fldType, Int16 reqFldGrp)
        {
            this.TextMax = textMax;
            this.FldType = fldType;
            this.ReqFldGrp = reqFldGrp;
        }
    }

    public class ScreenRecord<T>
    {
        public string SourceFileName { get; private set; }
        public DataLocationInfo[] DataLocationInfos { get; private set; }
        public List<ZaldetecLabel> Labels { get; private set; }

        public ScreenRecord(T obj)
        {
            this.DataLocationInfos = new DataLocationInfo[170];

            // Any obj that is not a ScreenRecordRaw takes the legacy path.
            if ((object)obj is ScreenRecordRaw)
            {
                this.MakeScreenRecord((object)obj as ScreenRecordRaw?);
            }
            else
            {
                this.MakeScreenRecord((object)obj as ScreenRecordRawLegacy?);
            }
        }

        private void MakeScreenRecord(ScreenRecordRaw? raw)
        {
            this.Labels = new List<ZaldetecLabel>();
            ScreenRecordRaw isr = raw ?? new ScreenRecordRaw();

            for (int i = 0; i < 170; i++)
            {
                // Each property access on isr decodes a fresh 170-entry array, and the FLDREQGRP
                // byte widens to Int16.
                this.DataLocationInfos[i] = new DataLocationInfo(isr.TEXTMAX[i], isr.FLDTYPE[i], isr.FLDREQGRP[i]);
            }

            int j = 0;
            FixedLengthRecordIO<LabelHeader> labelHeaderIO = new FixedLengthRecordIO<LabelHeader>();
            while (j < isr.SCREENIMAGE.Length)
            {
                // A space or zero byte where a header would start ends the chain, as does reaching
                // the end of the 10240-byte image.
                if (isr.SCREENIMAGE[j] == 32 || isr.SCREENIMAGE[j] == 0) { break; };
                // Throws ArgumentException when fewer than 16 bytes remain after j.
                LabelHeader? header = labelHeaderIO.Read(isr.SCREENIMAGE, j);
                // Example: a header at j = 0 with DATALEN 5 and SPANISHDATALEN 6 puts the first
                // caption at bytes 16 to 20, the second at 21 to 26, and the next header at 27.
                j += Marshal.SizeOf(typeof(LabelHeader));

                byte[] labelBytes = new byte[header.Value.DATALEN];
                byte[] spanishBytes = new byte[header.Value.SPANISHDATALEN];

                // Array.Copy throws if a caption runs past the end of the image.
                Array.Copy(isr.SCREENIMAGE, j, labelBytes, 0, labelBytes.Length);
                j += labelBytes.Length;

                Array.Copy(isr.SCREENIMAGE, j, spanishBytes, 0, spanishBytes.Length);
                j += spanishBytes.Length;


                string label = BelritecEncoder.GetString(labelBytes);
                string spanish = BelritecEncoder.GetString(spanishBytes);

                this.Labels.Add(new ZaldetecLabel(label, spanish));
            }
        }

        private void MakeScreenRecord(ScreenRecordRawLegacy? raw)
        {
            var isr = raw ?? new ScreenRecordRawLegacy();

            for (int i = 0; i < 170; i++)
            {
                this.DataLocationInfos[i] = new DataLocationInfo(isr.TEXTMAX[i], isr.FLDTYPE[i], isr.FLDREQGRP[i]);
            }

            this.Labels = new List<ZaldetecLabel>();

            int j = 0;
            FixedLengthRecordIO<LabelHeaderLegacy> labelHeaderIO = new FixedLengthRecordIO<LabelHeaderLegacy>();
            while (j < isr.SCREENIMAGE.Length)
            {
                if (isr.SCREENIMAGE[j] == 32 || isr.SCREENIMAGE[j] == 0) { break; };
                LabelHeaderLegacy? header = labelHeaderIO.Read(isr.SCREENIMAGE, j);
                j += Marshal.SizeOf(typeof(LabelHeaderLegacy));

                byte[] labelBytes = new byte[header.Value.DATALEN];
                byte[] spanishBytes = new byte[header.Value.SPANISHDATALEN];

                Array.Copy(isr.SCREENIMAGE, j, labelBytes, 0, labelBytes.Length);
                j += labelBytes.Length;

                Array.Copy(isr.SCREENIMAGE, j, spanishBytes, 0, spanishBytes.Length);
                j += spanishBytes.Length;


                string label = BelritecEncoder.GetString(labelBytes);
                string spanish = BelritecEncoder.GetString(spanishBytes);

                this.Labels.Add(new ZaldetecLabel(label, spanish));
            }
        }
    }
}
