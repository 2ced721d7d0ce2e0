/*
 * Names three display modes; Regular is zero, so it is the default.
 */
namespace Wpf.MelleTix.PG
{
    public enum DisplayMode
    {
        Regular = 0,
        XML = 1,
        EFID = 2
    }
}
