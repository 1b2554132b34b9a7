/*
 * Exposes an ActionPadPanel's editable properties to a property sheet and routes each change
 * through the base ModifyProperty. ModifyProperty writes through the control's property
 * descriptor, inside a designer transaction when the panel is sited. Each setter compares the new
 * value with the panel's current one. Only when they differ does it call ModifyProperty and then
 * raise its own change event, so listeners can write an equal value back without looping. Clone
 * copies the panel's settings onto a fresh, unsited panel.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;


namespace TorvoZo.Design.ActionPadPanelDesigner
{
	public class ActionPadPanelConnector : ControlConnector
	{
		/// <summary>
		/// Leaves the wrapped control unset, so ConnectTo must be called before any property is
		/// used; every accessor below dereferences WrappedPanel.
		/// </summary>
		public ActionPadPanelConnector()
		{
		}

		public ActionPadPanelConnector(ActionPadPanel panel) : base(panel)
		{
		}

		/// <summary>
		/// Null when no control is connected or the connected control is not an ActionPadPanel; the
		/// accessors below then throw.
		/// </summary>
		private ActionPadPanel WrappedPanel
		{
			get { return _control as ActionPadPanel; }
		}

		public override object Clone()
		{
			ActionPadPanel panel = new ActionPadPanel();
			// With no site on the copy, the base constructor finds no designer host, so setters on
			// the clone change the new panel directly without a transaction.
			panel.Site = null;
			panel.Name = WrappedPanel.Name;
			panel.Size = WrappedPanel.Size;
			panel.Location = WrappedPanel.Location;
			panel.Anchor = WrappedPanel.Anchor;
			panel.Dock = WrappedPanel.Dock;
			panel.TabIndex = WrappedPanel.TabIndex;
			panel.SmartResize = WrappedPanel.SmartResize;
			panel.ShadeGroups = WrappedPanel.ShadeGroups;
			return new ActionPadPanelConnector(panel);
		}

		/// <summary>
		/// The control's name, which its property sheet shows as its title.
		/// </summary>
		public override string ToString()
		{
			return Name;
		}

		public override TypeDisplay CreateTypeDisplay()
		{
			return default(TypeDisplay);
		}

		public event EventHandler NameChanged;

		public string Name
		{
			get { return WrappedPanel.Name; }
			set
			{
				// string.Compare is case-sensitive, so renaming "panel1" to "Panel1" counts as a
				// change and is applied.
				if (string.Compare(WrappedPanel.Name, value) != 0)
				{
					// If ModifyProperty throws, the event below is not raised and the exception
					// reaches the caller.
					ModifyProperty("Name", WrappedPanel.Name, value);
					if (NameChanged != null)
						NameChanged(this, EventArgs.Empty);
				}
			}
		}

		public event EventHandler TabIndexChanged;

		public int TabIndex
		{
			get { return WrappedPanel.TabIndex; }
			set
			{
				if (WrappedPanel.TabIndex != value)
				{
					ModifyProperty("TabIndex", WrappedPanel.TabIndex, value);
					if (TabIndexChanged != null)
						TabIndexChanged(this, EventArgs.Empty);
				}
			}
		}

		public event EventHandler SizeChanged;

		public Size Size
		{
			get { return WrappedPanel.Size; }
			set
			{
				if (!WrappedPanel.Size.Equals(value))
				{
					ModifyProperty("Size", WrappedPanel.Size, value);
					if (SizeChanged != null)
						SizeChanged(this, EventArgs.Empty);
				}
			}
		}

		public event EventHandler LocationChanged;

		public Point Location
		{
			get { return WrappedPanel.Location; }
			set
			{
				if (!WrappedPanel.Location.Equals(value))
				{
					ModifyProperty("Location", WrappedPanel.Location, value);
					if (LocationChanged != null)
						LocationChanged(this, EventArgs.Empty);
				}
			}
		}

		public event EventHandler AnchorChanged;

		public AnchorStyles Anchor
		{
			get { return WrappedPanel.Anchor; }
			set
			{
				if (WrappedPanel.Anchor != value)
				{
					ModifyProperty("Anchor", WrappedPanel.Anchor, value);
					if (AnchorChanged != null)
						AnchorChanged(this, EventArgs.Empty);
				}
			}
		}

		public event EventHandler DockChanged;

		public DockStyle Dock
		{
			get { return WrappedPanel.Dock; }
			set
			{
				if (WrappedPanel.Dock != value)
				{
					ModifyProperty("Dock", WrappedPanel.Dock, value);
					if (DockChanged != null)
						DockChanged(this, EventArgs.Empty);
				}
			}
		}

		public event EventHandler SmartResizeChanged;

		public bool SmartResize
		{
			get { return WrappedPanel.SmartResize; }
			set
			{
				if (WrappedPanel.SmartResize != value)
				{
					ModifyProperty("SmartResize", WrappedPanel.SmartResize, value);
					if (SmartResizeChanged != null)
						SmartResizeChanged(this, EventArgs.Empty);
				}
			}
		}

		public event EventHandler ShadeGroupsChanged;

		public bool ShadeGroups
		{
			get { return WrappedPanel.ShadeGroups; }
			set
			{
				if (WrappedPanel.ShadeGroups != value)
				{
					ModifyProperty("ShadeGroups", WrappedPanel.ShadeGroups, value);
					if (ShadeGroupsChanged != null)
						ShadeGroupsChanged(this, EventArgs.Empty);
				}
			}
		}

		public Size MinimumSize
		{
			get { return WrappedPanel.MinimumSize; }
		}

		public Size MaximumSize
		{
			get { return WrappedPanel.MaximumSize; }
		}
	}
}
