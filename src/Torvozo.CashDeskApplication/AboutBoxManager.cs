using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using TorvoZo.Drawing;
using Torvozo.Services;

namespace Torvozo.CashDeskApplication
{
	public class AboutBoxManager : Torvozo.PresentationLayer.AboutBoxManager
	{
		#region Fields

		/// <summary>
		/// Temporary files created by GetHtmlContent; Dispose deletes each one that still exists.
		/// </summary>
		List<String> _pathsToDelete = new List<String>();
		/// <summary>
		/// Loaded when the instance is created and used both as the title icon and as the source of
		/// the image in the HTML; this instance disposes it in Dispose.
		/// </summary>
		Icon _applicationIcon = ApplicationServiceManager.MyInstance.GetApplicationIcon();

		#endregion
		#region Constructors

		public AboutBoxManager()
			: base()
		{
			TitleIcon = _applicationIcon;

			TitleText = ApplicationServiceManager.MyInstance.GetApplicationTitle();

			// The HTML is built last, after the title icon has been set from the same icon
			// instance.
			this.HtmlContent = this.GetHtmlContent();
		}

		#endregion

		#region Protected Methods

		protected override void Dispose(Boolean disposing)
		{
			if (disposing)
			{
				if (_applicationIcon != null)
				{
					_applicationIcon.Dispose();
				}

				foreach (String path in _pathsToDelete)
				{
					// Each file's attributes are reset to Normal before deleting so that a
					// read-only file can still be removed; any failure is swallowed, so one file
					// that cannot be deleted does not stop the rest or skip base.Dispose.
					if (File.Exists(path))
					{
						try
						{
							File.SetAttributes(path, FileAttributes.Normal);
							File.Delete(path);
						}
						catch { }
					}
				}
			}
			base.Dispose(disposing);
		}

		#endregion

		#region Private methods

		private String GetHtmlContent()
		{
			String content = Torvozo.CashDeskApplication.Properties.Resources.AboutBoxContent;

			// Replaces the template's "#FFFFFF" with a colour code built from SilverGrey's R, G
			// and B as uppercase hex, so a component of 192 contributes "C0".
			content = content.Replace("#FFFFFF", String.Concat("#",
				TorvoZo.Drawing.Colors.SilverGrey.R.ToString("x").ToUpper(),
				TorvoZo.Drawing.Colors.SilverGrey.G.ToString("x").ToUpper(),
				TorvoZo.Drawing.Colors.SilverGrey.B.ToString("x").ToUpper()));

			content = content.Replace("##ApplicationName##", this.ParseToHtml(ApplicationServiceManager.MyInstance.GetApplicationName(), false));

			// GetTempFileName creates the file on disk, so the path is recorded for deletion right
			// away, even when no icon is saved into it and the HTML then points at an empty file.
			String applicationIcon = Path.GetTempFileName();
			_pathsToDelete.Add(applicationIcon);
			if (_applicationIcon != null)
			{
				using (Bitmap bitmap = _applicationIcon.ToBitmap())
				{
					// Only the height is checked: a bitmap 32 pixels high is saved unchanged, and
					// any other size is scaled to 32×32.
					if (bitmap.Height == 32)
					{
						bitmap.Save(applicationIcon, ImageFormat.Png);
					}
					else
					{
						using (Bitmap resized = new Bitmap(bitmap, new Size(32, 32)))
						{
							resized.Save(applicationIcon, ImageFormat.Png);
						}
					}
				}
			}

			content = content.Replace("##ApplicationImage##", applicationIcon);

			String applicationLogo = Path.GetTempFileName();
			_pathsToDelete.Add(applicationLogo);
			using (Image image = ApplicationServiceManager.MyInstance.GetApplicationLogoBig())
			{
				if (image != null)
				{
					// With a logo, the whole cell whose id is ApplicationName is cut out, from its
					// opening tag through the first "</td>" after it; if the cell starts at index
					// s and that "</td>" starts at e, e - s + 5 characters are removed, so the
					// logo takes the place of the name.
					content = content.Remove(content.IndexOf("<td id=\"ApplicationName\""), content.IndexOf("</td>", content.IndexOf("<td id=\"ApplicationName\"")) - content.IndexOf("<td id=\"ApplicationName\"") + "</td>".Length);

					// A logo taller than 32 or wider than 342 is stretched to exactly 342×32
					// without keeping its proportions, so both 684×64 and 100×64 become 342×32; a
					// smaller logo is saved as it is.
					if (image.Height > 32 || image.Width > 342)
					{
						using (Bitmap resized = new Bitmap(image, new Size(342, 32)))
						{
							resized.Save(applicationLogo, ImageFormat.Png);
						}
					}
					else
					{
						image.Save(applicationLogo, ImageFormat.Png);
					}

					content = content.Replace("##ApplicationLogo##", applicationLogo);

				}
				else
				{
					// Without a logo the ApplicationLogo cell is removed instead, so only one of
					// the name and the logo is shown.
					content = content.Remove(content.IndexOf("<td id=\"ApplicationLogo\""), content.IndexOf("</td>", content.IndexOf("<td id=\"ApplicationLogo\"")) - content.IndexOf("<td id=\"ApplicationLogo\"") + "</td>".Length);
				}
			}
			content = content.Replace("##ApplicationVersion##", this.ParseToHtml(ApplicationServiceManager.MyInstance.GetApplicationVersion(), false));
			content = content.Replace("##ApplicationCopyright##", this.ParseToHtml(ApplicationServiceManager.MyInstance.GetApplicationCopyright(), false));

			content = content.Replace("##CopyrightText##", this.ParseToHtml(ApplicationServiceManager.MyInstance.GetCopyrightText(), false));

			return content;
		}

		/// <summary>
		/// Returns null or empty input unchanged; if a service returns null, the later
		/// String.Replace with a null value removes the placeholder from the HTML.
		/// </summary>
		private String ParseToHtml(String input, Boolean withNoBreakingSpaces)
		{
			if (String.IsNullOrEmpty(input))
			{
				return input;
			}

			// The ampersand is replaced first; otherwise the "&" of every entity added below would
			// be escaped a second time, turning "&lt;" into "&amp;lt;".
			input = input.Replace("&", "&amp;");

			if (withNoBreakingSpaces)
			{
				// When requested, every space becomes a non-breaking space so that the text does
				// not wrap.
				input = input.Replace(" ", "&nbsp;");
			}

			input = input.Replace("\"", "&quot;");
			input = input.Replace("<", "&lt;");
			input = input.Replace(">", "&gt;");
			// Each Latin-1 symbol and letter from here on, plus a few other typographic
			// characters, is replaced by its named HTML entity.
			input = input.Replace("¡", "&iexcl;");
			input = input.Replace("¢", "&cent;");
			input = input.Replace("£", "&pound;");
			input = input.Replace("¤", "&curren;");
			input = input.Replace("¥", "&yen;");
			input = input.Replace("¦", "&brvbar;");
			input = input.Replace("§", "&sect;");
			input = input.Replace("¨", "&uml;");
			input = input.Replace("©", "&copy;");
			input = input.Replace("ª", "&ordf;");
			input = input.Replace("«", "&laquo;");
			input = input.Replace("¬", "&not;");
			input = input.Replace("\u00AD", "&shy;");
			input = input.Replace("®", "&reg;");
			input = input.Replace("¯", "&macr;");
			input = input.Replace("°", "&deg;");
			input = input.Replace("±", "&plusmn;");
			input = input.Replace("²", "&sup2;");
			input = input.Replace("³", "&sup3;");
			input = input.Replace("´", "&acute;");
			input = input.Replace("µ", "&micro;");
			input = input.Replace("¶", "&para;");
			input = input.Replace("·", "&middot;");
			input = input.Replace("¸", "&cedil;");
			input = input.Replace("¹", "&sup1;");
			input = input.Replace("º", "&ordm;");
			input = input.Replace("»", "&raquo;");
			input = input.Replace("¼", "&frac14;");
			input = input.Replace("½", "&frac12;");
			input = input.Replace("¾", "&frac34;");
			input = input.Replace("¿", "&iquest;");
			input = input.Replace("À", "&Agrave;");
			input = input.Replace("Á", "&Aacute;");
			input = input.Replace("Â", "&Acirc;");
			input = input.Replace("Ã", "&Atilde;");
			input = input.Replace("Ä", "&Auml;");
			input = input.Replace("Å", "&Aring;");
			input = input.Replace("Æ", "&AElig;");
			input = input.Replace("Ç", "&Ccedil;");
			input = input.Replace("È", "&Egrave;");
			input = input.Replace("É", "&Eacute;");
			input = input.Replace("Ê", "&Ecirc;");
			input = input.Replace("Ë", "&Euml;");
			input = input.Replace("Ì", "&Igrave;");
			input = input.Replace("Í", "&Iacute;");
			input = input.Replace("Î", "&Icirc;");
			input = input.Replace("Ï", "&Iuml;");
			input = input.Replace("Ð", "&ETH;");
			input = input.Replace("Ñ", "&Ntilde;");
			input = input.Replace("Ò", "&Ograve;");
			input = input.Replace("Ó", "&Oacute;");
			input = input.Replace("Ô", "&Ocirc;");
			input = input.Replace("Õ", "&Otilde;");
			input = input.Replace("Ö", "&Ouml;");
			input = input.Replace("×", "&times;");
			input = input.Replace("Ø", "&Oslash;");
			input = input.Replace("Ù", "&Ugrave;");
			input = input.Replace("Ú", "&Uacute;");
			input = input.Replace("Û", "&Ucirc;");
			input = input.Replace("Ü", "&Uuml;");
			input = input.Replace("Ý", "&Yacute;");
			input = input.Replace("Þ", "&THORN;");
			input = input.Replace("ß", "&szlig;");
			input = input.Replace("à", "&agrave;");
			input = input.Replace("á", "&aacute;");
			input = input.Replace("â", "&acirc;");
			input = input.Replace("ã", "&atilde;");
			input = input.Replace("ä", "&auml;");
			input = input.Replace("å", "&aring;");
			input = input.Replace("æ", "&aelig;");
			input = input.Replace("ç", "&ccedil;");
			input = input.Replace("è", "&egrave;");
			input = input.Replace("é", "&eacute;");
			input = input.Replace("ê", "&ecirc;");
			input = input.Replace("ë", "&euml;");
			input = input.Replace("ì", "&igrave;");
			input = input.Replace("í", "&iacute;");
			input = input.Replace("î", "&icirc;");
			input = input.Replace("ï", "&iuml;");
			input = input.Replace("ð", "&eth;");
			input = input.Replace("ñ", "&ntilde;");
			input = input.Replace("ò", "&ograve;");
			input = input.Replace("ó", "&oacute;");
			input = input.Replace("ô", "&ocirc;");
			input = input.Replace("õ", "&otilde;");
			input = input.Replace("ö", "&ouml;");
			input = input.Replace("÷", "&divide;");
			input = input.Replace("ø", "&oslash;");
			input = input.Replace("ù", "&ugrave;");
			input = input.Replace("ú", "&uacute;");
			input = input.Replace("û", "&ucirc;");
			input = input.Replace("ü", "&uuml;");
			input = input.Replace("ý", "&yacute;");
			input = input.Replace("þ", "&thorn;");
			input = input.Replace("ÿ", "&yuml;");
			input = input.Replace("•", "&bull;");
			input = input.Replace("…", "&hellip;");
			input = input.Replace("™", "&trade;");
			input = input.Replace("€", "&euro;");

			return input;
		}

		#endregion
	}
}
