/*
 * Defines a void delegate type that takes one AuthResult value.
 */
namespace System.Windows.Forms.Calendar
{
    public delegate void AuthCompletedCallback(AuthResult result);
}
