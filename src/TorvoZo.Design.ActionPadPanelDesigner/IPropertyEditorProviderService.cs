using System.Collections.Generic;
using System.ComponentModel;

namespace TorvoZo.Design.ActionPadPanelDesigner
{
	/// <summary>
	/// Shows component properties in a property browser, either for a single component or for a
	/// collection.
	/// </summary>
	public interface IPropertyEditorProviderService
	{
		/// <summary>
		/// Shows the properties for the specified components in a property browser.
		/// </summary>
		/// <param name="components">The components to show.</param>
		void ShowProperties(System.Collections.ICollection components);
		/// <summary>
		/// Shows the properties for the specified component in a property browser.
		/// </summary>
		/// <param name="component">The component to show.</param>
		void ShowProperties(IComponent component);
	}
}
