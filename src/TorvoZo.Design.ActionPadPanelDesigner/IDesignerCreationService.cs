using System.ComponentModel.Design;
using System.ComponentModel;

namespace TorvoZo.Design.ActionPadPanelDesigner
{
	/// <summary>
	/// Creates designers for components. The root component gets an IRootDesigner.
	/// </summary>
	public interface IDesignerCreationService
	{
		/// <summary>
		/// Creates a designer for the given component.
		/// </summary>
		IDesigner CreateDesigner(IComponent component);

		/// <summary>
		/// Creates a root designer for the given component.
		/// </summary>
		IRootDesigner CreateRootDesigner(IComponent component);
	}
}
