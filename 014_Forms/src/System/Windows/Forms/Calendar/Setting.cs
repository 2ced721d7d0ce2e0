/*
 * Declares an internal class in the calendar namespace with no members.
 */
namespace System.Windows.Forms.Calendar
{
    class Setting
    {
    }
}
