using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Reflection;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;

namespace TorvoZo.Windows.Forms
{
	/// <summary>
	/// Base of the property sheets: shows and edits the bound objects, tells its form when saving
	/// becomes required or the mandatory data are filled, and saves the objects on request.
	/// </summary>
	public class PropertySheetControl : UserControl
	{
		public enum RequestedItemType
		{
			None,
			Next,
			Previous
		}

		/// <summary>
		/// The item the user asked to move to from a sheet, read by the object pad.
		/// </summary>
		public static RequestedItemType RequestedItem = RequestedItemType.None;

		protected ArrayList boundObjects = new ArrayList();
		private readonly Dictionary<Control, PropertyInfo> _controlProperties = new Dictionary<Control, PropertyInfo>();
		private readonly Dictionary<MassEditionLabel, Control[]> _labelControls = new Dictionary<MassEditionLabel, Control[]>();
		private TypeDisplay _typeDisplay;
		private IStorableObject _workingObject;
		private bool _mandatoryDataFilled = true;
		private bool _allowItemNavigation = true;
		private bool _nextEnabled;
		private bool _previousEnabled;

		/// <summary>
		/// The area that holds a sheet's own controls.
		/// </summary>
		protected Panel panelUserControl;

		public PropertySheetControl()
		{
			panelUserControl = new Panel();
			panelUserControl.Name = "panelUserControl";
			panelUserControl.Dock = DockStyle.Fill;
			Controls.Add(panelUserControl);
		}

		public PropertySheetControl(IVisualObject visualObject)
			: this(new TypeDisplay(typeof(PropertySheetControl), visualObject))
		{
		}

		public PropertySheetControl(TypeDisplay typeDisplay)
			: this()
		{
			_typeDisplay = typeDisplay;
		}

		public event EventHandler SaveRequired;
		public event EventHandler SaveNoLongerRequired;
		public event EventHandler MandatoryDataFilledChanged;
		public event EventHandler TypeDisplayChanged;
		public event EventHandler ItemNavigation;

		/// <summary>
		/// The object the controls edit: the bound object itself, or a copy; a change made to a
		/// copy asks for a save as a change to a bound object does.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public IStorableObject WorkingObject
		{
			get { return _workingObject; }
			set
			{
				if (_workingObject != null && !boundObjects.Contains(_workingObject)) _workingObject.SaveRequired -= BoundObject_SaveRequired;
				_workingObject = value;
				if (_workingObject != null && !boundObjects.Contains(_workingObject)) _workingObject.SaveRequired += BoundObject_SaveRequired;
			}
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public TypeDisplay TypeDisplay
		{
			get { return _typeDisplay; }
			set
			{
				_typeDisplay = value;
				if (TypeDisplayChanged != null)
				{
					TypeDisplayChanged(this, EventArgs.Empty);
				}
			}
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool MandatoryDataFilled
		{
			get { return _mandatoryDataFilled; }
			set
			{
				bool changed = _mandatoryDataFilled != value;
				_mandatoryDataFilled = value;
				if (changed && MandatoryDataFilledChanged != null)
				{
					MandatoryDataFilledChanged(this, EventArgs.Empty);
				}
			}
		}

		public virtual bool IsReadOnly
		{
			get { return false; }
		}

		public virtual bool ShowAsModalDialog
		{
			get { return false; }
		}

		public virtual string HelpFilePath
		{
			get { return null; }
		}

		public virtual bool AllowReportSheet
		{
			get { return false; }
		}

		public virtual List<OneToOneRelationStruct> AdditionalReports
		{
			get { return null; }
		}

		public virtual bool RestoreStateNeeded
		{
			get { return false; }
		}

		[DefaultValue(true)]
		public bool AllowItemNavigation
		{
			get { return _allowItemNavigation; }
			set { _allowItemNavigation = value; }
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool NextEnabled
		{
			get { return _nextEnabled; }
			set { _nextEnabled = value; }
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool PreviousEnabled
		{
			get { return _previousEnabled; }
			set { _previousEnabled = value; }
		}

		/// <summary>
		/// Shows the objects: they become the bound objects and the controls are filled from them.
		/// </summary>
		public void BindTo(IStorableObject[] objects)
		{
			foreach (IStorableObject bound in boundObjects)
			{
				bound.SaveRequired -= BoundObject_SaveRequired;
			}
			boundObjects = new ArrayList();
			WorkingObject = null;
			if (objects != null)
			{
				foreach (IStorableObject storable in objects)
				{
					if (storable == null) continue;
					boundObjects.Add(storable);
					storable.SaveRequired += BoundObject_SaveRequired;
				}
			}
			if (boundObjects.Count > 0)
			{
				BindProperties();
				UpdateMassEdition();
			}
		}

		/// <summary>
		/// Tells which property of the edited objects the control shows.
		/// </summary>
		protected void SetControlProperty(Control control, PropertyInfo property)
		{
			_controlProperties[control] = property;
		}

		/// <summary>
		/// Ties a label to the control it names. With several objects bound, a control whose
		/// property differs between them stays disabled until its label is clicked.
		/// </summary>
		protected void SetLabelControls(MassEditionLabel label, Control control)
		{
			SetLabelControls(label, new Control[] { control });
		}

		/// <summary>
		/// Ties a label to the several controls it names; they are enabled together.
		/// </summary>
		protected void SetLabelControls(MassEditionLabel label, params Control[] controls)
		{
			_labelControls[label] = controls;
			label.LinkClicked += MassEditionLabel_LinkClicked;
		}

		/// <summary>
		/// Sets a property of the working object and tells the form saving is required.
		/// </summary>
		protected void SetWorkingObjectValue(PropertyInfo property, object value)
		{
			if (WorkingObject == null) return;
			property.SetValue(WorkingObject, value, null);
			OnSaveRequired(EventArgs.Empty);
		}

		private void UpdateMassEdition()
		{
			UpdateControlsAppearance(boundObjects.Count > 1);
		}

		/// <summary>
		/// Marks the labels whose controls differ between the bound objects (mass edition) and
		/// disables those controls; without mass edition every labelled control is enabled.
		/// </summary>
		protected void UpdateControlsAppearance(bool massEdition)
		{
			foreach (KeyValuePair<MassEditionLabel, Control[]> pair in _labelControls)
			{
				bool differs = massEdition && Array.Exists(pair.Value, ValuesDiffer);
				pair.Key.MassEdition = differs;
				foreach (Control control in pair.Value)
				{
					control.Enabled = !differs;
				}
			}
		}

		/// <summary>
		/// Whether the property the control (or a control inside it) shows differs between the
		/// bound objects.
		/// </summary>
		private bool ValuesDiffer(Control control)
		{
			foreach (KeyValuePair<Control, PropertyInfo> pair in _controlProperties)
			{
				if (pair.Key != control && !control.Contains(pair.Key)) continue;
				if (!pair.Value.DeclaringType.IsInstanceOfType(boundObjects[0])) continue;
				object first = pair.Value.GetValue(boundObjects[0], null);
				for (int i = 1; i < boundObjects.Count; i++)
				{
					if (!object.Equals(first, pair.Value.GetValue(boundObjects[i], null))) return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Tells the form whether the mandatory data are filled.
		/// </summary>
		protected void SetMandatoryDataFilled(bool mandatoryDataFilled)
		{
			MandatoryDataFilled = mandatoryDataFilled;
		}

		private void MassEditionLabel_LinkClicked(object sender, EventArgs e)
		{
			MassEditionLabel label = (MassEditionLabel)sender;
			label.MassEdition = false;
			foreach (Control control in _labelControls[label])
			{
				control.Enabled = true;
			}
			OnSaveRequired(EventArgs.Empty);
		}

		/// <summary>
		/// Fills the controls from the bound objects; each sheet does it for its own type.
		/// </summary>
		protected virtual void BindProperties()
		{
			WorkingObject = boundObjects.Count == 1 ? (IStorableObject)boundObjects[0] : null;
		}

		/// <summary>
		/// Saves every bound object, then tells the form nothing is left to save. A sheet that edits
		/// a copy first gives each bound object the copy's values that its enabled controls show.
		/// </summary>
		public virtual void SaveBoundObjects()
		{
			foreach (IStorableObject storable in boundObjects)
			{
				if (WorkingObject != null && !boundObjects.Contains(WorkingObject)) CopyWorkingObjectTo(storable);
				storable.Save();
			}
			OnSaveNoLongerRequired(EventArgs.Empty);
		}

		private void CopyWorkingObjectTo(IStorableObject storable)
		{
			foreach (KeyValuePair<Control, PropertyInfo> pair in _controlProperties)
			{
				PropertyInfo property = pair.Value;
				if (!pair.Key.Enabled || !property.CanWrite) continue;
				if (!property.DeclaringType.IsInstanceOfType(storable) || !property.DeclaringType.IsInstanceOfType(WorkingObject)) continue;
				property.SetValue(storable, property.GetValue(WorkingObject, null), null);
			}
		}

		public virtual bool RestoreState()
		{
			return true;
		}

		/// <summary>
		/// Puts the focus on the first control that takes it.
		/// </summary>
		public virtual void SetFocusOnFirstProperty()
		{
			SelectNextControl(null, true, true, true, true);
		}

		public virtual ReportDocument GetReportSheet()
		{
			return null;
		}

		public virtual ReportDocument GetAdditionalReport(OneToOneRelationStruct additionalReport)
		{
			return null;
		}

		protected virtual void OnSaveRequired(EventArgs e)
		{
			if (SaveRequired != null)
			{
				SaveRequired(this, e);
			}
		}

		protected virtual void OnSaveNoLongerRequired(EventArgs e)
		{
			if (SaveNoLongerRequired != null)
			{
				SaveNoLongerRequired(this, e);
			}
		}

		/// <summary>
		/// Asks the object pad for the next or previous object.
		/// </summary>
		protected virtual void OnItemNavigation(RequestedItemType requestedItem)
		{
			RequestedItem = requestedItem;
			if (ItemNavigation != null)
			{
				ItemNavigation(this, EventArgs.Empty);
			}
		}

		private void BoundObject_SaveRequired(object sender, EventArgs e)
		{
			OnSaveRequired(e);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				foreach (IStorableObject bound in boundObjects)
				{
					bound.SaveRequired -= BoundObject_SaveRequired;
				}
			}
			base.Dispose(disposing);
		}
	}
}
