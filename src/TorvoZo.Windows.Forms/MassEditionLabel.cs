using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
	/// <summary>
	/// Label of a property sheet field. When several objects with different values are edited at
	/// once it shows as a link; a click on it (LinkClicked) makes the field editable for all.
	/// </summary>
	public class MassEditionLabel : Label
	{
		private bool _massEdition;
		private bool _massEditionAllowed = true;

		public event EventHandler LinkClicked;

		[DefaultValue(false)]
		public bool MassEdition
		{
			get { return _massEdition; }
			set
			{
				_massEdition = value && _massEditionAllowed;
				value = _massEdition;
				Cursor = value ? Cursors.Hand : Cursors.Default;
				Font = new Font(Font, value ? Font.Style | FontStyle.Underline : Font.Style & ~FontStyle.Underline);
				ForeColor = value ? SystemColors.HotTrack : SystemColors.ControlText;
			}
		}

		/// <summary>
		/// False keeps the label from ever offering mass edition (its controls stay as set).
		/// </summary>
		[DefaultValue(true)]
		public bool MassEditionAllowed
		{
			get { return _massEditionAllowed; }
			set
			{
				_massEditionAllowed = value;
				if (!value) MassEdition = false;
			}
		}

		protected override void OnClick(EventArgs e)
		{
			base.OnClick(e);
			if (_massEdition && LinkClicked != null)
			{
				LinkClicked(this, EventArgs.Empty);
			}
		}
	}
}
