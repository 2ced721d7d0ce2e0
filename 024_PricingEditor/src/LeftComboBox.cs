/*
 * Makes the ComboBox drop-down open below the box with its right edge lined up with the box's
 * right edge.
 */
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;

namespace PricingEditor
{
	public class LeftComboBox : ComboBox
	{
		public override void OnApplyTemplate()
		{
			base.OnApplyTemplate();

			Popup popup = GetTemplateChild("PART_Popup") as Popup;
			popup.Placement = PlacementMode.Custom;
			popup.CustomPopupPlacementCallback = CustomPopupPlacementCallback;
		}

		private static CustomPopupPlacement[] CustomPopupPlacementCallback(Size popupSize, Size targetSize, Point offset)
		{
			// A 200-wide box and a 300-wide popup give X = -100, so the popup extends to the left.
			return new System.Collections.Generic.List<CustomPopupPlacement>
				{
					new CustomPopupPlacement(new Point(targetSize.Width - popupSize.Width, targetSize.Height), PopupPrimaryAxis.Vertical)
				}.ToArray();
		}
	}
}
