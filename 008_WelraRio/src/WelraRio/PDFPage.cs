/*
 * A window that stamps handwritten signatures into the signature fields of one PDF. Load reads the
 * file name from the command line, opens the PDF through PDFLibrary, collects every field of type
 * 6 into `_fields` under the library's field index, and lists those fields. ShowPage renders the
 * current page to a bitmap at the zoom's DPI and paints the captured signatures over it. Signing
 * runs SignField, then the SignatureCapture dialog, then Stamp, which draws the image into the PDF
 * held in memory and keeps a copy for display. Nothing reaches disk until SaveSigned writes over
 * the source file.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DebenuPDFLibraryDLL1011;

namespace WelraRio
{
    /// <summary>
    /// The main window: opens the PDF named on the command line (program, file, password), shows
    /// its pages, lists its signature fields, captures each signature through SignatureCapture,
    /// stamps it into its field and saves the signed PDF over the file.
    /// </summary>
    public class PDFPage : Form
    {
        /// <summary>The PDF library's form field type of a signature field.</summary>
        private const int SignatureFieldType = 6;

        /// <summary>
        /// Null when fewer than two arguments were given; Load then reports the error and closes
        /// the form.
        /// </summary>
        private readonly CommandLine _commandLine;
        private PDFLibrary _pdf;
        private SignatureCapture _capture;
        /// <summary>
        /// Only signature fields, keyed by the library's field index counted from 1;
        /// ListBoxField.FieldNumber holds the same key.
        /// </summary>
        private readonly Dictionary<int, FormFields> _fields = new Dictionary<int, FormFields>();
        /// <summary>
        /// The image ShowPage draws over each field that has been signed in this session.
        /// </summary>
        private readonly Dictionary<FormFields, Image> _signatures = new Dictionary<FormFields, Image>();
        /// <summary>
        /// The page now shown, counted from 1; the page and zoom handlers render relative to it.
        /// </summary>
        private int _page = 1;

        private ComboBox cboZoom;
        private Button cmdPrevPage;
        private Label lblPage;
        private Button cmdNextPage;
        private Button cmdSign;
        private Button cmdSave;
        private ListBox lstFields;
        private Panel pnlPage;
        private PictureBox pbPage;
        private Panel pnlTools;

        /// <summary>
        /// Skip(1) drops the executable path, so the array starts with the first real argument.
        /// </summary>
        public PDFPage() : this(Environment.GetCommandLineArgs().Skip(1).ToArray())
        {
        }

        public PDFPage(string[] args)
        {
            InitializeComponent();
            // Argument 0 is the program, argument 1 the file, and the optional argument 2 the
            // password, which is empty when absent.
            if (args.Length >= 2)
                _commandLine = new CommandLine { Program = args[0], FileName = args[1], Password = args.Length > 2 ? args[2] : string.Empty };
        }

        private void PDFPage_Load(object sender, EventArgs e)
        {
            // Without a file name the form shows the message and closes before any PDF work
            // starts.
            if (_commandLine == null || _commandLine.FileName.EmptyString())
            {
                Messages.InvalidRunTime();
                Close();
                return;
            }

            _pdf = new PDFLibrary("QuickPDF10.dll");
            _pdf.UnlockKey("YOUR_QUICKPDF_LICENSE_KEY");
            // Any result other than 1, including the 0 returned when the DLL is missing, shows the
            // library's error code and closes the form.
            if (_pdf.LoadFromFile(_commandLine.FileName, _commandLine.Password) != 1)
            {
                MessageBox.Show($"The PDF {_commandLine.FileName} could not be opened (PDF library error {_pdf.LastErrorCode()}).", Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
                Close();
                return;
            }
            Text = $"{Text} - {Path.GetFileName(_commandLine.FileName)}";

            // Field indices run from 1 through FormFieldCount inclusive; fields of any other type
            // are skipped.
            for (int i = 1; i <= _pdf.FormFieldCount(); i++)
            {
                if (_pdf.GetFormFieldType(i) != SignatureFieldType)
                    continue;
                string title = _pdf.GetFormFieldTitle(i);
                // Bounds are truncated to whole units, so a bound of 72.6 is stored as 72.
                _fields[i] = new FormFields(title, _pdf.GetFormFieldPage(i),
                    (int)_pdf.GetFormFieldBound(i, 0), (int)_pdf.GetFormFieldBound(i, 1),
                    (int)_pdf.GetFormFieldBound(i, 2), (int)_pdf.GetFormFieldBound(i, 3), false);
                lstFields.Items.Add(new ListBoxField(title, "Unsigned", i));
            }

            // Index 2 is the 100% entry. This must be set before any ShowPage call, because
            // ShowPage reads Factor from the selected item. Setting it also fires
            // CboZoom_SelectedIndexChanged, which renders `_page` once.
            cboZoom.SelectedIndex = 2;
            // The view opens on the first unsigned field's page, or on page 1 when the PDF has no
            // signature fields.
            ListBoxField first = NextUnsigned();
            if (first != null)
                lstFields.SelectedItem = first;
            ShowPage(first != null ? _fields[first.FieldNumber].PageNumber : 1);
        }

        /// <summary>
        /// The first list entry, in list order, whose field is not yet signed; null when all are
        /// signed or the list is empty.
        /// </summary>
        private ListBoxField NextUnsigned() =>
            lstFields.Items.Cast<ListBoxField>().FirstOrDefault(item => !_fields[item.FieldNumber].Signed);

        /// <summary>
        /// Renders the page at the chosen zoom and draws the signatures captured for it.
        /// </summary>
        private void ShowPage(int page)
        {
            // Out-of-range requests are ignored, so "<" on page 1 and ">" on the last page do
            // nothing.
            if (_pdf == null || page < 1 || page > _pdf.PageCount())
                return;
            _page = page;
            // A PDF page measures 72 points per inch, so 72 × factor DPI gives one pixel per point
            // at 100%. For example, factor 1.5 gives 108 DPI, and a page 612 points wide renders
            // 918 pixels wide.
            double factor = ((ZoomObject)cboZoom.SelectedItem).Factor;
            byte[] image = _pdf.RenderPageToString(72 * factor, page, 0);
            if (image.Length == 0)
                return;
            // The MemoryStream is left open, since GDI+ needs a bitmap's source stream for as long
            // as the bitmap lives.
            var bitmap = new Bitmap(new MemoryStream(image));
            using (Graphics g = Graphics.FromImage(bitmap))
            {
                // Field positions and sizes are stored in page units, so each one is scaled by the
                // same factor as the rendered page.
                foreach (KeyValuePair<FormFields, Image> signature in _signatures.Where(s => s.Key.PageNumber == page))
                {
                    FormFields field = signature.Key;
                    g.DrawImage(signature.Value, (float)(field.Xloc * factor), (float)(field.Yloc * factor), (float)(field.Xsize * factor), (float)(field.Ysize * factor));
                }
            }
            // The previous page bitmap is disposed before it is replaced.
            pbPage.Image?.Dispose();
            pbPage.Image = bitmap;
            // Sizing the picture box to the bitmap lets pnlPage's scroll bars cover the whole
            // page.
            pbPage.Size = bitmap.Size;
            lblPage.Text = $"Page {page} of {_pdf.PageCount()}";
        }

        /// <summary>
        /// Captures the signature for one field and stamps it in. Returns true when the signer
        /// asked for the next signer.
        /// </summary>
        private bool SignField(ListBoxField item)
        {
            // The page is shown and scrolled to before the dialog opens, so the signer sees the
            // field being signed; it is drawn again afterwards with the new signature.
            FormFields field = _fields[item.FieldNumber];
            lstFields.SelectedItem = item;
            ShowPage(field.PageNumber);
            ScrollTo(field);
            // One capture window for every signer: after Next it keeps the pad open for the next one.
            SignatureCapture capture = _capture ?? (_capture = new SignatureCapture());
            // Cleared first, so closing the dialog without capturing leaves it null and the method
            // returns false.
            capture.sigImage = null;
            capture.ShowDialog(this);
            if (capture.sigImage == null)
                return false;
            Stamp(field, capture.sigImage);
            item.SignedState = "Signed";
            // Writing the item back at its own index makes the ListBox redraw its text as
            // "Signed".
            lstFields.Items[lstFields.Items.IndexOf(item)] = item;
            ShowPage(field.PageNumber);
            ScrollTo(field);
            return capture.nextFlag;
        }

        private void ScrollTo(FormFields field)
        {
            double factor = ((ZoomObject)cboZoom.SelectedItem).Factor;
            // Puts the field 40 pixels in from the panel's top-left corner. For example, a field
            // at (300, 500) at 150% zoom scrolls to (410, 710).
            pnlPage.AutoScrollPosition = new Point((int)(field.Xloc * factor) - 40, (int)(field.Yloc * factor) - 40);
        }

        private void Stamp(FormFields field, Image signature)
        {
            // The signature goes to the library as PNG bytes; the returned image ID is selected
            // and drawn over the field's bounds on its page in page units.
            using (var png = new MemoryStream())
            {
                signature.Save(png, ImageFormat.Png);
                _pdf.SelectPage(field.PageNumber);
                _pdf.SelectImage(_pdf.AddImageFromString(png.ToArray(), 0));
                _pdf.DrawImage(field.Xloc, field.Yloc, field.Xsize, field.Ysize);
            }
            // Only the in-memory PDF and the on-screen copy change here; SaveSigned writes the
            // file.
            field.Signed = true;
            // A new Bitmap is kept, so redraws do not depend on the capture dialog's image
            // afterwards.
            _signatures[field] = new Bitmap(signature);
        }

        /// <summary>
        /// Signs the selected field, or the first unsigned one, and goes on to the next unsigned
        /// field while the signer asks for the next one. Once every field is signed the PDF is
        /// saved.
        /// </summary>
        private void CmdSign_Click(object sender, EventArgs e)
        {
            // Starts from the selected field unless it is missing or already signed.
            ListBoxField item = lstFields.SelectedItem as ListBoxField;
            if (item == null || _fields[item.FieldNumber].Signed)
                item = NextUnsigned();
            // Stops when the signer cancels, does not ask for the next signer, or no unsigned
            // field is left.
            while (item != null && SignField(item))
                item = NextUnsigned();
            // Saves automatically only when the PDF has signature fields and all of them are
            // signed.
            if (_fields.Count > 0 && NextUnsigned() == null)
                SaveSigned();
        }

        private void CmdSave_Click(object sender, EventArgs e)
        {
            SaveSigned();
        }

        private void SaveSigned()
        {
            // Overwrites the file that was opened.
            if (_pdf.SaveToFile(_commandLine.FileName) == 1)
            {
                MessageBox.Show("The signed PDF has been saved.", "Save", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            // Adds a note to the error message when Unlocked() does not return 1.
            string reason = _pdf.Unlocked() == 1 ? string.Empty : " The PDF library is not unlocked.";
            MessageBox.Show($"The signed PDF could not be written (PDF library error {_pdf.LastErrorCode()}).{reason}", "Save", MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        private void LstFields_DoubleClick(object sender, EventArgs e)
        {
            // Signs the clicked field even if it is already signed. If the signer then asks for
            // the next one, CmdSign_Click carries on; the clicked field is now signed, so it moves
            // to the first unsigned field.
            if (lstFields.SelectedItem is ListBoxField item && SignField(item))
                CmdSign_Click(sender, e);
        }

        private void LstFields_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Renders only when the field is on a different page, so picking fields on the current
            // page does not redraw.
            if (lstFields.SelectedItem is ListBoxField item && _fields[item.FieldNumber].PageNumber != _page)
                ShowPage(_fields[item.FieldNumber].PageNumber);
        }

        /// <summary>
        /// Renders the current page again at the new zoom.
        /// </summary>
        private void CboZoom_SelectedIndexChanged(object sender, EventArgs e)
        {
            ShowPage(_page);
        }

        private void CmdPrevPage_Click(object sender, EventArgs e)
        {
            ShowPage(_page - 1);
        }

        private void CmdNextPage_Click(object sender, EventArgs e)
        {
            ShowPage(_page + 1);
        }

        private void InitializeComponent()
        {
            pnlTools = new Panel();
            cboZoom = new ComboBox();
            cmdPrevPage = new Button();
            lblPage = new Label();
            cmdNextPage = new Button();
            cmdSign = new Button();
            cmdSave = new Button();
            lstFields = new ListBox();
            pnlPage = new Panel();
            pbPage = new PictureBox();
            pnlTools.SuspendLayout();
            pnlPage.SuspendLayout();
            SuspendLayout();
            // 
            // cboZoom
            // 
            cboZoom.DropDownStyle = ComboBoxStyle.DropDownList;
            cboZoom.DisplayMember = "Text";
            cboZoom.Items.AddRange(new object[] {
                new ZoomObject("50%", 0.5), new ZoomObject("75%", 0.75), new ZoomObject("100%", 1),
                new ZoomObject("125%", 1.25), new ZoomObject("150%", 1.5), new ZoomObject("200%", 2) });
            cboZoom.Location = new Point(8, 8);
            cboZoom.Name = "cboZoom";
            cboZoom.Size = new Size(80, 21);
            cboZoom.SelectedIndexChanged += CboZoom_SelectedIndexChanged;
            // 
            // cmdPrevPage
            // 
            cmdPrevPage.Location = new Point(100, 7);
            cmdPrevPage.Name = "cmdPrevPage";
            cmdPrevPage.Size = new Size(30, 23);
            cmdPrevPage.Text = "<";
            cmdPrevPage.Click += CmdPrevPage_Click;
            // 
            // lblPage
            // 
            lblPage.Location = new Point(134, 12);
            lblPage.Name = "lblPage";
            lblPage.Size = new Size(90, 16);
            lblPage.TextAlign = ContentAlignment.MiddleCenter;
            // 
            // cmdNextPage
            // 
            cmdNextPage.Location = new Point(228, 7);
            cmdNextPage.Name = "cmdNextPage";
            cmdNextPage.Size = new Size(30, 23);
            cmdNextPage.Text = ">";
            cmdNextPage.Click += CmdNextPage_Click;
            // 
            // cmdSign
            // 
            cmdSign.Location = new Point(280, 7);
            cmdSign.Name = "cmdSign";
            cmdSign.Size = new Size(75, 23);
            cmdSign.Text = "S&ign";
            cmdSign.Click += CmdSign_Click;
            // 
            // cmdSave
            // 
            cmdSave.Location = new Point(361, 7);
            cmdSave.Name = "cmdSave";
            cmdSave.Size = new Size(75, 23);
            cmdSave.Text = "&Save";
            cmdSave.Click += CmdSave_Click;
            // 
            // pnlTools
            // 
            pnlTools.Controls.Add(cboZoom);
            pnlTools.Controls.Add(cmdPrevPage);
            pnlTools.Controls.Add(lblPage);
            pnlTools.Controls.Add(cmdNextPage);
            pnlTools.Controls.Add(cmdSign);
            pnlTools.Controls.Add(cmdSave);
            pnlTools.Dock = DockStyle.Top;
            pnlTools.Name = "pnlTools";
            pnlTools.Size = new Size(784, 38);
            // 
            // lstFields
            // 
            lstFields.Dock = DockStyle.Left;
            lstFields.Name = "lstFields";
            lstFields.Size = new Size(220, 523);
            lstFields.DoubleClick += LstFields_DoubleClick;
            lstFields.SelectedIndexChanged += LstFields_SelectedIndexChanged;
            // 
            // pbPage
            // 
            pbPage.Location = new Point(0, 0);
            pbPage.Name = "pbPage";
            pbPage.SizeMode = PictureBoxSizeMode.AutoSize;
            // 
            // pnlPage
            // 
            pnlPage.AutoScroll = true;
            pnlPage.BackColor = Color.DarkGray;
            pnlPage.Controls.Add(pbPage);
            pnlPage.Dock = DockStyle.Fill;
            pnlPage.Name = "pnlPage";
            // 
            // PDFPage
            // 
            ClientSize = new Size(784, 561);
            Controls.Add(pnlPage);
            Controls.Add(lstFields);
            Controls.Add(pnlTools);
            Icon = Properties.Resources.BridaVia_NoDate;
            Name = "PDFPage";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Signature Stamp";
            Load += PDFPage_Load;
            pnlTools.ResumeLayout(false);
            pnlPage.ResumeLayout(false);
            ResumeLayout(false);
        }
    }
}
