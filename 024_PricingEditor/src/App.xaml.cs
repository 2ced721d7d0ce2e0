using System;
using System.Windows;

namespace PricingEditor {
	/// <summary>
	/// Start of the pricing editor: PricingEditor.exe pricingPath product package [record] [mode].
	/// Organizer (ORG*) and proforma (PRF) products open the print-order window, all others the
	/// client pricing window. The windows show themselves and shut the program down when closed.
	/// </summary>
	public partial class App : Application {
		protected override void OnStartup(StartupEventArgs e) {
			base.OnStartup(e);
			string[] args = e.Args;
			if (args.Length < 3) {
				MessageBox.Show("Usage: PricingEditor.exe pricingPath product package [record] [mode]", "Pricing Editor");
				Shutdown();
				return;
			}
			int recNum = 0;
			if (args.Length > 3) int.TryParse(args[3], out recNum);
			string ddmode = args.Length > 4 ? args[4] : "";
			try {
				string product = args[1].ToUpper();
				if (product.StartsWith("ORG") || product.Equals("PRF")) {
					new MainWindowClientOrgPro(args[0], args[1], args[2], recNum, ddmode);
				} else {
					new MainWindowClient(args[0], args[1], args[2], recNum, ddmode);
				}
			} catch (Exception ex) {
				MessageBox.Show(ex.Message, "Pricing Editor");
				Shutdown();
			}
		}
	}
}
