/*
 * Holds the child control managers and the display settings that ControlGenericDisplayer reads,
 * and reports changes to them through PropertyChanged. Every property setter is protected, checks
 * for disposal, and raises PropertyChanged with the property name only when the value actually
 * changes. The ControlManagers setter keeps each child's ValueChanged hooked. Once construction
 * has finished, each child change is passed on as OneValueChanged. After Dispose, the properties,
 * ValidateValues, Select and the raise methods throw ObjectDisposedException.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Reflection;

namespace Torvozo.PresentationLayer
{
	public class GenericDisplayerControlManager : IGenericDisplayerControlManager, INotifyPropertyChanged, IDisposable
	{
		#region Constructor ...

		/// <summary>
		/// Starts with no children, a maximum height of zero, null texts, and selection neither
		/// allowed nor enabled.
		/// </summary>
		public GenericDisplayerControlManager()
			: this(null, false, 0, null, null, false, null, false)
		{
		}

		public GenericDisplayerControlManager(List<IBaseControlManager> controlManagers, bool allowFastPicture, int maximumHeight, string name, string sourceId, bool allowSelection, string customSelectionToolTipText, bool enabledSelection)
		{
			// Stays false while the properties are assigned, so child value changes during
			// construction are not passed on as OneValueChanged.
			_isInitialized = false;

			ControlManagers = controlManagers;
			AllowFastPicture = allowFastPicture;
			MaximumHeight = maximumHeight;
			Name = name;
			SourceId = sourceId;
			AllowSelection = allowSelection;
			CustomSelectionToolTipText = customSelectionToolTipText;
			EnabledSelection = enabledSelection;

			_isInitialized = true;
		}
		#endregion Constructor ...

		#region Public Properties ...

		
		/// <summary>
		/// False only during the constructor; it gates ControlManager_ValueChanged.
		/// </summary>
		bool _isInitialized;
		#region ControlManagers ...

		List<IBaseControlManager> _controlManagers;
		public virtual List<IBaseControlManager> ControlManagers
		{
			get
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				return _controlManagers;
			}
			protected set
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}

				// Compared by reference, so changing the contents of the current list neither
				// re-hooks the children nor raises PropertyChanged.
				if (ControlManagers != value)
				{
					if (ControlManagers != null)
					{
						// The old children are unhooked before the new list is stored, so a child
						// left out of the new list stops reporting.
						foreach (IBaseControlManager baseControlManager in ControlManagers)
						{
							baseControlManager.ValueChanged -= ControlManager_ValueChanged;
						}
					}
					_controlManagers = value;
					if (ControlManagers != null)
					{
						foreach (IBaseControlManager baseControlManager in ControlManagers)
						{
							// A child listed twice is hooked twice and so reports each change
							// twice.
							baseControlManager.ValueChanged += ControlManager_ValueChanged;
						}
					}
					// ControlGenericDisplayer reacts to this name by rebuilding its columns once
					// it has loaded.
					OnPropertyChanged(new PropertyChangedEventArgs("ControlManagers"));
				}
			}
		}
		#endregion ControlManagers ...

		#region AllowFastPicture ...

		bool _allowFastPicture;
		public virtual bool AllowFastPicture
		{
			get
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				return _allowFastPicture;
			}
			protected set
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				if (AllowFastPicture != value)
				{
					_allowFastPicture = value;
					OnPropertyChanged(new PropertyChangedEventArgs("AllowFastPicture"));
				}
			}
		}
		#endregion AllowFastPicture ...

		#region MaximumHeight ...

		int _maximumHeight;
		/// <summary>
		/// ControlGenericDisplayer applies this value only when it is positive and below the
		/// parent's available height.
		/// </summary>
		public virtual int MaximumHeight
		{
			get
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				return _maximumHeight;
			}
			protected set
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				if (MaximumHeight != value)
				{
					_maximumHeight = value;
					OnPropertyChanged(new PropertyChangedEventArgs("MaximumHeight"));
				}
			}
		}
		#endregion MaximumHeight ...

		#region Name ...

		string _name;
		public virtual string Name
		{
			get
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				return _name;
			}
			protected set
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				if (Name != value)
				{
					_name = value;
					OnPropertyChanged(new PropertyChangedEventArgs("Name"));
				}
			}
		}
		#endregion Name ...

		#region SourceId ...

		string _sourceId;
		public virtual string SourceId
		{
			get
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				return _sourceId;
			}
			protected set
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				if (SourceId != value)
				{
					_sourceId = value;
					OnPropertyChanged(new PropertyChangedEventArgs("SourceId"));
				}
			}
		}
		#endregion SourceId ...

		#region AllowSelection ...

		bool _allowSelection;
		/// <summary>
		/// Controls whether the displayer's selection button is visible; together with
		/// EnabledSelection it also lets Return start Select.
		/// </summary>
		public virtual bool AllowSelection
		{
			get
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				return _allowSelection;
			}
			protected set
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				if (AllowSelection != value)
				{
					_allowSelection = value;
					OnPropertyChanged(new PropertyChangedEventArgs("AllowSelection"));
				}
			}
		}
		#endregion AllowSelection ...

		#region CustomSelectionToolTipText ...

		string _customSelectionToolTipText;
		/// <summary>
		/// Null or empty makes ControlGenericDisplayer show its localized search tooltip.
		/// </summary>
		public virtual string CustomSelectionToolTipText
		{
			get
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				return _customSelectionToolTipText;
			}
			protected set
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				if (CustomSelectionToolTipText != value)
				{
					_customSelectionToolTipText = value;
					OnPropertyChanged(new PropertyChangedEventArgs("CustomSelectionToolTipText"));
				}
			}
		}
		#endregion CustomSelectionToolTipText ...

		#region EnabledSelection ...

		bool _enabledSelection;
		public virtual bool EnabledSelection
		{
			get
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				return _enabledSelection;
			}
			protected set
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				if (EnabledSelection != value)
				{
					_enabledSelection = value;
					OnPropertyChanged(new PropertyChangedEventArgs("EnabledSelection"));
				}
			}
		}
		#endregion EnabledSelection ...
		#endregion Public Properties ...

		#region Public Methods ...
		/// <summary>
		/// Calls the ValidateValue method of all the BaseControlManager.
		/// </summary>
		/// <returns>Returns false if one ControlManager returns false. Otherwise true.</returns>
		public virtual bool ValidateValues()
		{
			if (Disposed)
			{
				throw new ObjectDisposedException(GetType().Name);
			}
			List<IBaseControlManager> controlManagers = ControlManagers;
			// Stops at the first child that fails; a null or empty list counts as valid.
			if (controlManagers != null && controlManagers.Count > 0)
			{
				foreach (IBaseControlManager baseControlManager in controlManagers)
				{
					if (!baseControlManager.ValidateValue())
					{
						return false;
					}
				}
			}
			return true;
		}

		/// <summary>
		/// a total view should be displayed.
		/// </summary>
		public virtual void Select()
		{
			// Only the disposal check is done here; ControlGenericDisplayer calls this when the
			// user starts selection.
			if (Disposed)
			{
				throw new ObjectDisposedException(GetType().Name);
			}
		}
		#endregion Public Methods ...

		#region Public Events ...

		#region OneValueChanged ...
		public event ValueChangedEventHandler OneValueChanged;

		protected virtual void OnOneValueChanged(ValueChangedEventArgs e)
		{
			if (Disposed)
			{
				throw new ObjectDisposedException(GetType().Name);
			}

			if (OneValueChanged != null)
			{
				OneValueChanged(this, e);
			}
		}
		#endregion OneValueChanged ...

		public event EventHandler SelectionDone;
		protected virtual void OnSelectionDone(EventArgs e)
		{
			if (Disposed)
			{
				throw new ObjectDisposedException(GetType().Name);
			}

			if (SelectionDone != null)
			{
				SelectionDone(this, e);
			}
		}

		#region NotifyPropertyChanged Implementation
		/// <summary>
		/// Creates the event for the NotifyPropertyChanged event 
		/// </summary>
		public virtual event PropertyChangedEventHandler PropertyChanged;

		/// <summary>
		/// Raises the PropertyChanged event. 
		/// </summary>
		/// <param name="e">PropertyChangedEventArgs with the information, which property has been changed.</param>
		protected virtual void OnPropertyChanged(PropertyChangedEventArgs e)
		{
			if (Disposed)
			{
				throw new ObjectDisposedException(GetType().Name);
			}

			if (PropertyChanged != null)
			{
				PropertyChanged(this, e);
			}
		}

		/// <summary>
		/// Raises the PropertyChanged event. 
		/// </summary>
		/// <param name="propertyMethodBase">MethodBase from the changed property.</param>
		protected virtual void OnPropertyChanged(MethodBase propertyMethodBase)
		{
			if (Disposed)
			{
				throw new ObjectDisposedException(GetType().Name);
			}

			if (propertyMethodBase == null)
			{
				return;
			}
			// Drops the four-character accessor prefix, so a MethodBase named "set_Name" raises
			// the change for "Name"; a name shorter than four characters throws.
			string propertyName = propertyMethodBase.Name.Substring(4);
			OnPropertyChanged(new PropertyChangedEventArgs(propertyName));
		}

		#endregion NotifyPropertyChanged Implementation 

		#endregion Public Events ...

		#region Construction & Destruction
		#region IDisposable Implementation ...

		/// <summary>
		/// Set once by Dispose(bool) and never cleared.
		/// </summary>
		private bool Disposed { get; set; }

		/// <summary>
		/// Frees the Resources, which are allocated from this class.
		/// </summary>
		public void Dispose()
		{
			Dispose(true);
		}

		/// <summary>
		/// Frees the Resources, which are allocated from this class.
		/// </summary>
		/// <param name="disposing">Determines whether the Handle-Objects will be released or not.</param>
		protected virtual void Dispose(bool disposing)
		{
			// A second Dispose call does nothing.
			if (!Disposed)
			{
				// Release only the managed Resource, which are uses in the Handle-Object
				if (disposing)
				{
					// Runs before Disposed is set, so the setter can still unhook the children,
					// and listeners receive one last ControlManagers change.
					ControlManagers = null;
				}
				Disposed = true;
			}
		}
		#endregion IDisposable Implementation ...
		#endregion Construction & Destruction

		#region Control Manager Events

		void ControlManager_ValueChanged(object sender, ValueChangedEventArgs e)
		{
			// Suppressed only while the constructor is still assigning properties.
			if (_isInitialized)
			{
				OnOneValueChanged(e);
			}
		}
		#endregion Control Manager Events
	}
}
