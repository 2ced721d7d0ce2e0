using System.Collections.Generic;
using System.Linq;
namespace System
{
    public class ListBoxField
    {
        /// <summary>
        /// Ctor - Constructor that takes in a few parameters
        /// </summary>
        /// <param name="inText">The SignerFormName which is Signer Name@Form</param>
        /// <param name="inSignedState">The SignedState which is unsigned,signed or invalid</param>
        /// <param name="inFieldNumber">An assigned number to the field</param>
        public ListBoxField(string inText, string inSignedState, int inFieldNumber)
        {

            // FieldName keeps the full input text, including any part removed below.
            FieldName = inText;
            string FieldValue;
            // if the text has a '=' in it, drop everything from the last one on.
            if (inText.LastIndexOf("=") > 0)
            {
                // Only a '=' after position 0 is cut, so "Ann=x=y" becomes "Ann=x" and the
                // remaining '=' is parsed as the login marker below.
                FieldValue = inText.Remove(inText.LastIndexOf("="));
            }
            else
            {
                FieldValue = inText;
            }
            FieldNumber = inFieldNumber;
            SignedState = inSignedState;

            // Expected shape is Signer@Form=Login or Signer=Login@Form; a marker at index 0 counts
            // as absent.
            var atIndex = FieldValue.IndexOf("@", StringComparison.Ordinal);
            var loginIndex = FieldValue.IndexOf("=", StringComparison.Ordinal);


            if (atIndex > 0 || loginIndex > 0)
            {
                if (loginIndex > 0)
                {
                    if (atIndex > 0)
                    {
                        // The length is the distance to the next marker, or the rest of the string
                        // when that marker comes earlier. For "Ann=jd@1040" the login is "jd" and
                        // the form is "1040".
                        Login = FieldValue.Substring(loginIndex, NonZeroMin(atIndex - loginIndex, FieldValue.Length - loginIndex));
                        Login = Login.Replace("=", string.Empty);
                    }
                    else
                    {
                        Login = FieldValue.Substring(loginIndex, (FieldValue.Length - loginIndex));
                        Login = Login.Replace("=", "");
                    }

                }
                if (atIndex > 0)
                {

                    if (loginIndex > 0)
                    {

                        FormName = FieldValue.Substring(atIndex, NonZeroMin(loginIndex - atIndex, FieldValue.Length - atIndex));
                        FormName = FormName.Replace("@", string.Empty);
                    }
                    else
                    {
                        FormName = FieldValue.Substring(atIndex, (FieldValue.Length - atIndex));
                        FormName = FormName.Replace("@", string.Empty);
                    }
                }
                // NonZeroMin picks the first marker present, so "Ann@1040" gives signer "Ann";
                // FormName and Login stay null when their marker is missing.
                SignerName = FieldValue.Substring(0, NonZeroMin(atIndex, loginIndex));
            }
            else
            {
                SignerName = FieldValue;
            }
        }


        /// <summary>
        /// Ctor- Default Constructor
        /// </summary>
        public ListBoxField()
        {
        }



        public string SignerName { get; set; }
        public string FormName { get; set; }
        public string Login { get; set; }

        public string SignedState { get; set; }
        public int FieldNumber { get; set; }
        public string FieldName { get; set; }

        /// <summary>
        /// Returns the Non-Zero mininum value of two ints
        /// </summary>
        /// <param name="firstNumber">first number</param>
        /// <param name="secondNumber">second number</param>
        /// <returns>integer value</returns>
        private int NonZeroMin(int firstNumber, int secondNumber)
        {
            // Values below 1 mean the marker was not found or lies before the other one, so the
            // other value wins.
            if (firstNumber < 1)
                return secondNumber;
            if (secondNumber < 1)
                return firstNumber;
            return (firstNumber < secondNumber) ? firstNumber : secondNumber;
        }

        /// <summary>
        /// Override ToString method.
        /// Returns the Signed state, the Signer Name and the Form Name
        /// </summary>
        public override string ToString()
        {
            // SignerName must be set or this throws; the default constructor leaves it null.
            return
                string.IsNullOrEmpty(SignerName.Trim()) ? $"{SignedState}" :
                $"{SignedState} - {SignerName.Trim()} on {FormName}";
        }

    }
}
