/*
 * Gathers shared helpers for the pricing editor window: fixed lists that fill its drop-downs,
 * loading and saving user preferences as XML at a fixed path, a save permission check, and regex
 * search forward and backward through the record grid. It also builds a sectioned product list
 * from file names and menus for tag colours and column visibility. The grid helpers reach row
 * properties by name through reflection, so they work with any row type that has the named
 * properties. Load and save share one XmlSerializer that is created on first use.
 */
using System;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using System.Linq;

namespace PricingEditor {
	public static class Tools {
		/// <summary>
		/// canUserSave compares the current Windows user name against this list without regard to
		/// case.
		/// </summary>
		public static readonly string[] federalUsers = { "devuser01", "devuser02", "devuser03", "devuser04", "devuser05", "devuser06", "devuser07", "devuser08", "devuser09", "devuser10", "devuser11", "devuser12", "devuser13" };
		public static readonly string converter = "pricingConverter.exe";
		public static readonly string converterPre16 = "pricingConverterPre16.exe";
		/// <summary>
		/// Matches only a bare drive root such as C:\ whose letter is none of a, b, h, f, d, o or
		/// x, in either case.
		/// </summary>
		public static Regex allowedDrives = new Regex(@"^[^abhfdox]:\\$", RegexOptions.IgnoreCase);
		/// <summary>
		/// Any drive letter, then \source followed by exactly two more characters and nothing
		/// after; belritecFolder below has the same shape.
		/// </summary>
		public static Regex sourceFolder = new Regex(@"^.:\\source..$", RegexOptions.IgnoreCase);
		public static Regex belritecFolder = new Regex(@"^.:\\belritec..$", RegexOptions.IgnoreCase);
		public static string helpLocation = @"..\Help\DaltaNia.CHM";
		private static string userPreferencesPath = @"c:\BridaViaTools\PricingEditor\PricingEditor.config";
		/// <summary>
		/// Created by whichever of loadUserPreferences or saveUserPreferences runs first, then
		/// reused by both.
		/// </summary>
		private static XmlSerializer serializerUserPreferences;

		/// <summary>
		/// Disabled entries act as headings that cannot be picked; Show All has no value, which
		/// sets it apart from the category filters.
		/// </summary>
		public static List<CustomDropDownItem> getViewFilterList() {
			return new List<CustomDropDownItem> {
				new CustomDropDownItem { display = "View Filter", isEnabled = false },
				new CustomDropDownItem { display = "Show All" },
				new CustomDropDownItem { display = "Filters by Category", isEnabled = false },
				new CustomDropDownItem { display = "All Forms Only", value = "All forms only" },
				new CustomDropDownItem { display = "Forms", value = "Forms" },
				new CustomDropDownItem { display = "EF", value = "EF" },
				new CustomDropDownItem { display = "Bank", value = "Bank" },
				new CustomDropDownItem { display = "Worksheets", value = "Worksheets" },
				new CustomDropDownItem { display = "Miscellaneous", value = "Miscellaneous" },
				new CustomDropDownItem { display = "Statements", value = "Statements" },
				new CustomDropDownItem { display = "Per Item Charges", value = "Per Item Charges" },
			};
		}

		/// <summary>
		/// value names a copy field and value2 the matching order property of the record view
		/// models, for example Client pairs clientcopy with orderclient; Default pairs all with
		/// ordermain.
		/// </summary>
		public static List<CustomDropDownItem> getFormOrderList() {
			return new List<CustomDropDownItem> {
				new CustomDropDownItem { display = "Form Order", isEnabled = false },
				new CustomDropDownItem { display = "Default", value = "all", value2 = "ordermain" },
				new CustomDropDownItem { display = "Sign", value = "signcopy", value2 = "ordersetef" },
				new CustomDropDownItem { display = "Est/Ext", value = "estcopy", value2 = "ordersetest" },
				new CustomDropDownItem { display = "Client", value = "clientcopy", value2 = "orderclient" },
				new CustomDropDownItem { display = "Preparer", value = "prepcopy", value2 = "orderprep" },
				new CustomDropDownItem { display = "Fed/St", value = "fedstcopy", value2 = "orderfedst" },
				new CustomDropDownItem { display = "K1", value = "k1copy", value2 = "orderk1" },
				new CustomDropDownItem { display = "Bill", value = "bill", value2 = "orderbill" },
			};
		}

		/// <summary>
		/// Any failure, whether a missing file or XML that does not fit UserPreferences, is
		/// swallowed and yields fresh preferences with an empty columns list, so callers never
		/// receive null.
		/// </summary>
		public static UserPreferences loadUserPreferences() {
			UserPreferences userPreferences;
			try {
				if (serializerUserPreferences == null) { serializerUserPreferences = new XmlSerializer(typeof(UserPreferences)); }
				StreamReader reader = new StreamReader(userPreferencesPath);
				userPreferences = (UserPreferences) serializerUserPreferences.Deserialize(reader);
				reader.Close();
			} catch (Exception) {
				userPreferences = new UserPreferences {
					columns = new List<UserPreferencesColumnProperties>(),
				};
			}
			return userPreferences;
		}

		/// <summary>
		/// Null input is ignored and nothing is written.
		/// </summary>
		public static void saveUserPreferences(UserPreferences userPreferences) {
			if (userPreferences != null) {
				try {
					XmlDocument output = new XmlDocument();
					if (serializerUserPreferences == null) { serializerUserPreferences = new XmlSerializer(typeof(UserPreferences)); }
					// Mapping the empty prefix to the empty namespace keeps the serializer from
					// writing the default xsi and xsd namespace declarations on the root element.
					XmlSerializerNamespaces noNamespace = new XmlSerializerNamespaces();
					noNamespace.Add("", "");
					// Creates the folder named in the path if it is not there yet, since saving
					// into a missing directory would fail.
					new FileInfo(userPreferencesPath).Directory.Create();
					// The XML is produced fully in memory and loaded into an XmlDocument, so the
					// file on disk is only touched by Save.
					using (MemoryStream stream = new MemoryStream()) {
						serializerUserPreferences.Serialize(stream, userPreferences, noNamespace);
						stream.Position = 0;
						output.Load(stream);
						output.Save(userPreferencesPath);
						stream.Close();
					}
				} catch (Exception) {
					// On any error the file is removed, so the next loadUserPreferences finds
					// nothing and falls back to defaults; a failed delete is ignored.
					try { File.Delete(userPreferencesPath); } catch (Exception) {}
				}
			}
		}

		public static bool canUserSave(string product) {
			// The conditional applies to the whole OR, giving true when the user is in
			// federalUsers or the product name is shorter than three characters. Because ||
			// short-circuits, product is only read when the user is not listed.
			return Tools.federalUsers.Contains(Environment.UserName, StringComparer.OrdinalIgnoreCase) || product.Length < 3 ? true : false;
		}

		/// <summary>
		/// Searches the rows after the current selection, wrapping past the end, for the first one
		/// where any listed field matches findStr as a case-insensitive regex, then selects,
		/// scrolls to and focuses it. An empty grid finds nothing and shows the not-found balloon.
		/// </summary>
		public static void selectNext(Window sender, DataGrid recordGrid, TextBox findStr, List<string> fields) {
			// With no selection the last row counts as current, so the search begins at row 0.
			if (recordGrid.SelectedIndex < 0) recordGrid.SelectedIndex = recordGrid.Items.Count - 1;
			try {
				Regex searchRegex = new Regex(findStr.Text, RegexOptions.IgnoreCase);
				bool found = false;
				// Indexes wrap by modulo and stop on reaching the selected row, which is not
				// itself searched: with 5 rows and row 3 selected, rows 4, 0, 1 and 2 are checked.
				for (int i = recordGrid.SelectedIndex + 1; recordGrid.Items.Count > 0 && i % recordGrid.Items.Count != recordGrid.SelectedIndex; i++) {
					object row = recordGrid.Items[i % recordGrid.Items.Count];
					foreach (string field in fields) {
						string value;
						// num is an int property, so it is turned into text first; every other
						// field is cast to string and has to be a string property.
						if (field.Equals("num")) {
							value = (string)((int)row.GetType().GetProperty(field).GetValue(row, null)).ToString() ?? "";
						} else {
							value = (string)row.GetType().GetProperty(field).GetValue(row, null);
						}
						if (!found && value != null && searchRegex.IsMatch(value)) { 
							// Selecting the match changes SelectedIndex. The post-decrement is
							// undone by the loop's i++, so i modulo the count then equals the new
							// selection and the loop ends. The found flag stops later fields of
							// the same row from selecting again.
							recordGrid.SelectedIndex = i-- % recordGrid.Items.Count;
							recordGrid.ScrollIntoView(recordGrid.SelectedItem);
							recordGrid.Focus();
							found = true;
						}
					}
				}
				if (!found) new BalloonPopout(sender, findStr, "Search Query Not Found", BalloonPopout.Position.Left).Show();
			} catch (ArgumentException) {
				new BalloonPopout(sender, findStr, "Invalid Search Query", BalloonPopout.Position.Left).Show();
			}
		}

		/// <summary>
		/// Mirror of selectNext that walks toward the top of the grid and wraps around to the last
		/// row.
		/// </summary>
		public static void selectPrevious(Window sender, DataGrid recordGrid, TextBox findStr, List<string> fields) {
			if (recordGrid.SelectedIndex < 1) recordGrid.SelectedIndex = recordGrid.Items.Count;
			try {
				Regex searchRegex = new Regex(findStr.Text, RegexOptions.IgnoreCase);
				bool found = false;
				// With 5 rows and row 2 selected, rows 1, 0, 4 and 3 are checked. After a match
				// the loop keeps going until it comes back to the new selection, and found keeps
				// that first match.
				for (int i = recordGrid.SelectedIndex - 1; i != recordGrid.SelectedIndex; i--) {
					// Wraps from before the first row to the last; the break covers the case where
					// the wrapped index is the selected row itself.
					if (i < 0) i = recordGrid.Items.Count - 1;
					if (i == recordGrid.SelectedIndex) break;
					object row = recordGrid.Items[i];
					foreach (string field in fields) {
						string value;
						if (field.Equals("num")) {
							value = (string) ((int) row.GetType().GetProperty(field).GetValue(row, null)).ToString() ?? "";
						} else {
							value = (string) row.GetType().GetProperty(field).GetValue(row, null);
						}
						if (!found && value != null && searchRegex.IsMatch(value)) {
							recordGrid.SelectedIndex = i;
							recordGrid.ScrollIntoView(recordGrid.SelectedItem);
							recordGrid.Focus();
							found = true;
						}
					}
				}
				if (!found) new BalloonPopout(sender, findStr, "Search Query Not Found", BalloonPopout.Position.Left).Show();
			} catch (ArgumentException) {
				new BalloonPopout(sender, findStr, "Invalid Search Query", BalloonPopout.Position.Left).Show();
			}
		}

		/// <summary>
		/// Groups data file names into Federal, States and Michigan Cities sections of packages,
		/// each package listing the extensions found for it.
		/// </summary>
		public static List<CustomDropDownItem> buildProductList(IEnumerable<string> files) {
			Dictionary<string, CustomDropDownItem> extensions = new Dictionary<string, CustomDropDownItem>();
			Dictionary<string, CustomDropDownItem> packages = new Dictionary<string, CustomDropDownItem>();
			ComboBoxSection federal = new ComboBoxSection("Federal");
			ComboBoxSection states = new ComboBoxSection("States");
			ComboBoxSection cities = new ComboBoxSection("Michigan Cities");
			List<string> michiganCities = new List<string> { "AC", "BC", "BH", "BR", "DT", "EL", "FT", "GC", "GR", "HC", "HP", "HU", "IC", "JC", "LN", "LP", "MC", "MH", "PC", "PH", "PT", "SF", "SG", "WL", "WM" };
			char[] separator = { '_', '.' };

			foreach (string file in files) {
				// Names split on both _ and ., so FED_XYZ.dat gives FED as the package and XYZ as
				// the extension; a name with neither separator is skipped.
				string[] split = file.Split(separator);
				if (split.Length >= 2) {
					// One item is kept per distinct extension and shared by every package that has
					// it.
					if (!extensions.ContainsKey(split[1])) extensions.Add(split[1], new CustomDropDownItem { value = split[1] });
					CustomDropDownItem extension = extensions[split[1]];

					ComboBoxSection section;
					// The section choice ignores case, but the dictionary keys below do not, so
					// fed and FED become separate packages in the same section.
					if (split[0].ToUpper().Equals("FED") || split[0].ToUpper().StartsWith("ORG") || split[0].ToUpper().Equals("PRF") || split[0].ToUpper().Equals("GF")) {
						section = federal;
					} else if (michiganCities.Contains(split[0].ToUpper())) {
						section = cities;
					} else {
						section = states;
					}

					// A package joins its section once, at its first file. Later files only add
					// extensions, and the same extension is added again if several files for one
					// package share it.
					if (!packages.ContainsKey(split[0])) {
						CustomDropDownItem package = new CustomDropDownItem { value = split[0] };
						section.children.Add(package);
						packages.Add(split[0], package);
					}
					packages[split[0]].packageList.Add(extension);
				}
			}

			CustomDropDownItem.populateProductDisplay(federal.children);
			CustomDropDownItem.populateProductDisplay(states.children);
			CustomDropDownItem.populateProductDisplay(cities.children);
			CustomDropDownItem.populatePackageDisplay(extensions.Values.ToList());

			List<CustomDropDownItem> productList = new List<CustomDropDownItem>();
			// items is read once per section, since each read indents the children again. Empty
			// sections are left out.
			if (federal.children.Count > 0) productList.AddRange(federal.items);
			if (states.children.Count > 0) productList.AddRange(states.items);
			if (cities.children.Count > 0) productList.AddRange(cities.items);
			// Sorts the package list of each item in the result with PackageSortComparer.
			productList.ForEach(x => { x.packageList.Sort(new PackageSortComparer()); });

			return productList;
		}
		/// <summary>
		/// Adds eight tag menu items, then wires the click handler and background colour on every
		/// item in parent, including any added before this call.
		/// </summary>
		public static void buildTagColors(MenuItem parent, RoutedEventHandler menuItem_Click) {
			TagColorConverter converter = new TagColorConverter();
			parent.Items.Add(new MenuItem { Header = "None" });
			parent.Items.Add(new MenuItem { Header = "Deleted" });
			parent.Items.Add(new MenuItem { Header = "See Notes" });
			parent.Items.Add(new MenuItem { Header = "Swapped" });
			parent.Items.Add(new MenuItem { Header = "Added" });
			parent.Items.Add(new MenuItem { Header = "Add Next Year" });
			parent.Items.Add(new MenuItem { Header = "Changed" });
			parent.Items.Add(new MenuItem { Header = "Delete Next Year" });
			foreach (MenuItem item in parent.Items) {
				item.Click += menuItem_Click;
				// The lower-cased header, such as see notes, is the key passed to
				// TagColorConverter.
				item.Background = (Brush) converter.Convert(item.Header.ToString().ToLower(), null, null, null);
			}
		}

		/// <summary>
		/// Applies the clicked tag's name, lower-cased, to the tagColor of each selected row, with
		/// None stored as an empty string.
		/// </summary>
		public static void setRecordColor(DataGrid recordGrid, MenuItem sender) {
			// Called twice so that both a pending cell edit and its row edit are dropped before
			// the rows are changed under the grid.
			recordGrid.CancelEdit();
			recordGrid.CancelEdit();
			string color = sender.Header.ToString().ToLower();
			if (color.Equals("none")) color = "";
			foreach (var item in recordGrid.SelectedItems) {
				item.GetType().GetProperty("tagColor").SetValue(item, color);
			}
			recordGrid.SelectedItems.Clear();
		}

		/// <summary>
		/// Builds one checkable entry per grid column, ticked when the column is visible, with
		/// property keeping the column's SortMemberPath. Checking and unchecking both call the same
		/// handler.
		/// </summary>
		public static List<CustomMenuItem> buildShowHideColumnMenu(DataGrid recordGrid, RoutedEventHandler showHideColumnMenuChanged) {
			List<CustomMenuItem> output = new List<CustomMenuItem>();
			foreach (DataGridColumn column in recordGrid.Columns) {
				// StaysOpenOnClick keeps the menu open so several columns can be toggled in one
				// go.
				output.Add(new CustomMenuItem { Header = column.Header, IsCheckable = true, IsChecked = column.Visibility == Visibility.Visible, property = column.SortMemberPath, StaysOpenOnClick = true });
			}
			foreach (CustomMenuItem item in output) {
				item.Checked += showHideColumnMenuChanged;
				item.Unchecked += showHideColumnMenuChanged;
			}
			return output;
		}

		public static void columnVisibilityChanged(DataGrid recordGrid, MenuItem sender) {
			foreach (DataGridColumn column in recordGrid.Columns) {
				// Columns are matched to the menu item by header using Equals, so columns that
				// share a header all change together.
				if (sender.Header.Equals(column.Header)) column.Visibility = (bool) sender.IsChecked ? Visibility.Visible : Visibility.Collapsed;
			}
		}
	}

	/// <summary>
	/// Menu item that also carries the SortMemberPath of the grid column it controls.
	/// </summary>
	public class CustomMenuItem : MenuItem {
		public string property { get; set; }
	}
	/// <summary>
	/// Holds a titled group of drop-down items for the product list.
	/// </summary>
	public class ComboBoxSection {
		public ComboBoxSection(string title) {
			this.title = title;
			children = new List<CustomDropDownItem>();
		}
		public string title { get; set; }
		public List<CustomDropDownItem> children { get; }
		/// <summary>
		/// Builds a new list on each read, with a disabled title item first and then the same child
		/// objects, not copies.
		/// </summary>
		public List<CustomDropDownItem> items {
			get {
				List<CustomDropDownItem> items = new List<CustomDropDownItem> { new CustomDropDownItem { display = title, isEnabled = false } };
				children.ForEach(x => x.display = $"    {x.display}");
				items.AddRange(children);
				return items;
			}
		}
	}
}
