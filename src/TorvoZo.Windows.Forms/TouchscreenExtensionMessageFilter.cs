using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
	/// <summary>
	/// Application-wide filter that reacts only to WM_LBUTTONDOWN (0x201). The return value of
	/// ShowTouchscreenExtension decides whether the click is swallowed.
	/// </summary>
	internal class TouchscreenExtensionMessageFilter : IMessageFilter
	{
		#region IMessageFilter Members

		/// <summary>
		/// Filters out a message before it is dispatched.
		/// </summary>
		/// <param name="m">The message to be dispatched. You cannot modify this message.</param>
		/// <returns>False to allow the message to continue to the next filter or control, True to prevent the message from being dispatched.</returns>
		public bool PreFilterMessage(ref Message m)
		{
			// We handle all mouse down
			if (m.Msg == 0x201)
			{
                // FromChildHandle resolves inner child windows too, such as the edit part inside a
                // NumericUpDown. That is why the parent is tested before the control itself.
                Control control = Control.FromChildHandle(m.HWnd);
                // If the control's parent is a NumericUpDown we show the extension
                // Special handling which was not part of the requirements. It came up
                // during test. It should have a benefit in the touchscreen extension
                // application.
                // Preferably also the parent should be tested. We just decided to
                // respect those constrains. Otherwise it would again trigger for
                // for instant the header of the DateTimePicker.
                if (control != null && control.Parent is NumericUpDown)
                {
                    // The whole NumericUpDown is passed on, not its inner edit part.
                    return NewTouchscreenExtension.ShowTouchscreenExtension(control.Parent);
                }
                // If its a textbox or a combo box or a datetimepicker and
                // they don't have a numericupdown as parent we show the
                // text box senitive extension.
                else if (control is TextBoxBase || control is ComboBox || control is DateTimePicker || control is ToolStrip)
                {
					return NewTouchscreenExtension.ShowTouchscreenExtension(control);
                }
			}
			// Every other message and every other control passes through unchanged.
			return false;
		}

		#endregion
	}
}
