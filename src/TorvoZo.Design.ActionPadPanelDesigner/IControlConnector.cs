using System.Windows.Forms;

namespace TorvoZo.Design.ActionPadPanelDesigner
{
	/// <summary>
	/// Interface for connecting a designer to a control.
	/// </summary>
	public interface IControlConnector
	{
		/// <summary>
		/// Connects the designer to the specified control.
		/// </summary>
		/// <param name="control">The control.</param>
		void ConnectTo(Control control);
	}
}
