/*
 * Prepares a PDF for signing. After confirming the firm allows signable uploads, it reads the
 * metadata XML that accompanies the PDF, decodes each signer's SSN and rebuilds the signature list
 * from the PDF's form fields. It then checks the signer details and that signatures are present,
 * and writes the result next to the PDF as a .meta.xml file. Each failed check shows a message box
 * and throws, so no metadata file is written unless every check passes. ModifyMetadataName
 * separately rewrites the name inside an existing metadata file.
 */
using DebenuPDFLibraryDLL1011;
using SFP.classes;
using SignableFormsCommon.Models;
using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;

namespace SFP
{
    class SignableDocumentProcessor
    {
        // Private members
        private int AccountNumber = 0;
        private string InputXmlPath = string.Empty;
        private string InputPdfPath = string.Empty;

        public SignableDocumentProcessor(int accountNumber, string inputXmlPath, string inputPdfPath)
        {
            AccountNumber = accountNumber;
            InputXmlPath = inputXmlPath;
            InputPdfPath = inputPdfPath;
        }

        /// <summary>
        /// Reverses the characters, parses them as hex, subtracts 235 and pads the result to nine
        /// digits. Example: "00F" reversed is "F00" = 3840; minus 235 gives 3605, returned as
        /// "000003605". Non-hex input makes Convert.ToInt32 throw.
        /// </summary>
        private string DecryptSSN(string encryptedSSN)
        {
            var reversed = encryptedSSN.Reverse();
            var y = Convert.ToInt32(new string(reversed.ToArray()), 16);
            string realssn = (y - 235).ToString("000000000");
            return realssn;
        }

        public void ProcessFiles()
        {
            Globals globals = Globals.Instance;


            // Runs before any file is read; a refusal is reported to the user and then thrown as
            // InvalidOperationException to stop the caller.
            if (!WebApi.DoeseFirmAllowSignableDocumentUploads(globals.AcctNum.ToString()))
            {
                MessageBox.Show("Sign Forms via ZALNETEC Connect is disabled for this Firm.\n\nThe upload will not continue.", "ZALNETEC Sign Forms Disabled", MessageBoxButtons.OK, MessageBoxIcon.Error);
                throw new InvalidOperationException();
            }

            byte[] xmlBytes = File.ReadAllBytes(InputXmlPath);
            // Encoding.ASCII turns each byte above 0x7F into '?', so a three-byte UTF-8 byte order
            // mark decodes as "???".
            string xmlStart = Encoding.ASCII.GetString(xmlBytes.Take(3).ToArray());
            if (xmlStart.StartsWith("???")) xmlBytes = xmlBytes.Skip(3).ToArray(); // stripping away byte order mark (if present)

            SignableFormMetadata sfMetadata = SignableFormMetadata.Deserialize(xmlBytes);
            sfMetadata.Signatures.Clear();  // clear here and always add from PDF fields since we can't be sure all signatures will always be present.  This allows ZALNETEC to add a signature in the prep pane for forms already in the portal.
            foreach (var signer in sfMetadata.SigningEntities)
            {
                // The encrypted value is nulled after decoding, so only the decoded SSN remains on
                // each signer.
                signer.SSN = DecryptSSN(signer.encryptSSN);
                signer.encryptSSN = null;
            }

            PDFLibrary gPdfManager = PDFLibrary.GetInstance();
            gPdfManager.LoadFromFile(InputPdfPath, string.Empty);
            sfMetadata.PageCount = gPdfManager.PageCount();

            // Iterates through the PDF's signature fields creating SignatureInfo objects that are added to signature collection later.
            for (int i = 1; i <= gPdfManager.FormFieldCount(); i++)
            {
                // Form fields are indexed from 1 up to FormFieldCount, and only fields whose type
                // code is 6 become SignatureInfo entries.
                int nType = gPdfManager.GetFormFieldType(i);

                if (nType == 6)
                {
                    // Bounds are divided by page width and height, so positions are relative to
                    // the page: a left bound of 306 on a page 612 wide gives X = 0.5. A title
                    // containing "=3" marks the entry as a preparer signature.
                    sfMetadata.Signatures.Add(new SignatureInfo
                    {
                        IsPreparerSignature = gPdfManager.GetFormFieldTitle(i).Contains("=3"),
                        Title = gPdfManager.GetFormFieldTitle(i),
                        Page = gPdfManager.GetFormFieldPage(i),
                        X = gPdfManager.GetFormFieldBound(i, 0) / gPdfManager.PageWidth(),
                        Y = gPdfManager.GetFormFieldBound(i, 1) / gPdfManager.PageHeight(),
                        Width = gPdfManager.GetFormFieldBound(i, 2) / gPdfManager.PageWidth(),
                        Height = gPdfManager.GetFormFieldBound(i, 3) / gPdfManager.PageHeight()

                    });
                }
            }

            // We're going to ensure that we have all the signers required fields.  If not, we tell the preparer, and throw a custom exception so we stop processing.
            foreach (var signer in sfMetadata.SigningEntities)
            {
                // Any signer missing a first or last name, date of birth, address, city, state or
                // zip stops processing with NoSignaturesException, the same type thrown when no
                // signatures exist.
                if (string.IsNullOrEmpty(signer.FirstName) || string.IsNullOrEmpty(signer.LastName) || !signer.DOB.HasValue || string.IsNullOrEmpty(signer.Address) || string.IsNullOrEmpty(signer.City) || string.IsNullOrEmpty(signer.State) || string.IsNullOrEmpty(signer.Zip))
                {
                    MessageBox.Show("One or more signers of this form are missing required information.\n\nAll signers of a form must have the following information entered on the Name and Address screen:\n" +
                                    "-First and last name\n" +
                                    "-Date of birth\n" +
                                    "-Full address (excluding county)", "Required Information Missing", MessageBoxButtons.OK, MessageBoxIcon.Error);

                    throw new NoSignaturesException();
                }
            }

            // Aborts when the list is empty or every entry is a preparer signature; for example, a
            // PDF whose only two signature fields contain "=3" is treated as having no signature
            // fields.
            if ((!sfMetadata.Signatures.Any()) || (sfMetadata.Signatures.Any() && sfMetadata.Signatures.All(s => s.IsPreparerSignature)))
            {
                // No signatures here, or only preparers.
                MessageBox.Show("The documents selected to upload have no signature fields.\n\nThe upload will not continue.", "No Signature Fields Found", MessageBoxButtons.OK, MessageBoxIcon.Error);
                throw new NoSignaturesException();
            }

            // The output path swaps the PDF's extension, so "form.pdf" becomes "form.meta.xml" in
            // the same folder.
            SignableFormMetadata.Serialize(Path.ChangeExtension(InputPdfPath, ".meta.xml"), sfMetadata);
        }

        /// <summary>
        /// Thrown for both missing signer data and missing signatures, after the user has already
        /// been shown the specific message.
        /// </summary>
        public class NoSignaturesException : System.Exception
        {
            public NoSignaturesException()
            {
            }
        }

        /// <summary>
        /// Loads an existing metadata file with the same byte order mark handling, replaces only
        /// Name, and writes the result back over the same path.
        /// </summary>
        public static void ModifyMetadataName(string metadataFilePath, string newDocumentName)
        {
            byte[] xmlBytes = File.ReadAllBytes(metadataFilePath);
            string xmlStart = Encoding.ASCII.GetString(xmlBytes.Take(3).ToArray());
            if (xmlStart.StartsWith("???")) xmlBytes = xmlBytes.Skip(3).ToArray(); // stripping away byte order mark (if present)

            SignableFormMetadata sfMetadata = SignableFormMetadata.Deserialize(xmlBytes);
            sfMetadata.Name = newDocumentName;

            SignableFormMetadata.Serialize(metadataFilePath, sfMetadata);
        }
    }
}
