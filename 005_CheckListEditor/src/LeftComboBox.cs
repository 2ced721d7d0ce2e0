/*
 * A combo box whose drop-down opens below it with the right edges lined up, so a popup wider than
 * the box extends to the left.
 */
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;

namespace CheckListEditor {
	public class LeftComboBox : ComboBox {
		public override void OnApplyTemplate() {
			base.OnApplyTemplate();

			var popup = GetTemplateChild("PART_Popup") as Popup;
			popup.Placement = PlacementMode.Custom;
			popup.CustomPopupPlacementCallback = new CustomPopupPlacementCallback(CustomPopupPlacementCallback);
		}

		private static CustomPopupPlacement[] CustomPopupPlacementCallback(Size popupSize, Size targetSize, Point offset) {
			// X is the box width minus the popup width: a 100-wide box with a 250-wide popup
			// places it at -150, and Y at the box height puts it directly below.
			var placement = new Point(targetSize.Width - popupSize.Width, targetSize.Height);
			var target = new List<CustomPopupPlacement> { new CustomPopupPlacement(placement, PopupPrimaryAxis.Vertical) };
			return target.ToArray();
		}
	}
}
