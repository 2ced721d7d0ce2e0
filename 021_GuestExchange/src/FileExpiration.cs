using System;
using System.Drawing;
using System.Windows.Forms;

namespace GuestExchange
{
    /// <summary>
    /// Asks for a new expiration date for an outgoing exchange. OK returns the chosen day (at the time of
    /// day of the old date) in expireDateOut; the calendar starts at today.
    /// </summary>
    public class FileExpiration : Form
    {
        public DateTime expireDateOut;
        private readonly DateTime existDate;
        private readonly MonthCalendar calExpiration = new MonthCalendar();
        private readonly Button btnOk = new Button();
        private readonly Button btnCancel = new Button();

        public FileExpiration(DateTime existDateIn)
        {
            existDate = existDateIn;
            expireDateOut = existDateIn;

            Text = "Edit Expiration";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;

            calExpiration.Name = "calExpiration";
            calExpiration.Location = new Point(12, 12);
            calExpiration.MaxSelectionCount = 1;
            calExpiration.MinDate = DateTime.Today;
            calExpiration.SelectionStart = existDateIn.Date < DateTime.Today ? DateTime.Today : existDateIn.Date;

            btnOk.Name = "btnOk";
            btnOk.Text = "&OK";
            btnOk.Location = new Point(12, 190);
            btnOk.Click += btnOk_Click;
            btnCancel.Name = "btnCancel";
            btnCancel.Text = "&Cancel";
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.Location = new Point(100, 190);

            AcceptButton = btnOk;
            CancelButton = btnCancel;
            ClientSize = new Size(260, 225);
            Controls.Add(calExpiration);
            Controls.Add(btnOk);
            Controls.Add(btnCancel);
        }

        /// <summary>The day the user picked (for callers that set it without the calendar).</summary>
        public DateTime SelectedDate
        {
            get => calExpiration.SelectionStart;
            set => calExpiration.SelectionStart = value;
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            expireDateOut = SelectedDate.Date + existDate.TimeOfDay;
            DialogResult = DialogResult.OK;
        }
    }
}
