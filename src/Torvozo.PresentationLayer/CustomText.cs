/*
 * A changeable text with a font and a color that raises PropertyChanged, naming the property, only
 * when a setter receives a different value.
 */
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace Torvozo.PresentationLayer
{
	public class CustomText : INotifyPropertyChanged
	{
		public CustomText()
			: this(string.Empty)
		{
		}

		/// <summary>
		/// The defaults are the dialog font and the ControlText system color; the parameterless
		/// form also uses an empty string.
		/// </summary>
		public CustomText(string text)
			: this(font: SystemFonts.DialogFont, text: text)
		{
		}

		public CustomText(Font font, string text)
			: this(font, text, color: SystemColors.ControlText)
		{
		}

		public CustomText(Font font, string text, Color color)
		{
			Font = font;
			Text = text;
			Color = color;
		}

		string _text = string.Empty;
		public string Text
		{
			get
			{
				return _text;
			}
			set
			{
				if (Text != value)
				{
					_text = value;
					OnPropertyChanged(new PropertyChangedEventArgs("Text"));
				}
			}
		}

		Font _font = SystemFonts.DialogFont;
		public Font Font
		{
			get
			{
				return _font;
			}
			set
			{
				if (Font != value)
				{
					_font = value;
					OnPropertyChanged(new PropertyChangedEventArgs("Font"));
				}
			}
		}

		Color _color = Control.DefaultForeColor;
		public Color Color
		{
			get
			{
				return _color;
			}
			set
			{
				if (Color != value)
				{
					_color = value;
					OnPropertyChanged(new PropertyChangedEventArgs("Color"));
				}
			}
		}

		/// <summary>
		/// A single instance shared by every user of this field, so a change to it is seen by all
		/// of them.
		/// </summary>
		public static CustomText DefaultCustomText = new CustomText();

		#region INotifyPropertyChanged Members

		public event PropertyChangedEventHandler PropertyChanged;
		protected virtual void OnPropertyChanged(PropertyChangedEventArgs e)
		{
			if (PropertyChanged != null)
			{
				PropertyChanged(this, e);
			}
		}


		#endregion
	}
}
