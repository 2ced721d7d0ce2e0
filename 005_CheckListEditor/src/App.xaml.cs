using System;
using System.IO;
using System.Windows;
using System.Xml.Serialization;
using TaxDev.Files.Checklist;

namespace CheckListEditor {
	/// <summary>
	/// Start of the checklist previewer: CheckListEditor.exe checklists.xml. It reads the checklist
	/// file and opens the previewer on it; addLog keeps the program's log.
	/// </summary>
	public partial class App : Application {
		/// <summary>
		/// The log file, CheckListEditor.log in the user's temporary folder.
		/// </summary>
		public static readonly string logPath = Path.Combine(Path.GetTempPath(), "CheckListEditor.log");

		/// <summary>
		/// Appends one time-stamped line to the log; a log that cannot be written is skipped.
		/// </summary>
		public static void addLog(string text) {
			try {
				File.AppendAllText(logPath, DateTime.Now.ToString("s") + " " + text + Environment.NewLine);
			} catch (Exception) { }
		}

		protected override void OnStartup(StartupEventArgs e) {
			base.OnStartup(e);
			if (e.Args.Length < 1) {
				MessageBox.Show("Usage: CheckListEditor.exe checklists.xml", "Belritec Software - Custom editor");
				Shutdown();
				return;
			}
			checklists checklists;
			try {
				using (var reader = new StreamReader(e.Args[0])) {
					checklists = (checklists)new XmlSerializer(typeof(checklists)).Deserialize(reader);
				}
			} catch (Exception ex) {
				addLog("loaderror:" + ex.Message);
				MessageBox.Show("The checklist file could not be read: " + ex.Message, "Belritec Software - Custom editor");
				Shutdown();
				return;
			}
			new Window {
				Title = "Checklist Preview - " + Path.GetFileName(e.Args[0]),
				Width = 400,
				Height = 500,
				Content = new Previewer(checklists)
			}.Show();
		}
	}
}
