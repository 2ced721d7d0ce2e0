/*
 * Value converters that turn bound values into brushes. TagColorConverter maps a fixed set of tag
 * strings to colors and back through two dictionaries filled in the constructor. Null or unknown
 * tags get a new default brush, and unknown brushes convert back to null. The two Boolean
 * converters give white for false and a highlight color for true, and convert back by comparing
 * with that highlight brush.
 */
using System;
using System.Collections.Generic;
using System.Windows.Data;
using System.Windows.Media;


namespace PricingEditor
{
	public class TagColorConverter : IValueConverter
	{
		public TagColorConverter()
		{
			addToDictionary("deleted", Brushes.Red);
			addToDictionary("see notes", Brushes.Yellow);
			addToDictionary("swapped", Brushes.Orange);
			addToDictionary("added", Brushes.LawnGreen);
			addToDictionary("add next year", Brushes.Teal);
			addToDictionary("changed", Brushes.SkyBlue);
			addToDictionary("delete next year", Brushes.MediumPurple);
		}

		private Dictionary<string, Brush> tags = new Dictionary<string, Brush>();
		private Dictionary<Brush, string> tagsBack = new Dictionary<Brush, string>();
		/// <summary>
		/// Each tag and each brush must be distinct, because Dictionary.Add throws on a duplicate
		/// key in either dictionary.
		/// </summary>
		private void addToDictionary(string text, Brush color)
		{
			tags.Add(text, color);
			tagsBack.Add(color, text);
		}

		public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
		{
			// A is not set, so this color keeps alpha 0.
			Brush brush = new SolidColorBrush(new Color { R = 255, G = 255, B = 255 });
			if (value != null)
			{
				Brush tagBrush;
				if (tags.TryGetValue((string)value, out tagBrush))
					brush = tagBrush;
			}
			return brush;
		}

		public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
		{
			string text = null;
			if (value != null)
			{
				// A brush that is not in the table leaves text null.
				tagsBack.TryGetValue((Brush)value, out text);
			}
			return text;
		}
	}

	public class BoolToColor : IValueConverter
	{
		public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
		{
			if (!(bool)value)
				return Brushes.White;
			return Brushes.LightGreen;
		}

		public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
		{
			// Compares with the shared LightGreen brush; any other brush converts back to false.
			return (Brush)value == Brushes.LightGreen;
		}
	}

	public class BoolToColorChangedWhiteDefault : IValueConverter
	{
		public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
		{
			if (!(bool)value)
				return Brushes.White;
			return Brushes.Red;
		}

		public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
		{
			return (Brush)value == Brushes.Red;
		}
	}
}
