/*
 * Show hooks the owner window's move and close events, opens the popup and starts a four-second
 * timer. Close undoes all three steps, and the timer tick, an owner move or an owner close each
 * call it. StaysOpen false lets the popup also close itself on a click outside it.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media;
using System.Windows.Threading;

namespace PricingEditor {
	/// <summary>
	/// A short message shown in a balloon beside a control. It closes on the next click, after a few
	/// seconds, or when its window moves or closes.
	/// </summary>
	public class BalloonPopout {
		public enum Position { Left }

		private readonly Window owner;
		private readonly Popup popup;
		private readonly DispatcherTimer timer = new DispatcherTimer { Interval = TimeSpan.FromSeconds(4) };

		public BalloonPopout(Window owner, Control target, string text, Position position) {
			this.owner = owner;
			popup = new Popup {
				PlacementTarget = target,
				Placement = position == Position.Left ? PlacementMode.Left : PlacementMode.Bottom,
				StaysOpen = false,
				AllowsTransparency = true,
				Child = new Border {
					Background = Brushes.LightYellow,
					BorderBrush = Brushes.Gray,
					BorderThickness = new Thickness(1),
					CornerRadius = new CornerRadius(6),
					Padding = new Thickness(8, 4, 8, 4),
					Child = new TextBlock { Text = text, MaxWidth = 300, TextWrapping = TextWrapping.Wrap }
				}
			};
			// Close stops the timer, so each Show ends after at most one tick.
			timer.Tick += (s, e) => Close();
		}

		public void Show() {
			owner.LocationChanged += ownerChanged;
			owner.Closed += ownerChanged;
			popup.IsOpen = true;
			timer.Start();
		}

		private void ownerChanged(object sender, EventArgs e) {
			Close();
		}

		private void Close() {
			timer.Stop();
			popup.IsOpen = false;
			// Unhooking stops later moves of the owner from reaching a closed balloon, and
			// releases the owner's reference to it.
			owner.LocationChanged -= ownerChanged;
			owner.Closed -= ownerChanged;
		}
	}
}
