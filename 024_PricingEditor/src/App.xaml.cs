using System;
using System.Windows;
using BridaVia.TaxDev.Files.Pricing;

namespace PricingEditor {
	/// <summary>
	/// Start of the pricing editor: PricingEditor.exe pricingPath product package [record] [mode],
	/// or PricingEditor.exe groups|history pricingFile.
	/// Organizer (ORG*) and proforma (PRF) products open the print-order window, all others the
	/// client pricing window. The windows show themselves and shut the program down when closed.
	/// </summary>
	public partial class App : Application {
		protected override void OnStartup(StartupEventArgs e) {
			base.OnStartup(e);
			string[] args = e.Args;
			// PricingEditor.exe groups|history pricingFile: the group editor or the revision
			// history of one XML pricing file. Both windows hide when closed, which saves the file,
			// as the main windows do on closing, and ends the program.
			bool groups = args.Length == 2 && args[0].Equals("groups", StringComparison.OrdinalIgnoreCase);
			if (groups || args.Length == 2 && args[0].Equals("history", StringComparison.OrdinalIgnoreCase)) {
				PricingData pricingData;
				try {
					pricingData = new PricingData { filePath = args[1], data = PricingTools.loadPricing(args[1]) };
				} catch (Exception ex) {
					MessageBox.Show(ex.Message, "Pricing Editor");
					Shutdown();
					return;
				}
				Window window = groups ? (Window)new Grouper(pricingData) : new PricingComparer(pricingData);
				window.IsVisibleChanged += (sender, visible) => {
					if (window.IsVisible) return;
					PricingTools.savePricing(pricingData.filePath, pricingData.data);
					Shutdown();
				};
				window.Show();
				return;
			}
			if (args.Length < 3) {
				MessageBox.Show("Usage: PricingEditor.exe pricingPath product package [record] [mode]\nor: PricingEditor.exe groups|history pricingFile", "Pricing Editor");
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
