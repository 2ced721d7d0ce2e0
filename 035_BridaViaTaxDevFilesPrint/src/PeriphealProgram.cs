namespace BridaVia.TaxDev.Files.Print
{
    /// <summary>
    /// Represents a program where it is possible to print a return. Along with Organizer and Pro Forma.
    /// </summary>
    public enum PeriphealProgram
    {
        /// <summary>
        /// No program is associated with this peripheal program instance.
        /// </summary>
        None = 0,

        /// <summary>
        /// Organizer.
        /// </summary>
        Organizer = 1,

        /// <summary>
        /// Pro Forma.
        /// </summary>
        Proforma = 2
    }
}
