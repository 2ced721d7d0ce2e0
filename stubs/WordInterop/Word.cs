// Stand-in for Word's COM automation (see the .csproj): Word.Application (found by its ProgId) with the
// Documents.Add and Document.SaveAs members 017 calls to make a new, empty Word document.
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using W = DocumentFormat.OpenXml.Wordprocessing;

namespace Microsoft.Office.Interop.Word
{
    [ProgId("Word.Application")]
    public class Application
    {
        public Application() { Documents = new Documents(); }

        /// <summary>Word would show its window; there is none here.</summary>
        public bool Visible { get; set; }
        public Documents Documents { get; }
        public void Quit() { }
    }

    public class Documents : List<Document>
    {
        /// <summary>A new, empty document (not yet on disk).</summary>
        public Document Add(object template = null, object newTemplate = null, object documentType = null, object visible = null)
        {
            var doc = new Document();
            base.Add(doc);
            return doc;
        }
    }

    public class Document
    {
        /// <summary>Where the document was last saved ("" before).</summary>
        public string FullName { get; private set; } = "";

        /// <summary>Writes the (empty) document as a .docx at fileName; the other Word options are not used.</summary>
        public void SaveAs(object fileName, object fileFormat = null, object lockComments = null, object password = null,
            object addToRecentFiles = null, object writePassword = null, object readOnlyRecommended = null, object embedTrueTypeFonts = null,
            object saveNativePictureFormat = null, object saveFormsData = null, object saveAsAOCELetter = null, object encoding = null,
            object insertLineBreaks = null, object allowSubstitutions = null, object lineEnding = null, object addBiDiMarks = null)
        {
            string path = Convert.ToString(fileName).Replace('\\', System.IO.Path.DirectorySeparatorChar);
            using (var package = WordprocessingDocument.Create(path, WordprocessingDocumentType.Document))
            {
                MainDocumentPart main = package.AddMainDocumentPart();
                main.Document = new W.Document(new W.Body(new W.Paragraph()));
                main.Document.Save();
            }
            FullName = path;
        }

        public void Close(object saveChanges = null, object originalFormat = null, object routeDocument = null) { }
    }
}
