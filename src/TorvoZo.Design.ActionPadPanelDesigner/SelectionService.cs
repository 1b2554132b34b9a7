/*
 * Keeps the designer's current selection as an ordered list whose first entry is the primary
 * selection. SetSelectedComponents makes every change to that list. It reads the Ctrl and Shift
 * keys to decide whether a request replaces, extends or toggles the selection. It keeps the host's
 * root component exclusive: the root is either the only selected item or not selected at all.
 * SelectionChanging fires just before the first edit in a call, and SelectionChanged fires after a
 * call that edited the list. The other members only read the list.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.ComponentModel;
using System.Collections;
using System.Windows.Forms;

namespace TorvoZo.Design.ActionPadPanelDesigner
{
	/// <summary>
	/// Provides a service for managing selection.
	/// </summary>
	internal class SelectionService : ISelectionService
	{
		#region Fields (2) 

		/// <summary>
		/// The list of selected components.
		/// </summary>
		private ArrayList _selectedComponents = new ArrayList();

		/// <summary>
		/// The associated <see cref="DesignerHost"/> object.
		/// </summary>
		private DesignerHost _host;

		#endregion

		#region Constructors (1) 

		/// <summary>
		/// Initializes a new instance of the <see cref="SelectionService" /> class with the associated host.
		/// </summary>
		/// <param name="host">The component host.</param>
		internal SelectionService(DesignerHost host)
		{
			// A null host is rejected here because every selection call reads _host.RootComponent.
			if (host == null)
			{
				throw new ArgumentNullException("host", "host must not be null!");
			}

			_host = host;
		}

		#endregion

		#region Properties (1) 

		/// <summary>
		/// Gets the primary selection from the current selection.
		/// </summary>
		/// <value>The selected component.</value>
		public object PrimarySelection
		{
			// Index 0 is the primary selection because SetSelectedComponents puts Ctrl-clicked or
			// toggled items at the front and moves a re-clicked item there; with nothing selected
			// the result is null.
			get
			{
				object retVal = null;
				if (_selectedComponents.Count > 0)
					retVal = this._selectedComponents[0];
				return retVal;
			}
		}

		#endregion

		#region Delegates and Events (1) 

		/// <summary>
		/// Raised when the selected components collection is about to change.
		/// </summary>
		public event EventHandler SelectionChanging;

		#endregion

		#region Methods (5) 

		/// <inheritdoc />
		public bool GetComponentSelected(object component)
		{
			// Null is never reported as selected.
			return component != null && this._selectedComponents.Contains(component);
		}

		/// <inheritdoc />
		public void SetSelectedComponents(ICollection components)
		{
			if (components == null)
			{
				throw new ArgumentNullException("components");
			}

			// Auto lets the Ctrl and Shift keys held at call time decide how the selection
			// changes.
			SetSelectedComponents(components, SelectionTypes.Auto);
		}

		/// <inheritdoc />
		public void SetSelectedComponents(ICollection components, SelectionTypes selectionType)
		{
			if (components == null)
			{
				throw new ArgumentNullException("components");
			}

			// Modifier keys count only for Auto or Click requests. Toggle also needs exactly one
			// component, so Ctrl- or Shift-clicking a single item flips it, while Ctrl with
			// several components only adds them.
			bool autoOrClick =
				(selectionType & SelectionTypes.Auto) == SelectionTypes.Auto ||
				(selectionType & SelectionTypes.Click) == SelectionTypes.Click;
			bool ctrlDown = autoOrClick &&
				(Control.ModifierKeys & Keys.Control) == Keys.Control;
			bool click = (selectionType & SelectionTypes.Click) == SelectionTypes.Click;
			bool toggle = autoOrClick
				&& ((Control.ModifierKeys & Keys.Control) != 0 || (Control.ModifierKeys & Keys.Shift) != 0)
				&& components.Count == 1;

			// fireBegan makes SelectionChanging fire at most once per call, just before the first
			// edit; serviceModified decides whether SelectionChanged fires at the end.
			bool serviceModified = false;
			bool fireBegan = false;

			ArrayList selComponents = new ArrayList(components);

			// Selecting the root alone replaces the whole selection and raises both events, even
			// if the root was already the only selection.
			if (selComponents.Count == 1 && selComponents[0] == this._host.RootComponent)
			{
				OnSelectionChanging();
				_selectedComponents.Clear();
				_selectedComponents.Add(selComponents[0]);
				OnSelectionChanged();
				return;
			}

			// Any other non-empty request first drops a selected root, since the root is never
			// kept alongside other components.
			if (selComponents.Count >= 1 && this.GetComponentSelected(this._host.RootComponent))
			{
				if (!fireBegan)
				{
					OnSelectionChanging();
					fireBegan = true;
				}
				this._selectedComponents.Remove(this._host.RootComponent);
				serviceModified = true;
			}

			if (!toggle && !ctrlDown)
			{
				// Plain click on one already-selected component only moves it to the front and
				// keeps the rest, e.g. [A, B] with B clicked becomes [B, A].
				if (click && selComponents.Count == 1 && GetComponentSelected(selComponents[0]))
				{
					if (!fireBegan)
					{
						OnSelectionChanging();
						fireBegan = true;
					}
					_selectedComponents.Remove(selComponents[0]);
					_selectedComponents.Insert(0, selComponents[0]);

					serviceModified = true;
				}
				else
				{
					// Otherwise every selected component missing from the request is dropped;
					// ToArray copies the list so items can be removed while iterating.
					foreach (IComponent comp in this._selectedComponents.ToArray())
					{
						if (!selComponents.Contains(comp))
						{
							if (!fireBegan)
							{
								OnSelectionChanging();
								fireBegan = true;
							}

							this._selectedComponents.Remove(comp);
							serviceModified = true;
						}
					}
				}
			}

			// Null entries are skipped. A new non-root component goes to the front under Ctrl or
			// toggle, making it primary, and to the end otherwise. An already-selected component
			// is removed only when toggling. Example: from [A, B], Ctrl-clicking C gives [C, A, B]
			// and Ctrl-clicking B gives [A].
			foreach (IComponent comp in selComponents)
			{
				if (comp == null)
				{
					continue;
				}

				if (!_selectedComponents.Contains(comp) && comp != this._host.RootComponent)
				{
					if (!fireBegan)
					{
						OnSelectionChanging();
						fireBegan = true;
					}

					if (ctrlDown || toggle)
					{
						_selectedComponents.Insert(0, comp);
					}
					else
					{
						_selectedComponents.Add(comp);
					}

					serviceModified = true;
				}
				else if (this._selectedComponents.Contains(comp) && toggle)
				{
					if (!fireBegan)
					{
						OnSelectionChanging();
						fireBegan = true;
					}
					this._selectedComponents.Remove(comp);

					serviceModified = true;
				}
			}

			// Final pass that drops the root whenever the list holds it together with other
			// entries.
			if (this._selectedComponents.Count > 1 && this.GetComponentSelected(this._host.RootComponent))
			{
				if (!fireBegan)
				{
					OnSelectionChanging();
					fireBegan = true;
				}
				this._selectedComponents.Remove(this._host.RootComponent);
				serviceModified = true;
			}

			// SelectionChanged fires only when the list was actually edited during this call.
			if (serviceModified)
			{
				OnSelectionChanged();
			}
		}

		/// <inheritdoc />
		public ICollection GetSelectedComponents()
		{
			// Returns a new IComponent array, so callers cannot change the internal list through
			// it.
			return this._selectedComponents.ToArray(typeof(IComponent)) as IComponent[];
		}

		/// <summary>
		/// Called when the selection is changing.
		/// </summary>
		protected void OnSelectionChanging()
		{
			// Handlers run synchronously inside SetSelectedComponents, before the first edit of
			// the call.
			if (this.SelectionChanging != null)
			{
				this.SelectionChanging(this, EventArgs.Empty);
			}
		}

		/// <inheritdoc />
		public int SelectionCount
		{
			get
			{
				return _selectedComponents.Count;
			}
		}

		#endregion

		#region Events (1) 

		/// <summary>
		/// Occurs when the component selection changes.
		/// </summary>
		public event EventHandler SelectionChanged;

		/// <summary>
		/// Called when the selection has changed.
		/// </summary>
		protected void OnSelectionChanged()
		{
			if (this.SelectionChanged != null)
			{
				this.SelectionChanged(this, EventArgs.Empty);
			}
		}

		#endregion
	}
}
