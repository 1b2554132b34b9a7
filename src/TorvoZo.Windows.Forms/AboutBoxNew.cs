using System;
using System.Net;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
	/// <summary>
	/// About window: the object image and a text given as HTML, shown as its plain text.
	/// </summary>
	public class AboutBoxNew : SecondaryWindowForm
	{
		private TextBox textBoxContent;

		public AboutBoxNew()
		{
			textBoxContent = new TextBox();
			textBoxContent.Multiline = true;
			textBoxContent.ReadOnly = true;
			textBoxContent.ScrollBars = ScrollBars.Vertical;
			textBoxContent.Dock = DockStyle.Fill;
			textBoxContent.Name = "textBoxContent";
			panelUserControl.Controls.Add(textBoxContent);
			ValidationButtons = ValidationButtonsEnum.ButtonClose;
		}

		/// <summary>
		/// Line breaks, paragraphs and list items start new lines; the other tags are dropped and
		/// the entities decoded.
		/// </summary>
		public void SetHtmlContent(string htmlContent)
		{
			string text = Regex.Replace(htmlContent ?? string.Empty, @"\s*[\r\n]+\s*", " ");
			text = Regex.Replace(text, @"<\s*(br|/p|/div|/h\d|/li|/tr)\s*/?>", Environment.NewLine, RegexOptions.IgnoreCase);
			text = Regex.Replace(text, @"<[^>]*>", string.Empty);
			textBoxContent.Text = WebUtility.HtmlDecode(text).Trim();
		}
	}
}
