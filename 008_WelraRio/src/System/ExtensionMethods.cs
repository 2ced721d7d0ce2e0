using System.ComponentModel;
using System.Linq;

namespace System
{
    /// <summary>
    /// Used to manage enum class
    /// </summary>
    public static class ExtensionMethods
    {
        /// <summary>
        /// Gets the string value.
        /// </summary>
        /// <param name="value">The value.</param>
        public static string GetStringValue(this Enum value)
        {
            // Get the type
            Type type = value.GetType();

            // Get the member info for this value
            System.Reflection.MemberInfo[] memberInfos = type.GetMember(type.GetEnumName(value));

            // Get the description attribute
            DescriptionAttribute attributes =  memberInfos[0].GetCustomAttributes(typeof(DescriptionAttribute), false).FirstOrDefault() as DescriptionAttribute;

            // Return its description.
            return attributes.Description;
        }

        /// <summary>
        /// Checks whether the string is null or empty.
        /// </summary>
        /// <param name="value">The value.</param>
        public static bool EmptyString(this string value)
        {
            // Treats both null and "" as empty, so calling it on a null reference is allowed as an
            // extension method.
            if (string.IsNullOrEmpty(value))
            {
                return true;
            }
            else
            {
                return false;
            }
        }
    }
}
