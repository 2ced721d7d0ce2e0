/*
 * Shows and extends the conversation kept as one JSON object in the selected client's portal
 * folder. GetMessages and SendMessage both take the client from SelectedClient, get an S3 client
 * and key prefix from FrmSignatures.ClientS3, and read the file through ReadMessages. SendMessage
 * then appends the new message, uploads the whole list over the same key, and only on success
 * replaces MessageList and redraws. ShowMessages rebuilds the list view from MessageList, which is
 * the state that loading, sending and display share. ClearMessageUserMessageNotifications works on
 * its own, through the notification API.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using ApiServices;
using ApiServices.Models;
using Message = ApiServices.Models.Message;
using Newtonsoft.Json;
using ObroLin;
using WeifenLuo.WinFormsUI.Docking;

namespace LanraFen
{
    /// <summary>
    /// The Messenger tab: the conversation with the selected client. The conversation is kept as a
    /// Messages list (JSON) in the client's "AFF/Messages.json"; Direction 1 is from the client,
    /// 0 from the firm. A new client message also raises a Messenger notification, which this tab
    /// clears when it is opened.
    /// </summary>
    public class FrmMessenger : DockContent
    {
        /// <summary>
        /// Appended to the client prefix from ClientS3 to form the object key, so each client has
        /// one conversation file.
        /// </summary>
        public const string MessagesFile = "AFF/Messages.json";
        private ListView listViewMessages;
        private TextBox textBoxMessage;
        private Button buttonSend;
        private Panel panelSend;

        public FrmMessenger()
        {
            InitializeComponent();
        }

        /// <summary>The messages shown, oldest first.</summary>
        public List<Message> MessageList { get; private set; } = new List<Message>();

        /// <summary>
        /// Null when oApiGlobals is null; callers treat null or empty as no client and return
        /// without doing anything.
        /// </summary>
        private static string SelectedClient => ApplicationState.frmLanraFen.oApiGlobals?.SelectedClientPortalName;

        private static List<Message> ReadMessages(S3Utilities s3, string prefix)
        {
            byte[] bytes = s3.GetObjectS3(prefix + MessagesFile);
            // An empty object means no conversation yet; JSON that deserializes to null, or to a
            // null MessageList, also gives an empty list, so callers can always Add to the result.
            if (bytes.Length == 0) return new List<Message>();
            return JsonConvert.DeserializeObject<Messages>(Encoding.UTF8.GetString(bytes))?.MessageList ?? new List<Message>();
        }

        /// <summary>Reads the conversation with the selected client and shows it.</summary>
        public void GetMessages()
        {
            if (string.IsNullOrEmpty(SelectedClient)) return;
            S3Utilities s3 = FrmSignatures.ClientS3(SelectedClient, out string prefix);
            if (s3 == null) return;
            MessageList = ReadMessages(s3, prefix);
            ShowMessages();
        }

        /// <summary>Adds the firm's message to the conversation.</summary>
        public bool SendMessage(string text)
        {
            if (string.IsNullOrWhiteSpace(text) || string.IsNullOrEmpty(SelectedClient)) return false;
            S3Utilities s3 = FrmSignatures.ClientS3(SelectedClient, out string prefix);
            if (s3 == null) return false;
            GlobalsLite glb = ApplicationState.frmLanraFen.oApiGlobals;
            // Rereads the stored file rather than using MessageList, so the upload keeps messages
            // written to the file since the last GetMessages.
            List<Message> list = ReadMessages(s3, prefix);
            // Direction 0 marks the message as the firm's; ShowMessages labels anything other than
            // 1 as Firm.
            list.Add(new Message(text.Trim(), DateTime.Now, 0, glb.SelectedUserID, glb.LoggedInUserFirmID, glb.LoggedInUserFirmID));

            // UploadFiles takes file paths, so the list is written to a temp file first; finally
            // deletes it whether the upload succeeds, fails or throws.
            string temp = Path.GetTempFileName();
            try
            {
                File.WriteAllText(temp, JsonConvert.SerializeObject(new Messages(list)));
                UploadDownloadFileInfo file = new UploadDownloadFileInfo { FilePath = temp, S3Key = prefix + MessagesFile };
                s3.UploadFiles(new List<UploadDownloadFileInfo> { file });
                // On failure MessageList and the view stay unchanged, and the false result leaves
                // the typed text in the box, since buttonSend_Click clears it only on true.
                if (file.Result != TransmissionResultState.SUCCESSFUL) return false;
            }
            finally
            {
                File.Delete(temp);
            }
            MessageList = list;
            ShowMessages();
            return true;
        }

        public void ClearMessages()
        {
            // Empties only the view; MessageList keeps its messages until the next GetMessages or
            // send.
            listViewMessages.Items.Clear();
        }

        /// <summary>Removes the selected client's Messenger notifications.</summary>
        public void ClearMessageUserMessageNotifications()
        {
            GlobalsLite glb = ApplicationState.frmLanraFen.oApiGlobals;
            if (glb == null || glb.SelectedUserID <= 0) return;
            FrmLanraFen main = ApplicationState.frmLanraFen;
            // Sets the API call context before GetNotifications and RemoveNotifications, as
            // ClientS3 does before its own call.
            ApiOperations.SetBaseApiCall(main.Handle, ApplicationState.BaseApiUrl, main.oConnect.AccountNumber, glb.oUserToken.UserName, main.oConnect.loggedInPreparer);
            Notifications notifications = ApiOperations.GetNotifications("userid", glb.LoggedInUserFirmID.ToString(), true);
            // Keeps only Messenger notifications of the selected user and joins their ids with
            // "|", e.g. ids 12 and 15 give "12|15"; with no match the result is empty and no
            // remove call is made.
            string ids = string.Join("|", (notifications?.NotificationList ?? new List<Notification>())
                .Where(n => n.UserID == glb.SelectedUserID && n.NotificationType == (int)ApiOperations.NotificationTypes.Messenger).Select(n => n.ID));
            if (ids != "")
                ApiOperations.RemoveNotifications(glb.SelectedUserID.ToString(), glb.LoggedInUserFirmID.ToString(), ids);
        }

        private void ShowMessages()
        {
            // BeginUpdate and EndUpdate hold off repainting while every row is rebuilt.
            listViewMessages.BeginUpdate();
            listViewMessages.Items.Clear();
            foreach (Message m in MessageList)
            {
                // "g" is the current culture's short date with short time.
                ListViewItem item = listViewMessages.Items.Add(m.Date.ToString("g"));
                item.SubItems.Add(m.Direction == 1 ? "Client" : "Firm");
                item.SubItems.Add(m.Text);
            }
            listViewMessages.EndUpdate();
        }

        private void buttonSend_Click(object sender, EventArgs e)
        {
            if (SendMessage(textBoxMessage.Text))
                textBoxMessage.Text = "";
        }

        private void InitializeComponent()
        {
            listViewMessages = new ListView { Name = "listViewMessages", Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true, HeaderStyle = ColumnHeaderStyle.Nonclickable };
            listViewMessages.Columns.Add("Date", 140);
            listViewMessages.Columns.Add("From", 80);
            listViewMessages.Columns.Add("Message", 600);
            textBoxMessage = new TextBox { Name = "textBoxMessage", Dock = DockStyle.Fill, Multiline = true, MaxLength = 1000 };
            buttonSend = new Button { Name = "buttonSend", Text = "Send", Dock = DockStyle.Right, Width = 80 };
            buttonSend.Click += buttonSend_Click;
            panelSend = new Panel { Dock = DockStyle.Bottom, Height = 60, Padding = new Padding(4) };
            panelSend.Controls.Add(textBoxMessage);
            panelSend.Controls.Add(buttonSend);
            Controls.Add(listViewMessages);
            Controls.Add(panelSend);
            ClientSize = new Size(900, 500);
            Name = "FrmMessenger";
            Text = "Messenger";
        }
    }
}
