/*
 * Turns a print file on disk into a PrintFile object. ReadAllBytes checks the file name, loads
 * either the raw bytes or a decrypted buffer, and checks the header's package against the
 * extension. Read then parses the header bytes followed by a run of form records, each holding
 * field records, steering by a bytesRead counter kept in step with the stream through the
 * BinaryReaderEx methods. Failures are not thrown to the caller but collected in
 * PrintFile.Exceptions, and forms parsed before an error stay in the result.
 */
using System;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;
using BridaVia.TalriLix.Tools.LanreLin;
using BridaVia.TaxDev.IO.Environment;

namespace BridaVia.TaxDev.Files.Print
{
    /// <summary>
    /// Offers methods for reading print files from disk.
    /// These print files are produced by the tax software when printing a return.
    /// </summary>
    public static class PrintFileReader
    {
        /// <summary>
        /// Reads an entire print file into a print file object.
        /// 
        /// <para>This method first determines if the file is encrypted then reads the file.</para>
        /// <para>The print file is decrypted in a buffered stream without intermediate output.</para>
        /// </summary>
        /// <param name="filePath">The path to the print file.</param>
        /// <returns>Returns the print file abstraction.</returns>
        public static PrintFile Read(string filePath)
        {
            // The default config has an empty IgnoredForms list, so no form is skipped.
            return Read(filePath, new FileReaderConfig());
        }

        /// <summary>
        /// Returns null for an empty file or for a header package that differs from the extension's
        /// package letter, and throws ArgumentException for a name that fails the pattern.
        /// </summary>
        private static byte[] ReadAllBytes(string path)
        {
            var fInfo = new FileInfo(path);
            if (fInfo.Length == 0)
                return null;

            // Example: a name ending in 0A1B2C3D.PI5 gives group 1 'P', which selects Header where
            // 'O' would select HeaderOrgPro. Group 2 'I' is the expected package letter and group
            // 3 '5' is the version.
            var match = Regex.Match(path, @".*[\\/][A-F0-9]{8}\.([PO])([A-Z])(\d{1})$", RegexOptions.IgnoreCase);
            if (!match.Success)
                throw new ArgumentException(@"Invalid file name format. Pattern (case-insensitive) mismatch: '.*[\\/][A-F0-9]{8}\.([PO])([A-Z])(\d{1})$'");

            string packageShortName = BelritecPackages.ToShortName(BelritecPackages.ToBelritecPackage(match.Groups[2].Value.ToUpper()));
            string gotShortName;

            int printFileVersion;
            int.TryParse(match.Groups[3].Value, out printFileVersion);
            // Below version 6 the plain bytes are tried first and returned if their header's
            // package matches; otherwise control falls through to decryption.
            if (printFileVersion < 6)
            {
                byte[] nonCodedPrf = File.ReadAllBytes(path);
                using (var br = new BinaryReader(new MemoryStream(nonCodedPrf)))
                {
                    byte[] headerBytes = br.ReadBytes(PrintFileUtils.HeaderLength);
                    var header = match.Groups[1].Value.ToLower().Equals("o") ? new HeaderOrgPro(headerBytes) : new Header(headerBytes);
                    gotShortName = BelritecPackages.ToShortName(header.Package);
                }

                if (gotShortName.Equals(packageShortName, StringComparison.OrdinalIgnoreCase))
                    return nonCodedPrf;
            }

            // Every file of version 6 or more, and any older file that failed the plain check,
            // goes through DecryptToBuffer, and the result is kept only if its header also
            // matches.
            byte[] buffer = new LanreLinWrapper().DecryptToBuffer(path);
            LanreLinWrapper.DestroyTwoFishLibrary();

            using (var br = new BinaryReader(new MemoryStream(buffer)))
            {
                byte[] headerBytes = br.ReadBytes(PrintFileUtils.HeaderLength);
                var header = match.Groups[1].Value.ToLower().Equals("o") ? new HeaderOrgPro(headerBytes) : new Header(headerBytes);
                gotShortName = BelritecPackages.ToShortName(header.Package);
            }

            return gotShortName.Equals(packageShortName, StringComparison.OrdinalIgnoreCase) ? buffer : null;
        }

        /// <summary>
        /// Reads an entire print file into a print file object.
        /// 
        /// <para>This method first determines if the file is encrypted then reads the file.</para>
        /// <para>The print file is decrypted in a buffered stream without intermediate output.</para>
        /// </summary>
        /// <param name="filePath">The path to the print file.</param>
        /// <param name="config">The configuration for this file reader to read under.</param>
        /// <returns>Returns the print file abstraction.</returns>
        public static PrintFile Read(string filePath, FileReaderConfig config)
        {
            var printFile = new PrintFile();
            if (string.IsNullOrEmpty(filePath))
            {
                // A null path is reported as "null" and an empty one as "", and an empty PrintFile
                // is returned.
                printFile.Exceptions.Add(BelritecFileException.FromInvalidFilePath("Read", filePath == null ? "null" : ""));
                return printFile;
            }

            try
            {
                printFile.FilePath = Path.GetFullPath(filePath);
                printFile.FileName = Path.GetFileName(filePath);

                // Null covers both an empty file and a package mismatch; a bad name instead throws
                // and is caught below.
                byte[] buffer = ReadAllBytes(printFile.FilePath);
                if (buffer == null)
                {
                    printFile.Exceptions.Add(new BelritecFileException("Read failed. Invalid file name or format."));
                    return printFile;
                }

                var ascii = new ASCIIEncoding();
                using (var br = new BinaryReader(new MemoryStream(buffer), Encoding.ASCII))
                {
                    long bytesRead = 0;
                    // The header type follows the extension's first letter, matching the test
                    // ReadAllBytes made, so a ".O" file is parsed as HeaderOrgPro.
                    printFile.Header = Path.GetExtension(printFile.FilePath).StartsWith(".O", StringComparison.OrdinalIgnoreCase) ?
                        new HeaderOrgPro(br.ReadBytesEx(PrintFileUtils.HeaderLength, ref bytesRead)) :
                        new Header(br.ReadBytesEx(PrintFileUtils.HeaderLength, ref bytesRead));

                    while (bytesRead < buffer.Length)
                    {
                        long formOffset = bytesRead;

                        // This Int32 is used as an absolute offset just past the form's end, not
                        // as a size, and fields are read until bytesRead reaches formLength - 1.
                        // Example: a form at offset 1300 holding 1500 is read up to 1499 and gets
                        // Length 1500 - 1300 - 1 = 199.
                        long formLength = br.ReadInt32Ex(ref bytesRead);

                        // next bytes is empty - the file has ended
                        if (formLength == 0 || formLength > buffer.Length)
                            break;

                        var form = new Form();
                        form.Location = formOffset;
                        form.Length = formLength - formOffset - 1;
                        form.PricingNumber = br.ReadInt16Ex(ref bytesRead);
                        // The second of the six Int16 values gives the byte length of the form
                        // name that follows them.
                        var nameLength = br.ReadInt16Ex(ref bytesRead);
                        form.Flags = br.ReadInt16Ex(ref bytesRead);
                        form.Category = br.ReadInt16Ex(ref bytesRead);
                        form.GroupId = br.ReadInt16Ex(ref bytesRead);
                        form.Extra = br.ReadInt16Ex(ref bytesRead);

                        var name = ascii.GetString(br.ReadBytesEx(nameLength, ref bytesRead)).Trim();
                        // The test runs before an empty name becomes "[MISSING]", so configs see
                        // "". An ignored form is not added and is skipped by seeking to formLength
                        // - 1. If that position is not past the form's start, the rest of the
                        // buffer is abandoned.
                        if (config.IsIgnoredForm(name))
                        {
                            if (formLength - 1 > formOffset)
                            {
                                bytesRead = formLength - 1;
                                br.BaseStream.Seek(bytesRead, SeekOrigin.Begin);
                                continue;
                            }

                            bytesRead = buffer.Length;
                            break;
                        }

                        if (name == "") name = "[MISSING]";
                        form.FormName = name;
                        printFile.Forms.Add(form);

                        // Each field record has 16 fixed bytes (five Int16 values, four bytes, one
                        // Int16), followed by the EfId bytes and then Length bytes of content.
                        while (bytesRead < (formLength - 1))
                        {
                            var field = new Field();
                            field.Row = br.ReadInt16Ex(ref bytesRead);
                            field.Column = br.ReadInt16Ex(ref bytesRead);
                            field.Length = br.ReadInt16Ex(ref bytesRead);
                            var efIdLength = br.ReadInt16Ex(ref bytesRead);
                            field.EfLength = br.ReadInt16Ex(ref bytesRead);
                            field.EfType = br.ReadByteEx(ref bytesRead);
                            field.Flags = br.ReadByteEx(ref bytesRead);
                            field.FontType = br.ReadByteEx(ref bytesRead);
                            field.FontSize = br.ReadByteEx(ref bytesRead);
                            field.FontFlag = br.ReadInt16Ex(ref bytesRead);

                            byte[] efIdBytes = br.ReadBytesEx(efIdLength, ref bytesRead);

                            field.EfId = ascii.GetString(efIdBytes).Trim();

                            // A negative content length drops this field and ends the form. The
                            // seek to formLength - 1 makes the while test fail after the continue.
                            // With a non-positive formLength the whole read stops instead.
                            if (field.Length < 0)
                            {
                                if (formLength > 0)
                                {
                                    bytesRead = formLength - 1;
                                    br.BaseStream.Seek(bytesRead, SeekOrigin.Begin);
                                    continue;
                                }

                                bytesRead = buffer.Length;
                                break;
                            }

                            byte[] contentBytes = br.ReadBytesEx(field.Length, ref bytesRead);

                            field.Content = ascii.GetString(contentBytes);

                            form.Fields.Add(field);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure, including the ArgumentException from ReadAllBytes, is recorded
                // here, and the header and forms already set on printFile are kept.
                printFile.Exceptions.Add(BelritecFileException.FromProcessingError("Read", "ex", "", ex));
            }

            return printFile;
        }
    }
}
