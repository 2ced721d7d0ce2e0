/*
 * Reads and writes pricing tables either as XML, through one shared XmlSerializer, or as a binary
 * file of fixed 152-byte records. Both loaders finish with populateInternalElements, so rows
 * arrive numbered from 1 with blank counts set to "0". The row helpers move, append and remove
 * rows, and removal closes the gaps in num and the order fields. savePricing pauses the one static
 * FileSystemWatcher during its write and resumes it afterwards, so the program's own saves don't
 * raise its handler. buildBinaryFiles chains loadPricing, cleanForBuild and savePricingUDT over a
 * folder and feeds each table into an UpdateMapper that produces the map files.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using System.Linq;
using System.Text.RegularExpressions;

namespace BridaVia.TaxDev.Files.Pricing
{
    public static class PricingTools
    {
        /// <summary>
        /// Created on first use by loadPricing or savePricing, then reused for every later call.
        /// </summary>
        static XmlSerializer serializer;
        /// <summary>
        /// The single active watcher: newWatcher replaces it, and savePricing pauses and resumes it
        /// around its own write.
        /// </summary>
        static FileSystemWatcher watcher;

        /// <summary>
        /// Moves the record at index from to index to, shifting the records between them one place
        /// toward from. With [A,B,C,D], from 1 and to 3, B is held while C and D shift down, giving
        /// [A,C,D,B]; from 3 and to 1 gives [A,D,B,C]. Both indices must lie inside the array, and
        /// num is not touched.
        /// </summary>
        public static void moveRecord(pricingForm[] forms, int from, int to)
        {
            if (!from.Equals(to))
            {
                pricingForm temp = forms[from];

                if (from < to)
                {
                    for (int x = from; x < to; x++)
                    {
                        forms[x] = forms[x + 1];
                    }
                }
                else
                {
                    for (int x = from; x > to; x--)
                    {
                        forms[x] = forms[x - 1];
                    }
                }

                forms[to] = temp;
            }
        }

        /// <summary>
        /// Deserializes an XML pricing file, then numbers the rows and fills blank copy fields, so
        /// callers get the same shape as from loadPricingUDT.
        /// </summary>
        public static pricing loadPricing(String filePath)
        {
            if (serializer == null)
                serializer = new XmlSerializer(typeof(pricing));

            pricing pricingData;

            StreamReader reader = new StreamReader(filePath);
            pricingData = (pricing)serializer.Deserialize(reader);
            reader.Close();

            populateInternalElements(pricingData);
            return pricingData;

        }

        /// <summary>
        /// Numbers the rows 1, 2, 3 in list order and replaces an empty pages or copy count with
        /// "0". fastcopy is left as it is.
        /// </summary>
        static void populateInternalElements(pricing pricingData)
        {
            int position = 1;

            foreach (pricingForm form in pricingData.form)
            {
                //Internal element just line numbers for a grid element.
                form.num = position++;

                if (form.pages.Equals(""))
                    form.pages = "0";
                if (form.signcopy.Equals(""))
                    form.signcopy = "0";
                if (form.estcopy.Equals(""))
                    form.estcopy = "0";
                if (form.clientcopy.Equals(""))
                    form.clientcopy = "0";
                if (form.prepcopy.Equals(""))
                    form.prepcopy = "0";
                if (form.fedcopy.Equals(""))
                    form.fedcopy = "0";
                if (form.statecopy.Equals(""))
                    form.statecopy = "0";
                if (form.k1copy.Equals(""))
                    form.k1copy = "0";
            }
        }

        /// <summary>
        /// Writes the table back as XML; a null table writes nothing.
        /// </summary>
        public static void savePricing(String filePath, pricing pricingData)
        {
            if (pricingData != null)
            {
                // Paused first so this write doesn't raise the Changed handler that newWatcher
                // hooked up.
                pauseWatcher();

                XmlDocument file = new XmlDocument();

                if (serializer == null)
                    serializer = new XmlSerializer(typeof(pricing));

                // An empty prefix and namespace pair keeps the serializer from adding xsi and xsd
                // namespace declarations to the root element.
                XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
                ns.Add("", "");

                // Serialized into memory, rewound, and loaded into an XmlDocument, which then
                // writes the file at filePath.
                using (MemoryStream stream = new MemoryStream())
                {
                    serializer.Serialize(stream, pricingData, ns);
                    stream.Position = 0;
                    file.Load(stream);
                    file.Save(filePath);
                    stream.Close();
                }

                resumeWatcher();
            }
        }

        /// <summary>
        /// Reads the binary file as back-to-back records of 152 bytes each, in the field order that
        /// savePricingUDT writes. Numbers use the machine's byte order through BitConverter. If the
        /// file length isn't a multiple of 152, the last record's reads run past the end and throw.
        /// </summary>
        public static pricing loadPricingUDT(String filePath)
        {
            pricing pricingData = new pricing
            {
                form = new List<pricingForm>()
            };

            byte[] udtFile = File.ReadAllBytes(filePath);
            for (int x = 0; x < udtFile.Count();)
            {
                pricingForm record = new pricingForm();
                pricingData.form.Add(record);

                // Text fields are fixed width and padded with '\0', which Trim removes here.
                // pgName below isn't trimmed and keeps its padding.
                record.name = Encoding.UTF8.GetString(udtFile, x, 25).Trim('\0');
                x += 25;
                record.description = Encoding.UTF8.GetString(udtFile, x, 55).Trim('\0');
                x += 55;
                // Prices are stored as whole numbers of ten-thousandths, so a stored 125000 reads
                // as 12.5.
                record.itemPrice = (Int64)BitConverter.ToInt64(udtFile, x) / 10000d;
                x += 8;
                record.formPrice = (Int64)BitConverter.ToInt64(udtFile, x) / 10000d;
                x += 8;
                record.ordermain = (int)BitConverter.ToInt16(udtFile, x);
                x += 2;
                record.ordersetef = (int)BitConverter.ToInt16(udtFile, x);
                x += 2;
                record.ordersetest = (int)BitConverter.ToInt16(udtFile, x);
                x += 2;
                // Each single-byte field becomes a one-character string; a byte of 0 gives "\0",
                // not an empty string.
                record.pages = Encoding.UTF8.GetString(udtFile, x, 1);
                x += 1;
                // A flag stored as the character 'X' reads as true; any other byte reads as false.
                record.duplex = Encoding.UTF8.GetString(udtFile, x, 1).Equals("X") ? true : false;
                x += 1;
                record.signcopy = Encoding.UTF8.GetString(udtFile, x, 1);
                x += 1;
                record.estcopy = Encoding.UTF8.GetString(udtFile, x, 1);
                x += 1;
                record.clientcopy = Encoding.UTF8.GetString(udtFile, x, 1);
                x += 1;
                record.prepcopy = Encoding.UTF8.GetString(udtFile, x, 1);
                x += 1;
                record.fedcopy = Encoding.UTF8.GetString(udtFile, x, 1);
                x += 1;
                record.statecopy = Encoding.UTF8.GetString(udtFile, x, 1);
                x += 1;
                record.fastcopy = Encoding.UTF8.GetString(udtFile, x, 1);
                x += 1;
                record.stmainform = Encoding.UTF8.GetString(udtFile, x, 1).Equals("X") ? true : false;
                x += 1;
                record.orderclient = (int)BitConverter.ToInt16(udtFile, x);
                x += 2;
                record.orderprep = (int)BitConverter.ToInt16(udtFile, x);
                x += 2;
                record.orderfedst = (int)BitConverter.ToInt16(udtFile, x);
                x += 2;
                // Any nonzero byte reads as true.
                record.billinclude = udtFile[x] == 0 ? false : true;
                x += 1;
                record.allowperitem = udtFile[x];
                x += 1;
                record.orderk1 = (int)BitConverter.ToInt16(udtFile, x);
                x += 2;
                record.orderbill = (int)BitConverter.ToInt16(udtFile, x);
                x += 2;
                record.category = udtFile[x];
                x += 1;
                record.k1copy = Encoding.UTF8.GetString(udtFile, x, 1);
                x += 1;
                // These four bytes are kept uninterpreted and written back as they are by
                // savePricingUDT.
                record.unusedbytes = new byte[]
                {
                    udtFile[x], udtFile[x+1], udtFile[x+2], udtFile[x+3]
                };
                x += 4;
                record.pgName = Encoding.UTF8.GetString(udtFile, x, 22);
                x += 22;
            }

            // Numbering and blank-field filling are shared with the XML loader.
            populateInternalElements(pricingData);

            return pricingData;
        }

        /// <summary>
        /// Writes each record in the 152-byte layout that loadPricingUDT reads, then replaces the
        /// whole file in one write.
        /// </summary>
        public static void savePricingUDT(String filePath, pricing pricingData)
        {
            List<byte> stream = new List<byte>();
            foreach (pricingForm form in pricingData.form)
            {
                // Non-ASCII characters are removed so each character is one UTF-8 byte. The text
                // is then padded with '\0' and cut to 25 bytes, so longer names are truncated.
                // "Form 1040" gives its 9 bytes plus 16 zero bytes.
                stream.AddRange(Encoding.UTF8.GetBytes(Regex.Replace(form.name ?? "", @"[^\u0000-\u007F]+", string.Empty).PadRight(25, '\0')).Take(25));
                stream.AddRange(Encoding.UTF8.GetBytes(Regex.Replace(form.description ?? "", @"[^\u0000-\u007F]+", string.Empty).PadRight(55, '\0').Substring(0, 55)).Take(55));
                // The price is multiplied by 10000 and rounded to the nearest whole number:
                // 12.34567 becomes 123457. This conversion and the Int16 conversions below throw
                // OverflowException when a value doesn't fit.
                stream.AddRange(BitConverter.GetBytes(Convert.ToInt64(form.itemPrice * 10000)));
                stream.AddRange(BitConverter.GetBytes(Convert.ToInt64(form.formPrice * 10000)));
                stream.AddRange(BitConverter.GetBytes(Convert.ToInt16(form.ordermain)));
                stream.AddRange(BitConverter.GetBytes(Convert.ToInt16(form.ordersetef)));
                stream.AddRange(BitConverter.GetBytes(Convert.ToInt16(form.ordersetest)));
                // Only the first UTF-8 byte of each count string is written. A null count falls
                // back to "0", or to "1" for fastcopy.
                stream.Add(Encoding.UTF8.GetBytes(form.pages ?? "0")[0]);
                // Flags are written as 'X' or a space, matching the reader's test for 'X'.
                stream.Add(Convert.ToByte(form.duplex ? 'X' : ' '));
                stream.Add(Encoding.UTF8.GetBytes(form.signcopy ?? "0")[0]);
                stream.Add(Encoding.UTF8.GetBytes(form.estcopy ?? "0")[0]);
                stream.Add(Encoding.UTF8.GetBytes(form.clientcopy ?? "0")[0]);
                stream.Add(Encoding.UTF8.GetBytes(form.prepcopy ?? "0")[0]);
                stream.Add(Encoding.UTF8.GetBytes(form.fedcopy ?? "0")[0]);
                stream.Add(Encoding.UTF8.GetBytes(form.statecopy ?? "0")[0]);
                stream.Add(Encoding.UTF8.GetBytes(form.fastcopy ?? "1")[0]);
                stream.Add(Convert.ToByte(form.stmainform ? 'X' : ' '));
                stream.AddRange(BitConverter.GetBytes(Convert.ToInt16(form.orderclient)));
                stream.AddRange(BitConverter.GetBytes(Convert.ToInt16(form.orderprep)));
                stream.AddRange(BitConverter.GetBytes(Convert.ToInt16(form.orderfedst)));
                stream.Add(form.billinclude ? (byte)1 : (byte)0);
                // allowperitem and category are cast to a single byte, so only their low eight
                // bits are kept.
                stream.Add((byte)form.allowperitem);
                stream.AddRange(BitConverter.GetBytes(Convert.ToInt16(form.orderk1)));
                stream.AddRange(BitConverter.GetBytes(Convert.ToInt16(form.orderbill)));
                stream.Add((byte)form.category);
                stream.Add(Encoding.UTF8.GetBytes(form.k1copy ?? "0")[0]);
                // A record loaded from XML may have no unusedbytes, so four zero bytes fill the
                // slot.
                stream.AddRange((form.unusedbytes == null) ? new byte[4] : form.unusedbytes);
                // pgName is written like name: ASCII only, padded with '\0', and cut to 22 bytes.
                stream.AddRange((Encoding.UTF8.GetBytes(Regex.Replace(form.pgName ?? "", @"[^\u0000-\u007F]+", String.Empty).PadRight(22, '\0'))).Take(22));

            }
            File.WriteAllBytes(filePath, stream.ToArray());
        }

        /// <summary>
        /// Replaces any earlier watcher with one that reports write-time and attribute changes to
        /// fileChanged. Path has to be an existing directory, and with no filter set, every file in
        /// it is watched.
        /// </summary>
        public static void newWatcher(string filePath, Action<object, FileSystemEventArgs> fileChanged)
        {
            if (watcher != null)
            {
                watcher.Dispose();
                watcher = null;
            }

            watcher = new FileSystemWatcher();
            watcher.Path = filePath;
            watcher.NotifyFilter = NotifyFilters.LastWrite | NotifyFilters.Attributes;
            watcher.Changed += new FileSystemEventHandler(fileChanged);
            watcher.EnableRaisingEvents = true;
        }

        /// <summary>
        /// Does nothing when no watcher has been created.
        /// </summary>
        public static void pauseWatcher()
        {
            if (watcher != null)
                watcher.EnableRaisingEvents = false;
        }

        public static void resumeWatcher()
        {
            if (watcher != null)
                watcher.EnableRaisingEvents = true;
        }

        /// <summary>
        /// Builds a blank row numbered newNum with every order field also set to newNum. A row
        /// appended as n+1 therefore sorts after rows already numbered 1 to n in each ordering.
        /// </summary>
        public static pricingForm newPricingItem(int newNum)
        {
            return new pricingForm
            {
                name = "",
                description = "",
                num = newNum,
                pages = "0",
                signcopy = "0",
                estcopy = "0",
                clientcopy = "0",
                prepcopy = "0",
                fedcopy = "0",
                statecopy = "0",
                k1copy = "0",
                ordermain = newNum,
                orderclient = newNum,
                orderfedst = newNum,
                orderk1 = newNum,
                orderprep = newNum,
                ordersetef = newNum,
                ordersetest = newNum,
                category = 0,
                orderbill = newNum,
                allowperitem = 0,
                lastyear = 0,
                tagColor = ""
            };
        }

        /// <summary>
        /// Removes the last row whose name is blank, or the last row if none is blank. It then
        /// closes the gap: num and each order field greater than the removed row's value drop by
        /// one. Removing a row with ordermain 3 turns ordermain 4 and 5 into 3 and 4. An empty list
        /// makes Last throw.
        /// </summary>
        public static void removePricingItem(List<pricingForm> pricingList)
        {
            bool found = false;
            pricingForm removedForm = pricingList.Last();
            // Scans from the end so the blank row nearest the end is chosen; the found flag stops
            // the loop there.
            for (int x = pricingList.Count() - 1; x > -1 && !found; x--)
            {
                if (pricingList[x] != null && pricingList[x].name.Trim().Equals(""))
                {
                    found = true;
                    removedForm = pricingList[x];
                }
            }

            pricingList.Remove(removedForm);

            foreach (pricingForm value in pricingList)
            {
                if (value != null)
                {
                    if (value.num > removedForm.num)
                        value.num--;
                    if (value.ordermain > removedForm.ordermain)
                        value.ordermain--;
                    if (value.orderclient > removedForm.orderclient)
                        value.orderclient--;
                    if (value.orderfedst > removedForm.orderfedst)
                        value.orderfedst--;
                    if (value.orderk1 > removedForm.orderk1)
                        value.orderk1--;
                    if (value.orderprep > removedForm.orderprep)
                        value.orderprep--;
                    if (value.ordersetef > removedForm.ordersetef)
                        value.ordersetef--;
                    if (value.ordersetest > removedForm.ordersetest)
                        value.ordersetest--;
                    if (value.orderbill > removedForm.orderbill)
                        value.orderbill--;
                }
            }
        }

        /// <summary>
        /// Grows the list by appending blank rows numbered count+1 to newSize, or shrinks it by
        /// calling removePricingItem once per surplus row. With 5 rows and newSize 3, diff is -2
        /// and two removals run; an equal size changes nothing.
        /// </summary>
        public static void adjustPricingSize(List<pricingForm> pricingList, int newSize)
        {
            int diff = newSize - pricingList.Count();
            if (diff > 0)
            {
                for (int x = pricingList.Count(); x < newSize; x++)
                {
                    pricingList.Add(newPricingItem(x + 1));
                }
            }
            else
            {
                for (int x = diff; x < 0; x++)
                {
                    removePricingItem(pricingList);
                }
            }
        }

        /// <summary>
        /// Turns every XML pricing file in xmlPath into a binary file in udtPath and collects each
        /// table's lastyear values into two map files. PriceUpF.Map takes FED files and PriceUp.Map
        /// takes two-letter products; other products get a binary file but no map entry. updatePath
        /// is joined without a separator, so it must end with one.
        /// </summary>
        public static void buildBinaryFiles(string xmlPath, string udtPath, string updatePath)
        {
            UpdateMapper fedMap = new UpdateMapper();
            UpdateMapper stateMap = new UpdateMapper();

            foreach (string file in Directory.GetFiles(xmlPath))
            {
                pricing pricing = loadPricing(file);
                // The file name carries product and package: "FED_PER.xml" becomes "FED.PER",
                // which is also the binary file's name. A name without an underscore has no dot,
                // so IndexOf returns -1 and Substring below throws.
                string fileName = new FileInfo(file).Name.Replace(".xml", "").Replace("_", ".");

                // Files whose names start with FED, ORG, PRF or GF also have statecopy set to "0".
                cleanForBuild(pricing, (fileName.StartsWith("FED") || fileName.StartsWith("ORG") || fileName.StartsWith("PRF") || fileName.StartsWith("GF")));
                savePricingUDT(udtPath + @"\" + fileName, pricing);

                int lastPos = fileName.IndexOf('.');

                string productID = fileName.Substring(0, lastPos);
                // The package follows the dot, as packageList holds it ("PER", "CRP", ...).
                string packageID = fileName.Substring(lastPos + 1);

                if (productID.Equals("FED"))
                {
                    fedMap.addPricing(productID, packageID, pricing);
                }
                else if (productID.Length == 2)
                {
                    stateMap.addPricing(productID, packageID, pricing);
                }
            }

            fedMap.writeFile(updatePath + @"PriceUpF.Map");
            stateMap.writeFile(updatePath + @"PriceUp.Map");
        }

        /// <summary>
        /// Sets both prices to 0 and fastcopy to "1" on every row before a build, changing the
        /// table in place.
        /// </summary>
        public static void cleanForBuild(pricing pricing, bool isFed)
        {
            foreach (pricingForm f in pricing.form)
            {
                f.formPrice = 0;
                f.itemPrice = 0;
                f.fastcopy = "1";
                if (isFed)
                    f.statecopy = "0";
            }
        }

        /// <summary>
        /// Copies each file at the top level of udtPath into backupPath, creating the folder if
        /// needed and overwriting files already there.
        /// </summary>
        public static void copyFilesToBackupFolder(string udtPath, string backupPath)
        {
            Directory.CreateDirectory(backupPath);
            string[] files = Directory.GetFiles(udtPath);

            foreach (string s in files)
            {
                File.Copy(s, Path.Combine(backupPath, Path.GetFileName(s)), true);
            }
        }

        /// <summary>
        /// Rewrites each binary file in udtPath whose path doesn't contain ".dat" in any case,
        /// setting both prices of every row to its position: 1, 2, 3 and so on.
        /// </summary>
        public static void fillRecords(String udtPath)
        {
            IEnumerable<string> files = Directory.GetFiles(udtPath).Where(x => !x.ToLower().Contains(".dat"));
            foreach (String file in files)
            {
                double position = 0;
                var data = loadPricingUDT(file);

                foreach (pricingForm form in data.form)
                {
                    form.formPrice = ++position;
                    form.itemPrice = position;
                }
                savePricingUDT(file, data);
            }
        }

        /// <summary>
        /// Uses the same file selection as fillRecords, but sets both prices of every row to 0.
        /// </summary>
        public static void zeroRecords(String udtPath)
        {
            IEnumerable<string> files = Directory.GetFiles(udtPath).Where(x => !x.ToLower().Contains(".dat"));
            foreach (String file in files)
            {
                var data = loadPricingUDT(file);

                foreach (pricingForm form in data.form)
                {
                    form.formPrice = 0;
                    form.itemPrice = 0;
                }
                savePricingUDT(file, data);
            }
        }

        /// <summary>
        /// Builds an update map: one header entry per accepted table, then a data block of that
        /// table's rows, written by writeFile as header then data. A federal entry is a package
        /// byte and a 2-byte index; a state entry adds a leading product byte. On a little-endian
        /// machine, a first AL/PER table of two rows adds header bytes 1,1,1,0, and data holding
        /// each row's lastyear followed by its count.
        /// </summary>
        public class UpdateMapper
        {
            List<byte> header;
            List<byte> data;

            // Package list is the suffix for each file
            // note the order of package ids does not match the order of the packages displayed in the pricing program
            List<String> packageList = new List<String> { "", /*.Blank*/ "PER", /*.TP*/ "CRP", /*.ST*/ "EST", /*.EA*/ "PTR", /*.FN*/ "FID", /*.FI*/ "SBS", /*.SB*/ "TEX" /*.In*/ };
            /// <summary>
            /// A product's position here is the byte written to the header, so FED is 0 and AL is
            /// 1; reordering the list changes the map contents.
            /// </summary>
            List<String> productList = new List<String> { "FED", "AL", "AR", "AK", "AZ", "CA", "CO", "CT", "DC", "DE", "FL", "GA", "HI", "ID", "IL", "IN", "IA", "KS", "KY", "LA", "MA", "MD", "ME", "MI", "MN", "MO", "MS", "MT", "NE", "NV", "NH", "NJ", "NM", "NY", "NC", "ND", "OH", "OK", "OR", "PA", "RI", "SC", "SD", "TN", "TX", "UT", "VT", "VA", "WA", "WV", "WI", "WY",
                                                           "GF", "BC", "DT", "FT", "GR", "HP", "LN", "PT", "SG", "WL", "BR", "HC", "IC", "JC", "MC", "MH", "PC", "PH", "WM", "PI", "PL", "AC", "GC", "HU", "LP", "SF", "BK", "GN", "LC"};

            /// <summary>
            /// Fixed by the first accepted table: true for FED, false for any other product. A
            /// later table of the other kind makes addPricing throw.
            /// </summary>
            bool? isFed = null;
            /// <summary>
            /// Entry counter shared by all addPricing calls on this mapper; the first entry gets 1.
            /// </summary>
            ushort index = 0;

            public UpdateMapper()
            {
                header = new List<byte>();
                data = new List<byte>();
            }

            /// <summary>
            /// Unknown products or packages, and the empty package at position 0, are skipped
            /// without error.
            /// </summary>
            public void addPricing(string product, string package, pricing pricing)
            {
                int productID = productList.IndexOf(product);
                int packageID = packageList.IndexOf(package);

                if (productID >= 0 && packageID > 0)
                {
                    // all files must start with one of the same types of headers
                    if (!isFed.HasValue)
                        isFed = (productID == 0);

                    // if fed using FEDERAL header (0)
                    // else using the product code 
                    if (productID != 0)
                    {
                        if (isFed == true)
                            throw new System.Exception("UpdateMap Header Types cannot be mixed");

                        header.Add((byte)productID);
                    }
                    else
                    {
                        if (isFed == false)
                            throw new System.Exception("UpdateMap Header Types cannot be mixed");
                    }

                    // add package id
                    header.Add((byte)packageID);

                    // sequential index of this entry
                    header.AddRange(BitConverter.GetBytes(++index));

                    // add "lastyear" to the data portion
                    ushort count = 0;
                    // Each row adds its lastyear and its 1-based position within this table, both
                    // as 2-byte values; the count restarts for each table.
                    foreach (pricingForm entry in pricing.form)
                    {
                        data.AddRange(BitConverter.GetBytes((ushort)entry.lastyear));
                        data.AddRange(BitConverter.GetBytes(++count));
                    }
                }
            }

            /// <summary>
            /// Writes the header entries followed by the data block, replacing any existing file.
            /// </summary>
            public void writeFile(string file)
            {
                File.WriteAllBytes(file, header.Concat(data).ToArray());
            }
        }
    }
}
