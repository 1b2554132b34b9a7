/*
 * Lets a component's designer rewrite the property, attribute and event lists that TypeDescriptor
 * reports for that component. Each filter method asks the host for the component's designer. If
 * that designer implements IDesignerFilter, the method runs its pre and post filter steps in place
 * on the dictionary it was given.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.ComponentModel;
using System.Collections;

namespace TorvoZo.Design.ActionPadPanelDesigner
{
	internal class TypeDescriptorFilterService : ITypeDescriptorFilterService
	{
		private DesignerHost _host;

		internal TypeDescriptorFilterService(DesignerHost host)
		{
			// Every filter call looks up the designer through _host, so the host is required here.
			if (host == null)
			{
				// check argument
				throw new ArgumentNullException("host");
			}

			this._host = host;
		}

		#region ITypeDescriptorFilterService Members

		public bool FilterProperties(IComponent component, IDictionary properties)
		{
			// The pre step runs before the post step on the same dictionary. True means a designer
			// filtered it; false means the dictionary is left untouched because no filtering
			// designer exists.
			IDesignerFilter designerFilter = this._host.GetDesigner(component) as IDesignerFilter;
			if (designerFilter != null)
			{
				designerFilter.PreFilterProperties(properties);
				designerFilter.PostFilterProperties(properties);
				return true;
			}
			return false;
		}

		public bool FilterAttributes(IComponent component, IDictionary attributes)
		{
			IDesignerFilter designerFilter = this._host.GetDesigner(component) as IDesignerFilter;
			if (designerFilter != null)
			{
				designerFilter.PreFilterAttributes(attributes);
				designerFilter.PostFilterAttributes(attributes);
				return true;
			}
			return false;
		}

		public bool FilterEvents(IComponent component, IDictionary events)
		{
			// Same pattern as the property filter: a designer that does not implement
			// IDesignerFilter yields false with the events unchanged.
			IDesignerFilter designerFilter = this._host.GetDesigner(component)  as IDesignerFilter;
			if (designerFilter != null)
			{
				designerFilter.PreFilterEvents(events);
				designerFilter.PostFilterEvents(events);
				return true;
			}
			return false;
		}

		#endregion
	}
}
