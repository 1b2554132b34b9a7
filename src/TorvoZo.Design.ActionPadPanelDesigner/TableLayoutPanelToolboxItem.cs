/*
 * Toolbox entry that creates a TableLayoutPanel and applies optional CellBorderStyle, AutoSize and
 * GrowStyle values from its Properties dictionary to the new panel. Those values can be seeded
 * through the dictionary constructor or restored by the serialization constructor, and take effect
 * when CreateComponentsCore builds the component.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Runtime.Serialization;
using System.Security;
using System.Security.Permissions;
using System.Windows.Forms;

namespace TorvoZo.Design.ActionPadPanelDesigner
{
	[Serializable]
	internal class TableLayoutPanelToolboxItem : ToolboxItem
	{
		public TableLayoutPanelToolboxItem()
			: base(typeof(TableLayoutPanel))
		{
		}

		public TableLayoutPanelToolboxItem(IDictionary dict)
			: base(typeof (TableLayoutPanel))
		{
			// Entries are copied one by one; Add throws on a key already present in Properties.
			foreach (DictionaryEntry item in dict)
			{
				this.Properties.Add(item.Key, item.Value);
			}
		}

		public TableLayoutPanelToolboxItem(Type type)
			: base(type)
		{
		}

		/// <summary>
		/// Used by serialization to restore the item's state through Deserialize.
		/// </summary>
		private TableLayoutPanelToolboxItem(SerializationInfo info, StreamingContext context)
		{
			this.Deserialize(info, context);
		}

		protected override IComponent[] CreateComponentsCore(IDesignerHost host, IDictionary defaultValues)
		{
			IComponent[] comps = base.CreateComponentsCore(host, defaultValues);

			// Only the first created component is adjusted, and only when it is a
			// TableLayoutPanel.
			TableLayoutPanel tlp = comps[0] as TableLayoutPanel;
			if (tlp != null)
			{
				//Set default property settings
				tlp.Name = string.Empty;
				// Each stored value must already have the property's type or the cast throws; a
				// missing key leaves the panel's default.
				if (this.Properties.Contains("CellBorderStyle"))
					tlp.CellBorderStyle = (TableLayoutPanelCellBorderStyle)this.Properties["CellBorderStyle"];
				if (this.Properties.Contains("AutoSize"))
					tlp.AutoSize = (bool)this.Properties["AutoSize"];
				if (this.Properties.Contains("GrowStyle"))
					tlp.GrowStyle = (TableLayoutPanelGrowStyle)this.Properties["GrowStyle"];
			}
			return comps;
		}
	}
}
