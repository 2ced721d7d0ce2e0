using System.Collections.Generic;

namespace MVCWEBAPI.Models
{
    /// <summary>
    /// One input field on a generic screen. ComboItems is not created here, so it stays null until
    /// something assigns it.
    /// </summary>
    public class GenericInput
    {
        public string DisplayName { get; set; }         // This is the visible name of the input
        public string Type { get; set; }                // Optional: this might determine type of control
        public string Value { get; set; }               // This is the value to be entered by the user
        public string UniqueIdentifier { get; set; }    // Every input element should have a unique identifier for data consistency
        public double InputNumber { get; set; }         // A number value if applicable
        public string ComboOptionsString { get; set; }  // A comma delimited option string composed that creates a combo box.
        public List<string> ComboItems { get; set; }    // Interpreted combobox options
        public bool valueobject { get; set; }
    }
}
