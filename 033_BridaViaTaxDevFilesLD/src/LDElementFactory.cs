using System;

namespace BridaVia.TaxDev.Files.LD
{
    /// <summary>
    /// Chooses the element class from the first character of a line.
    /// </summary>
    public class LDElementFactory : ILDElementFactory
    {
        /// <summary>
        /// Builds an appropriate LD Element according to the type of the LD Line
        /// </summary>
        /// <param name="ldLine">The LD line to create an object from</param>
        /// <returns>The appropriate ILD Element corresponding to the line passed</returns>
        public ILDElement GetLDElement(string ldLine)
        {
            if (String.IsNullOrEmpty(ldLine))
            {
                // An empty line is rejected here, before ldLine[0] would throw an index error.
                throw LDException.InvalidLineFormat.Invoke("factory line", "passed", (ldLine == null ? "null" : "empty"));
            }

            char type = ldLine[0];
            // The match is case-sensitive; a lower-case type letter falls to the default case and
            // is reported as an invalid type.
            switch (type)
            {
                case '\'':
                    return new LDComment(ldLine);
                case 'T':
                    return new LDText(ldLine);
                case 'L':
                    return new LDLine(ldLine);
                case 'G':
                    return new LDGlyph(ldLine);
                case 'S':
                    return new LDShader(ldLine);
                case 'X':
                    return new LDCheckbox(ldLine);
                case 'D':
                    return new LDLeaderDots(ldLine);
                default:
                    throw LDException.InvalidLineValue.Invoke("type", type.ToString(), ldLine);
            }
        }
    }
}
