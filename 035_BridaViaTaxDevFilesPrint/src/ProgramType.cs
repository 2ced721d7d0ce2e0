namespace BridaVia.TaxDev.Files.Print
{
    /// <summary>
    /// Represents the type of organizer program run. Along with Organizer and Pro Forma.
    /// </summary>
    public enum ProgramType
    {
        /// <summary>
        /// No program is associated with this program type instance.
        /// </summary>
        None = 0,

        /// <summary>
        /// Organizer (Summary).
        /// </summary>
        Summary = 1,

        /// <summary>
        /// Organizer (Comprehensive).
        /// </summary>
        Comprehensive = 2,

        /// <summary>
        /// Organizer (New Client).
        /// </summary>
        NewClient = 3
    }
}
