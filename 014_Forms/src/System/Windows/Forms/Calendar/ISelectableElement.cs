/*
 * Declares the read-only bounds rectangle and selected flag for selectable calendar elements.
 */
using System;
using System.Drawing;

namespace System.Windows.Forms.Calendar
{
    public interface ISelectableElement
    {
        Rectangle Bounds { get; }
        Boolean Selected { get; }
    }
}
