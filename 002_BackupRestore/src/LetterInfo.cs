/*
 * Builds, once per process, a static list of letter entries that pair a fixed file name with a
 * record number and a description. The static constructor seeds a dictionary keyed by record
 * number. If DESCR.LTR exists in the setup directory, it reads that file as consecutive 64-byte
 * records and gives record N's text to entry N. Otherwise each entry takes its own key as record
 * number and its file name as description. Only entries that received a description reach
 * LetterFilesAndDescriptions. DescriptionFileExists checks for the file again on every call.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace BackupRestore
{
    public static class LetterInfo
    {
        /// <summary>
        /// One letter entry; RecordNumber and Description stay at 0 and null until the static
        /// constructor assigns them, and entries whose Description is still null are left out of
        /// the public list.
        /// </summary>
        public class Info
        {
            public string FileName { get; set; }
            public int RecordNumber { get; set; }
            public string Description { get; set; }
        }

        /// <summary>
        /// Runs once, before the first access to any member of LetterInfo; an exception thrown
        /// here, such as from reading DESCR.LTR, surfaces as a TypeInitializationException and the
        /// class stays unusable for the rest of the process.
        /// </summary>
        static LetterInfo()
        {
            LetterFilesAndDescriptions = new List<Info>();
            // Keys are 1-based record positions in DESCR.LTR; gaps such as 11 to 18 or 29 to 30
            // mean those records are read but ignored, and adding a duplicate key would throw
            // during type initialization.
            Dictionary<int, Info> dicLetterFilesAndDescriptions = new Dictionary<int, Info>();

            // Key 1 takes its description from the first record, bytes 0 to 61 of the file.
            dicLetterFilesAndDescriptions.Add(1, new Info { FileName = "LTR_I_01" });
            dicLetterFilesAndDescriptions.Add(2, new Info { FileName = "LTR_I_02" });
            dicLetterFilesAndDescriptions.Add(3, new Info { FileName = "LTR_I_03" });
            dicLetterFilesAndDescriptions.Add(4, new Info { FileName = "LTR_I_04" });
            dicLetterFilesAndDescriptions.Add(5, new Info { FileName = "LTR_I_05" });
            dicLetterFilesAndDescriptions.Add(6, new Info { FileName = "LTR_I_06" });
            dicLetterFilesAndDescriptions.Add(7, new Info { FileName = "LTR_I_07" });
            dicLetterFilesAndDescriptions.Add(8, new Info { FileName = "LTR_I_08" });
            dicLetterFilesAndDescriptions.Add(9, new Info { FileName = "LTR_I_09" });
            dicLetterFilesAndDescriptions.Add(10, new Info { FileName = "LTR_I_10" });
            // Variant file names sharing a base start at key 19, whose record begins at offset (19
            // - 1) * 64 = 1152 and is decoded up to byte 1213.
            dicLetterFilesAndDescriptions.Add(19, new Info { FileName = "LTR_I_01.EXT" });
            dicLetterFilesAndDescriptions.Add(20, new Info { FileName = "LTR_I_01.AMD" });
            dicLetterFilesAndDescriptions.Add(21, new Info { FileName = "LTR_I_01.ES" });
            dicLetterFilesAndDescriptions.Add(22, new Info { FileName = "LTR_I_01.SCH" });
            dicLetterFilesAndDescriptions.Add(23, new Info { FileName = "LTR_I_01.REF" });
            dicLetterFilesAndDescriptions.Add(24, new Info { FileName = "LTR_I_01.LY" });
            dicLetterFilesAndDescriptions.Add(25, new Info { FileName = "LTR_I_01.TY" });
            dicLetterFilesAndDescriptions.Add(26, new Info { FileName = "LTR_I_01.CS" });
            dicLetterFilesAndDescriptions.Add(27, new Info { FileName = "LTR_I_01.EN" });
            dicLetterFilesAndDescriptions.Add(28, new Info { FileName = "LTR_I_01.EF" });
            dicLetterFilesAndDescriptions.Add(31, new Info { FileName = "LTR_C_01" });
            dicLetterFilesAndDescriptions.Add(32, new Info { FileName = "LTR_C_02" });
            dicLetterFilesAndDescriptions.Add(33, new Info { FileName = "LTR_C_03" });
            dicLetterFilesAndDescriptions.Add(34, new Info { FileName = "LTR_C_04" });
            dicLetterFilesAndDescriptions.Add(35, new Info { FileName = "LTR_C_05" });
            dicLetterFilesAndDescriptions.Add(49, new Info { FileName = "LTR_C_01.EXT" });
            dicLetterFilesAndDescriptions.Add(50, new Info { FileName = "LTR_C_01.AMD" });
            dicLetterFilesAndDescriptions.Add(51, new Info { FileName = "LTR_C_01.LY" });
            dicLetterFilesAndDescriptions.Add(52, new Info { FileName = "LTR_C_01.TY" });
            dicLetterFilesAndDescriptions.Add(53, new Info { FileName = "LTR_C_01.CS" });
            dicLetterFilesAndDescriptions.Add(54, new Info { FileName = "LTR_C_01.EN" });
            dicLetterFilesAndDescriptions.Add(55, new Info { FileName = "LTR_C_01.EF" });
            dicLetterFilesAndDescriptions.Add(61, new Info { FileName = "LTR_S_01" });
            dicLetterFilesAndDescriptions.Add(62, new Info { FileName = "LTR_S_02" });
            dicLetterFilesAndDescriptions.Add(63, new Info { FileName = "LTR_S_03" });
            dicLetterFilesAndDescriptions.Add(64, new Info { FileName = "LTR_S_04" });
            dicLetterFilesAndDescriptions.Add(65, new Info { FileName = "LTR_S_05" });
            dicLetterFilesAndDescriptions.Add(79, new Info { FileName = "LTR_S_01.EXT" });
            dicLetterFilesAndDescriptions.Add(80, new Info { FileName = "LTR_S_01.AMD" });
            dicLetterFilesAndDescriptions.Add(81, new Info { FileName = "LTR_S_01.K1" });
            dicLetterFilesAndDescriptions.Add(82, new Info { FileName = "LTR_S_02.K1" });
            dicLetterFilesAndDescriptions.Add(83, new Info { FileName = "LTR_S_01.LY" });
            dicLetterFilesAndDescriptions.Add(84, new Info { FileName = "LTR_S_01.TY" });
            dicLetterFilesAndDescriptions.Add(85, new Info { FileName = "LTR_S_01.CS" });
            dicLetterFilesAndDescriptions.Add(86, new Info { FileName = "LTR_S_01.EN" });
            dicLetterFilesAndDescriptions.Add(87, new Info { FileName = "LTR_S_01.EF" });
            dicLetterFilesAndDescriptions.Add(91, new Info { FileName = "LTR_P_01" });
            dicLetterFilesAndDescriptions.Add(92, new Info { FileName = "LTR_P_02" });
            dicLetterFilesAndDescriptions.Add(93, new Info { FileName = "LTR_P_03" });
            dicLetterFilesAndDescriptions.Add(94, new Info { FileName = "LTR_P_04" });
            dicLetterFilesAndDescriptions.Add(95, new Info { FileName = "LTR_P_05" });
            dicLetterFilesAndDescriptions.Add(109, new Info { FileName = "LTR_P_01.EXT" });
            dicLetterFilesAndDescriptions.Add(110, new Info { FileName = "LTR_P_01.AMD" });
            dicLetterFilesAndDescriptions.Add(111, new Info { FileName = "LTR_P_01.K1" });
            dicLetterFilesAndDescriptions.Add(112, new Info { FileName = "LTR_P_02.K1" });
            dicLetterFilesAndDescriptions.Add(113, new Info { FileName = "LTR_P_01.LY" });
            dicLetterFilesAndDescriptions.Add(114, new Info { FileName = "LTR_P_01.TY" });
            dicLetterFilesAndDescriptions.Add(115, new Info { FileName = "LTR_P_01.CS" });
            dicLetterFilesAndDescriptions.Add(116, new Info { FileName = "LTR_P_01.EN" });
            dicLetterFilesAndDescriptions.Add(117, new Info { FileName = "LTR_P_01.EF" });
            dicLetterFilesAndDescriptions.Add(121, new Info { FileName = "LTR_F_01" });
            dicLetterFilesAndDescriptions.Add(122, new Info { FileName = "LTR_F_02" });
            dicLetterFilesAndDescriptions.Add(123, new Info { FileName = "LTR_F_03" });
            dicLetterFilesAndDescriptions.Add(124, new Info { FileName = "LTR_F_04" });
            dicLetterFilesAndDescriptions.Add(125, new Info { FileName = "LTR_F_05" });
            dicLetterFilesAndDescriptions.Add(139, new Info { FileName = "LTR_F_01.EXT" });
            dicLetterFilesAndDescriptions.Add(140, new Info { FileName = "LTR_F_01.AMD" });
            dicLetterFilesAndDescriptions.Add(141, new Info { FileName = "LTR_F_01.K1" });
            dicLetterFilesAndDescriptions.Add(142, new Info { FileName = "LTR_F_02.K1" });
            dicLetterFilesAndDescriptions.Add(143, new Info { FileName = "LTR_F_01.LY" });
            dicLetterFilesAndDescriptions.Add(144, new Info { FileName = "LTR_F_01.TY" });
            dicLetterFilesAndDescriptions.Add(145, new Info { FileName = "LTR_F_01.CS" });
            dicLetterFilesAndDescriptions.Add(146, new Info { FileName = "LTR_F_01.EN" });
            dicLetterFilesAndDescriptions.Add(147, new Info { FileName = "LTR_F_01.EF" });
            dicLetterFilesAndDescriptions.Add(148, new Info { FileName = "LTR_F_01.GR" });
            dicLetterFilesAndDescriptions.Add(151, new Info { FileName = "LTR_T_01" });
            dicLetterFilesAndDescriptions.Add(152, new Info { FileName = "LTR_T_02" });
            dicLetterFilesAndDescriptions.Add(153, new Info { FileName = "LTR_T_03" });
            dicLetterFilesAndDescriptions.Add(154, new Info { FileName = "LTR_T_04" });
            dicLetterFilesAndDescriptions.Add(155, new Info { FileName = "LTR_T_05" });
            dicLetterFilesAndDescriptions.Add(169, new Info { FileName = "LTR_T_01.EXT" });
            dicLetterFilesAndDescriptions.Add(170, new Info { FileName = "LTR_T_01.AMD" });
            dicLetterFilesAndDescriptions.Add(171, new Info { FileName = "LTR_T_01.LY" });
            dicLetterFilesAndDescriptions.Add(172, new Info { FileName = "LTR_T_01.TY" });
            dicLetterFilesAndDescriptions.Add(173, new Info { FileName = "LTR_T_01.CS" });
            dicLetterFilesAndDescriptions.Add(174, new Info { FileName = "LTR_T_01.EN" });
            dicLetterFilesAndDescriptions.Add(175, new Info { FileName = "LTR_T_01.EF" });
            dicLetterFilesAndDescriptions.Add(181, new Info { FileName = "LTR_E_01" });
            dicLetterFilesAndDescriptions.Add(182, new Info { FileName = "LTR_E_02" });
            dicLetterFilesAndDescriptions.Add(183, new Info { FileName = "LTR_E_03" });
            dicLetterFilesAndDescriptions.Add(184, new Info { FileName = "LTR_E_04" });
            dicLetterFilesAndDescriptions.Add(185, new Info { FileName = "LTR_E_05" });
            dicLetterFilesAndDescriptions.Add(186, new Info { FileName = "LTR_E_06" });
            dicLetterFilesAndDescriptions.Add(189, new Info { FileName = "LTR_E_01.EXT" });
            dicLetterFilesAndDescriptions.Add(190, new Info { FileName = "LTR_E_01.AMD" });
            dicLetterFilesAndDescriptions.Add(191, new Info { FileName = "LTR_E_01.CS" });
            dicLetterFilesAndDescriptions.Add(192, new Info { FileName = "LTR_E_01.EN" });
            dicLetterFilesAndDescriptions.Add(193, new Info { FileName = "LTR_E_02.EN" });
            dicLetterFilesAndDescriptions.Add(194, new Info { FileName = "LTR_E_01.EF" });
            // Keys from 211 onward do not follow the LTR_<letter>_<nn> naming of the earlier
            // groups.
            dicLetterFilesAndDescriptions.Add(211, new Info { FileName = "LTR_PRIV" });
            dicLetterFilesAndDescriptions.Add(212, new Info { FileName = "LTR_LH" });
            dicLetterFilesAndDescriptions.Add(213, new Info { FileName = "LTR_FT" });
            dicLetterFilesAndDescriptions.Add(214, new Info { FileName = "BILL_01" });
            // Key 215 is the highest, so its record starts at offset 214 * 64 = 13696; a shorter
            // file leaves this entry, and any other key past the last record, without a
            // description, and it is dropped from the list.
            dicLetterFilesAndDescriptions.Add(215, new Info { FileName = "BILL_02" });


            // The same path is built again in DescriptionFileExists, so the file name must be
            // changed in both places.
            string sFilePath = System.IO.Path.Combine(CommonOperations.GetSetupFileDirectory(), "DESCR.LTR");
            if (System.IO.File.Exists(sFilePath))
            {
                // The whole file is loaded into memory at once; records are then sliced from this
                // array rather than read from the stream.
                byte[] btDescrLtr = System.IO.File.ReadAllBytes(sFilePath);

                // Each record takes 64 bytes, but only its first 62 bytes are decoded, so the last
                // two bytes of every record never reach a description.
                for (int iOffSet = 0; iOffSet < btDescrLtr.Length; iOffSet += 64)
                {
                    // If the file length is not a multiple of 64, the final partial record is read
                    // only up to the end of the file.
                    string sFields = System.Text.Encoding.ASCII.GetString(btDescrLtr, iOffSet, Math.Min(62, btDescrLtr.Length - iOffSet)).Trim();
                    // Offset 0 gives record 1 and offset 64 gives record 2, which matches the
                    // 1-based dictionary keys.
                    int iRecordNumber = (iOffSet / 64) + 1;
                    Info infoLetterFilesAndDescriptions = null;
                    // Records whose number has no key are skipped, so extra records in the file
                    // have no effect.
                    if (dicLetterFilesAndDescriptions.TryGetValue(iRecordNumber, out infoLetterFilesAndDescriptions))
                    {
                        // RecordNumber is set only for keys that match a record, so it always
                        // equals the entry's dictionary key.
                        infoLetterFilesAndDescriptions.RecordNumber = iRecordNumber;
                        // A blank record trims to an empty string, which is not null, so that
                        // entry stays in the list with an empty description.
                        infoLetterFilesAndDescriptions.Description = sFields;
                    }
                }
            }
            else
            {
                // Without the file, every seeded entry gets a description, so all of them appear
                // in the list.
                foreach (KeyValuePair<int, Info> kvp in dicLetterFilesAndDescriptions)
                {
                    kvp.Value.RecordNumber = kvp.Key;
                    // The file name is used as the description, so a list shown to the user still
                    // has readable text in each row.
                    kvp.Value.Description = kvp.Value.FileName;
                }
            }

            // Entries left with a null description are filtered out here; no sort is applied, so
            // the order is whatever Dictionary.Values yields.
            LetterFilesAndDescriptions.AddRange(dicLetterFilesAndDescriptions.Values.Where(f => f.Description != null));
        }
        /// <summary>
        /// Callers receive the same List instance, so anything they add, remove or change in it is
        /// seen by every other reader for the rest of the process.
        /// </summary>
        public static List<Info> LetterFilesAndDescriptions { get; private set; }

        public static bool DescriptionFileExists
        {
            get
            {
                // The check runs at call time, so its result can differ from what the static
                // constructor saw; the first access also runs that constructor and therefore reads
                // the file.
                return System.IO.File.Exists(System.IO.Path.Combine(CommonOperations.GetSetupFileDirectory(), "DESCR.LTR"));
            }
        }
    }
}
