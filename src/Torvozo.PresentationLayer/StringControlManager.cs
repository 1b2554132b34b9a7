using System;
using System.ComponentModel;


namespace Torvozo.PresentationLayer
{

	/// <summary>
	///
	/// Implement a manager that will allow the user to enter a string.
	///
	/// </summary>
	/// <remarks>
	///
	/// This manager has the logic to know in which conditions a value is acceptable, and the rules to authorize the program
	/// to enter a value. In addition, it also contains some settings that will modify the title of the control.
	///
	/// </remarks>
	public class StringControlManager : BaseControlManager, IStringControlManager
	{

		/// <summary>
		///
		/// Contains the maximum number of characters that the user can type in the associated control.
		///
		/// </summary>
		private int _maxLength;


		/// <summary>
		///
		/// Contains the info about whether the control is required, so the edit box needs to be highlighted, or not.
		///
		/// </summary>
		private bool _displayAsMandatory;


		/// <summary>
		///
		/// Default constructor.
		///
		/// </summary>
		public StringControlManager() : this(null, null, false, false, null, 0, false)
		{
		}


		/// <summary>
		///
		/// Constructor that allows to set the most important properties at initialization.
		///
		/// </summary>
		/// <param name="text">
		/// The naming that should be associated to this control.
		/// </param>
		/// <param name="value">
		/// The value that should be displayed.
		/// </param>
		/// <param name="allowUpdate">
		/// Indicates whether if the user should be allowed to update this control or not.
		/// </param>
		/// <param name="useTouchScreenExtension">
		/// Indicates whether if the control code should try to show a touch screen extension pad when entering the control.
		/// </param>
		/// <param name="sourceId">
		/// The naming of the source for the keyboard.
		/// </param>
		/// <param name="maxLength">
		/// The maximum number of characters that the user can type in the associated control.
		/// </param>
		/// <param name="displayAsMandatory">
		/// Contains the info about whether the control is required, so the edit box needs to be highlighted, or not.
		/// </param>
		public StringControlManager(string text, object value, bool allowUpdate, bool useTouchScreenExtension, string sourceId, int maxLength, bool displayAsMandatory) : base(text, value, allowUpdate, useTouchScreenExtension,  sourceId)
		{
			// Both go through the property setters, so each raises a change notification only when
			// the value differs from the field default.
			MaxLength = maxLength;
			DisplayAsMandatory = displayAsMandatory;
		}


		/// <summary>
		///
		/// Gets or sets the maximum number of characters that the user can type in the edit box.
		///
		/// </summary>
		/// <value>
		///
		/// Integer that represents the maximum number of characters the user can enter.
		///
		/// </value>
		/// <remarks>
		///
		/// Getting this property returns the maximum number of characters that are stored in the <see cref="_maxLength" />
		/// variable. Setting this property saves the number of characters the associated control can enter, and updates the
		/// associated <see cref="ControlString" /> control.
		///
		/// </remarks>
		public virtual int MaxLength
		{
			get
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}

				return _maxLength;
			}
			set
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}

				// Assigning the current value again raises no notification.
				if (MaxLength != value)
				{
					_maxLength = value;

					OnPropertyChanged(new PropertyChangedEventArgs("MaxLength"));
				}
			}
		}


		/// <summary>
		///
		/// Gets or sets the value that tells the associated property to highlight the edit control as mandatory, or not.
		///
		/// </summary>
		/// <value>
		///
		/// True in case the associated control has to be highlighted, false otherwise.
		///
		/// </value>
		/// <remarks>
		///
		/// Getting this property returns the required value that has been stored in the <see cref="_displayAsMandatory" />
		/// variable. Setting this property stores the highlight value in this variable, and updates the associated
		/// <see cref="ControlString" /> control as needed.
		///
		/// </remarks>
		public virtual bool DisplayAsMandatory
		{
			get
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}

				return _displayAsMandatory;
			}
			set
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}

				// Assigning the current value again raises no notification, so the control layout
				// is not redone.
				if (DisplayAsMandatory != value)
				{
					_displayAsMandatory = value;

					OnPropertyChanged(new PropertyChangedEventArgs("DisplayAsMandatory"));
				}
			}
		}


		/// <summary>
		///
		/// Property used internally to identify whether this object has been already disposed.
		///
		/// </summary>
		/// <value>
		/// True in case the dispose function was already run, false otherwise.
		/// </value>
		/// <remarks>
		///
		/// This variable is not part of the protected interface of this object since we implement the Dispose() interface, and
		/// never want to use it on the base class.
		///
		/// </remarks>
		private bool Disposed { get; set; }


		/// <summary>
		///
		/// Automatically called by the .NET framework when the object is about to be destroyed.
		///
		/// </summary>
		/// <param name="disposing">
		/// Equal to true in case it is a call from the Dispose() method, false if it is called from a finalizer.
		/// </param>
		protected override void Dispose(bool disposing)
		{
			// Once set, every property getter and setter on this class throws
			// ObjectDisposedException.
			if (!Disposed)
			{
				Disposed = true;
			}

			base.Dispose(disposing);
		}
	}
}
