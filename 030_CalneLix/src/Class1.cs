/*
 * Declares an empty placeholder class in the CalneLix namespace.
 */
namespace CalneLix
{
    public class Class1
    {
    }
}
