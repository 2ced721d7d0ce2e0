using System.Collections.Generic;

namespace PricingEditor {
	/// <summary>
	/// The editor's saved settings, read and written as XML by Tools.loadUserPreferences and
	/// Tools.saveUserPreferences.
	/// </summary>
	public class UserPreferences {
		public List<UserPreferencesColumnProperties> columns { get; set; }
	}

	/// <summary>
	/// One entry of the saved column settings; callers create the list and hold no values in it yet.
	/// </summary>
	public class UserPreferencesColumnProperties {
	}
}
