using System.Collections.Generic;

namespace BridaVia.TaxDev.Files.Print
{
    /// <summary>
    /// Represents a form in a print file.
    /// </summary>
    public class Form
    {
        /// <summary>
        /// Gets or sets the location (in bytes) of this form relative to the start of the print file that
        /// this form is stored in.
        /// </summary>
        public long Location { get; set; }

        /// <summary>
        /// Gets or sets the amount of bytes the fields in this form take up.
        /// </summary>
        public long Length { get; set; }

        /// <summary>
        /// Gets or sets the pricing number to uniquely identify every form in the 
        /// database that produces this print file.
        /// </summary>
        public short PricingNumber { get; set; }

        /// <summary>
        /// Gets or sets bits that determine this forms properties.
        /// 
        /// <para>Bit 0: If true this form cannot be opened by the 'Open Form' expert.</para>
        /// <para>Bit 1: If true this form cannot be rearranged.</para>
        /// <para>Bit 2: Dot matrix printout flag</para>
        /// <para>Bit 4: If true this form is for state returns and should be printed.</para>
        /// </summary>
        public short Flags { get; set; }

        /// <summary>
        /// Gets or sets the category that this form belongs in.
        /// 
        /// <para>0 - None</para>
        /// <para>2 - Estimates</para>
        /// <para>3 - State Return</para>
        /// <para>4 - Federal Copy</para>
        /// <para>5 - Worksheet</para>
        /// <para>6 - Extension</para>
        /// <para>7 - Schedules/Attachments</para>
        /// <para>8 - Federal Return</para>
        /// </summary>
        public short Category { get; set; }

        /// <summary>
        /// Gets or sets a value identifying the group this form belongs to.
        /// 
        /// <para>0 - If there are multiple file return this form the form belongs to the primary taxpayer.</para>
        /// <para>1 - Second taxpayer group (old joint versions)</para>
        /// <para>2 - Spouse (new versions)</para>
        /// <para>3 - None</para>
        /// </summary>
        public short GroupId { get; set; }

        private string formName = "";

        /// <summary>
        /// Gets or sets the name of this form.
        /// </summary>
        public string FormName
        {
            get { return formName; }
            set { formName = value ?? ""; }
        }

        /// <summary>
        /// Gets or sets additional data. Used to locate pages when printing an amended return 
        /// using the "Pages" pages style.
        /// <para>Bit 0: Original values form</para>
        /// <para>Bit 1: Applicable schedules (supporting schedules for amend return)</para>
        /// </summary>
        public short Extra { get; set; }



        /// <summary>
        /// Gets a read-only collection of fields in this form.
        /// </summary>
        public List<Field> Fields { get; } = new List<Field>();
    }
} 
