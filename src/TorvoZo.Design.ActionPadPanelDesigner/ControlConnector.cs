using System;
using System.Drawing;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Resources;
using System.Reflection;
using TorvoZo.Windows.Forms;



namespace TorvoZo.Design.ActionPadPanelDesigner
{
	public abstract class ControlConnector : IControlConnector, IStorableObject, ICloneable
	{
        protected Control _control;
		protected Type _controlType;
		protected IDesignerHost _designerHost;

        #region Methods

        public abstract object Clone();

        public abstract TypeDisplay CreateTypeDisplay();

        protected ControlConnector()
        {
        }

		public ControlConnector(Control control)
		{
			ConnectTo(control);
		}

		public void ConnectTo(Control control)
		{
			// The designer host is captured once from the site at connect time. A control sited
			// later keeps a null host until ConnectTo is called again.
			if (control == null)
				throw new ArgumentNullException("control");

			_control = control;
			_controlType = control.GetType();

			if (control.Site != null)
				_designerHost = control.Site.GetService(typeof(IDesignerHost)) as IDesignerHost;
			else
				_designerHost = null;
		}

	    #region IStorableObject Members

		public void Delete()
		{
			// Not implemented
		}

		public void Retrieve()
		{
			// Not implemented
		}

		public void Save()
		{
			// Not implemented
		}

        public event System.EventHandler SaveRequired;

	    protected virtual void OnSaveRequired(System.EventArgs e)
        {
            // Raise the event SaveRequired
            if (SaveRequired != null)
                SaveRequired(this, e);
        }

        public object UniqueId
		{
			// Used as control tag so that several controls may be connected to the same object
			// and the property bindings will be automatically ordered
			get { return this.GetHashCode(); }
		}

		#endregion IStorableObject Members

		/// <summary>
		/// propertyName must be a public property of controlType. Otherwise GetProperty returns
		/// null and this throws.
		/// </summary>
		PropertyDescriptor CreatePropertyDescriptor(string propertyName, Type controlType)
		{
			if (string.IsNullOrEmpty(propertyName))
				throw new ArgumentNullException("propertyName");

			// Creates an optimized PropertyDescriptor from a control type and property name
			return TypeDescriptor.CreateProperty(controlType, propertyName, controlType.GetProperty(propertyName).PropertyType);
		}

		protected void ModifyProperty(string name, object oldValue, object newValue)
		{
			// The descriptor is built from the control's own type, so the name must be a property
			// of the control, not of the connector.
			PropertyDescriptor propertyDescriptor = CreatePropertyDescriptor(name, _controlType);
			if (_designerHost != null)
			{	// Use transaction
				// The transaction makes the change one undo step in the designer.
				DesignerTransaction designerTransaction = _designerHost.CreateTransaction("modify property");
				try
				{
					// A read-only property is skipped without error, and SaveRequired is still
					// raised.
					if (!propertyDescriptor.IsReadOnly)
						propertyDescriptor.SetValue(_control, newValue);

					// Modifications performed on this level generates no "change notification" event
					// (because SetValue does not perform the modification itself)
					// and marks the current transaction as canceled
					//
					// We thus have to detect here if the modification performed is related to the control name,
					// in such a case this is our responsibility to synchronize the control and its designer site name
					if (string.Compare(name, "Name") == 0)
					{
						// If the control has already been sited (added to a container),
						// change the site name to match.		
						if(_control.Site != null)
							_control.Site.Name =(string)newValue;
					}

					// Commit transaction
					designerTransaction.Commit();
				}
				catch
				{
					// The transaction is canceled and the exception is passed on to the caller.
					designerTransaction.Cancel();
					throw;
				}
			}
			else
			{	// No designer host, no transaction
				// Without a host there is no undo and no site rename.
				if (!propertyDescriptor.IsReadOnly)
					propertyDescriptor.SetValue(_control, newValue);
			}

            // Raise SaveRequired
            OnSaveRequired(EventArgs.Empty);
        }

        /// <summary>
        /// The font must not be null. For Arial at 8.25pt bold this gives "Arial, 8.25pt,
        /// style=Bold". The size uses the current culture, so it may read "8,25pt".
        /// </summary>
        protected string CreateFontString(Font font)
        {
            // Describes a font as a string
            System.Text.StringBuilder stringBuilder = new System.Text.StringBuilder();
            stringBuilder.Append(font.FontFamily.Name.ToString());
            stringBuilder.Append(", ");
            stringBuilder.Append(font.SizeInPoints.ToString());
            stringBuilder.Append("pt, style=");
            stringBuilder.Append(font.Style.ToString());
            return stringBuilder.ToString();
        }
            
		#endregion Methods
	}
}
