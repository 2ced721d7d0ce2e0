/*
 * Depth-first search of the visual tree for the first element whose exact runtime type is T;
 * returns null if none matches.
 */
using System.Windows;
using System.Windows.Media;

namespace Wpf.MelleTix
{
    public static class VisualTreeDescendantHelper
    {
        public static T GetDescendantByType<T>(this Visual element) where T : class
        {
            if (element == null)
                return default(T);

            // Exact type match, so subclasses of T are skipped.
            if (element.GetType() == typeof (T))
                return element as T;

            T dep = default(T);

            (element as FrameworkElement)?.ApplyTemplate();

            for (int i = 0; i < VisualTreeHelper.GetChildrenCount(element); i++)
            {
                dep = (VisualTreeHelper.GetChild(element, i) as Visual).GetDescendantByType<T>();
                if (dep != null)
                    break;
            }

            return dep;
        }
    }
}
