using System.Linq;
using System.Windows;
using System.Windows.Controls;

namespace Wpf.MelleTix
{
    /// <summary>
    /// Canvas that reports the farthest right and bottom edge of its children as its size, so a
    /// surrounding ScrollViewer can scroll to every child.
    /// </summary>
    public class AutosizeCanvas : Canvas
    {
        protected override Size MeasureOverride(Size constraint)
        {
            base.MeasureOverride(constraint);
            // DefaultIfEmpty keeps Max from throwing on no children; an unset Canvas.Left is NaN,
            // which is taken as zero, where Canvas draws such a child.
            double width = InternalChildren.OfType<UIElement>().DefaultIfEmpty(new UIElement()).Max(i => i.DesiredSize.Width + (double.IsNaN((double)i.GetValue(Canvas.LeftProperty)) ? 0 : (double)i.GetValue(Canvas.LeftProperty)));
            double height = InternalChildren.OfType<UIElement>().DefaultIfEmpty(new UIElement()).Max(i => i.DesiredSize.Height + (double.IsNaN((double)i.GetValue(Canvas.TopProperty)) ? 0 : (double)i.GetValue(Canvas.TopProperty)));
            // A NaN width or height is reported as zero instead.
            width = double.IsNaN(width) ? 0 : width;
            height = double.IsNaN(height) ? 0 : height;
            return new Size(width, height);
        }
    }
}
