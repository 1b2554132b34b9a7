using System;
using System.ComponentModel;


namespace Torvozo.PresentationLayer
{

	/// <summary>
	///
	/// Implement a manager that will allow the user to enter a string linked with a zip code.
	///
	/// </summary>
	/// <remarks>
	///
	/// This manager has the logic to know in which conditions a value is acceptable, and the rules to authorize the program
	/// to enter a value. In addition, it also contains some settings that will modify the title of the control, and whether
	/// a search can be started from the associated control.
	///
	/// </remarks>
	public class ZipCodeControlManager : StringControlManager, IZipCodeControlManager
	{

		/// <summary>
		///
		/// Contains the info about whether the search has to be allowed, or not.
		///
		/// </summary>
		private bool _allowSearch;


		/// <summary>
		///
		/// Default constructor.
		///
		/// </summary>
		public ZipCodeControlManager() : this(null, null, false, false, null, 0, false, false)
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
		/// <param name="allowSearch">
		/// Contains the info about whether the search has to be allowed, or not.
		/// </param>
		public ZipCodeControlManager(string text, object value, bool allowUpdate, bool useTouchScreenExtension, string sourceId, int maxLength, bool displayAsMandatory, bool allowSearch) : base(text, value, allowUpdate, useTouchScreenExtension, sourceId, maxLength, displayAsMandatory)
		{
			// Set last so the notification for it only happens after the base class has set up all
			// other properties.
			AllowSearch = allowSearch;
		}


		/// <summary>
		///
		/// Gets or sets the info about whether the search has to be allowed, or not.
		///
		/// </summary>
		/// <value>
		///
		/// True in case the search button has to be shown, false if it has to be hidden.
		///
		/// </value>
		/// <remarks>
		///
		/// Getting this property returns the info stored in the <see cref="_allowSearch" /> variable. Setting this property
		/// stores the info about whether the search button has to be displayed or not, and updates the associated control
		/// accordingly.
		///
		/// </remarks>
		public virtual bool AllowSearch
		{
			get
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}

				return _allowSearch;
			}
			set
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}

				// Assigning the current value again raises no notification, so the button and
				// layout are not refreshed.
				if (AllowSearch != value)
				{
					_allowSearch = value;

					OnPropertyChanged(new PropertyChangedEventArgs("AllowSearch"));
				}
			}
		}


		/// <summary>
		///
		/// Gets triggered each time the user presses the **Search** button.
		///
		/// </summary>
		/// <remarks>
		///
		/// This implementation does nothing; derived classes override this method in order to perform the search.
		///
		/// </remarks>
		public virtual void Search()
		{
			// The base search does nothing except reject calls after disposal; a derived class
			// doing real work should keep this check or call the base method first.
			if (Disposed)
			{
				throw new ObjectDisposedException(GetType().Name);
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
			if (!Disposed)
			{
				Disposed = true;
			}

			// Calling the base method always runs, so the base class sets its own disposed flag as
			// well.
			base.Dispose(disposing);
		}
	}
}
