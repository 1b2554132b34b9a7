using System;
using System.ComponentModel;
using System.Reflection;
using Torvozo.Services;
using Torvozo.CRMServices;
using Torvozo.Application;

namespace Torvozo.CRMApplication
{
	/// <summary>
	/// Family.
	/// </summary>
	class Family : TorvoZo.Windows.Forms.StorableObject, INotifyPropertyChanged
	{
		#region Fields

		/// <summary>
		/// Last family id saved. This field allows to know if object pad should select last object saved.
		/// Should be reinitialized to null at the beginning and the end of application or context.
		/// </summary>
		private static String _lastSavedObjectIdToSelect = null;
		private readonly LoginView _login;
		private readonly TorvoZo.Windows.Forms.IWindowManager _windowManagerOwner;

		/// <summary>
		/// Family.
		/// </summary>
		private FamilyView _familyView = null;

		#endregion
		#region Internal properties

		/// <summary>
		/// Last family id saved. This field allows to know if object pad should select last object saved.
		/// Should be reinitialized to null at the beginning and the end of application or context.
		/// </summary>
		internal static String LastSavedObjectIdToSelect
		{
			get
			{
				return _lastSavedObjectIdToSelect;
			}
			set
			{
				// This is static, so one value is shared by all Family instances and overwritten
				// by each successful Save.
				_lastSavedObjectIdToSelect = value;
			}
		}

		#endregion
		#region Public Constructors

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="windowManagerOwner">Window manager that will be the owner of message boxes displayed.</param>
		/// <param name="login">Login information.</param>
		/// <param name="familyView">Existing family if not null.</param>
		public Family(TorvoZo.Windows.Forms.IWindowManager windowManagerOwner, LoginView login, FamilyView familyView)
		{
			// A null view is replaced by an empty one, so properties never dereference null. Id is
			// then whatever a new FamilyView holds.
			this._login = login;
			_windowManagerOwner = windowManagerOwner;
			// If view passed in constructor is null, create a new one.
			this._familyView = familyView ?? new FamilyView();
		}

		#endregion
		#region Properties

		/// <summary>
		/// Gets id.
		/// Used by WindowManager.GetCurrentSecondaryWindowObject and internally for consistency when updating a view.
		/// </summary>
		/// <value>Id.</value>
		public String Id
		{
			get
			{
				return this._familyView.Id;
			}
		}

		/// <summary>
		/// Gets or sets name.
		/// </summary>
		/// <value>Name.</value>
		public String Name
		{
			get
			{
				return this._familyView.Name;
			}
			set
			{
				// Assigning the current value raises no event, so it does not mark the object as
				// needing a save.
				if (value != this.Name)
				{
					this._familyView.Name = value;
					this.OnPropertyChanged(new PropertyChangedEventArgs("Name"));
				}
			}
		}

		/// <summary>
		/// Gets or sets origin internal reference.
		/// </summary>
		/// <value>Origin internal reference.</value>
		public String InternalReference
		{
			get
			{
				return this._familyView.InternalReference;
			}
			set
			{
				if (value != this.InternalReference)
				{
					this._familyView.InternalReference = value;
					this.OnPropertyChanged(new PropertyChangedEventArgs("InternalReference"));
				}
			}
		}

		/// <summary>
		/// Gets destination external reference.
		/// </summary>
		/// <value>Destination external reference.</value>
		public String ExternalReference
		{
			get
			{
				return this._familyView.ExternalReference;
			}
		}

		/// <summary>
		/// Gets or sets familyType id.
		/// </summary>
		/// <value>FamilyType id.</value>
		public String FamilyTypeId
		{
			get
			{
				return this._familyView.FamilyTypeId;
			}
			set
			{
				if (value != this.FamilyTypeId)
				{
					this._familyView.FamilyTypeId = value;
					this.OnPropertyChanged(new PropertyChangedEventArgs("FamilyTypeId"));
				}
			}
		}

		/// <summary>
		/// Gets or sets whether mailing is allowed.
		/// </summary>
		/// <value>True if mailing is allowed.</value>
		public Boolean MailingAllowed
		{
			get
			{
				return this._familyView.MailingAllowed;
			}
			set
			{
				if (value != this.MailingAllowed)
				{
					this._familyView.MailingAllowed = value;
					this.OnPropertyChanged(new PropertyChangedEventArgs("MailingAllowed"));
				}
			}
		}

		#endregion
		#region Public Methods

		/// <summary>
		/// UniqueId property used internally for consistency when updating a selected object.
		/// </summary>
		/// <returns>UniqueId.</returns>
		public override object UniqueId
		{
			get
			{
				return Id;
			}
		}

		/// <summary>
		/// Clone object for duplication used by WindowManager.GetSecondaryWindowObject.
		/// </summary>
		/// <returns>Clone.</returns>
		public override object Clone()
		{
			// Duplicate.
			FamilyView newFamily = (FamilyView)FamilyServiceManager.MyInstance.DuplicateObject(this._login, this._familyView);
			// If the service cannot duplicate, a blank family is returned instead, so the caller
			// always gets an object.
			if (newFamily == null)
			{
				// Creation.
				newFamily = new FamilyView();
			}
			// Return object.
			return new Family(_windowManagerOwner, this._login, newFamily);
		}

		/// <summary>
		/// Save used by WindowManager.GetSecondaryWindowObject.
		/// For a view, two methods can exist : SelectionView or FullView. In this case FamilyView is a SelectionView.
		/// </summary>
		public override void Save()
		{
			// Check functional and technical rights.
			ValidationView validationViewFunctionalRight = FamilyServiceManager.MyInstance.GetObjectRight(this._login, Family.FamilyViewToShortView(this._familyView), ObjectFunctionEnum.Update);
			ValidationView validationView = null;
			// Technical right.
			if (validationViewFunctionalRight == null || validationViewFunctionalRight.Value)
			{
				// Update.
				validationView = FamilyServiceManager.MyInstance.UpdateObject(this._login, this._familyView);
			}
			// After the update, every public property, Id included, is announced as changed so
			// bound controls reload. Each announcement also raises SaveRequired through
			// OnPropertyChanged.
			foreach (PropertyInfo propertyInfo in typeof(Family).GetProperties())
			{
				OnPropertyChanged(new PropertyChangedEventArgs(propertyInfo.Name));
			}
			// Warn if there was a problem with rights et technical errors.
			Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, validationViewFunctionalRight);
			// The rights message is shown before the update message, even though the update ran
			// first.
			Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, validationView);
			// The id is kept for object pad selection only when both the right and the update
			// succeeded, with null counting as success.
			if (validationViewFunctionalRight == null || validationViewFunctionalRight.Value)
			{
				if (validationView == null || validationView.Value)
				{
					LastSavedObjectIdToSelect = this.Id;
				}
			}
		}

		/// <summary>
		/// Delete used by WindowManager.GetSecondaryWindowObject.
		/// For a view, three methods can exist : SelectionView, FullView or CheckView. In this case FamilyView is a FullView.
		/// </summary>
		public override void Delete()
		{
			// Check functional and technical rights.
			ValidationView validationViewFunctionalRight = FamilyServiceManager.MyInstance.GetObjectRight(this._login, Family.FamilyViewToShortView(this._familyView), ObjectFunctionEnum.Delete);
			// Warn if right problem.
			Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, validationViewFunctionalRight);
			// The rights message is shown before any removal attempt. Removal runs only when the
			// right is null or true.
			ValidationView validationView = null;
			// Technical right.
			if (validationViewFunctionalRight == null || validationViewFunctionalRight.Value)
			{
				// Remove.
				validationView = FamilyServiceManager.MyInstance.RemoveObject(this._login, this._familyView);
			}
			// Warn if there was a technical error.
			Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, validationView);
		}

		/// <summary>
		/// Retrieve used by WindowManager.GetSecondaryWindowObject.
		/// Retrieve in database a family with its complete information.
		/// </summary>
		public override void Retrieve()
		{
			// Get view.
			this._familyView = (FamilyView)FamilyServiceManager.MyInstance.GetFullView(this._login, this.Id);
			// When no family is found, the object holds an empty view, so Id no longer matches the
			// one that was looked up.
			if (this._familyView == null)
			{
				// Creation.
				this._familyView = new FamilyView();
			}
		}

		/// <summary>
		/// PropertyChanged event used for refresh.
		/// </summary>
		public event PropertyChangedEventHandler PropertyChanged;

		/// <summary>
		/// If a property changed, the event is called to refresh the auto binded window form controls.
		/// </summary>
		/// <param name="e">Parameters.</param>
		protected void OnPropertyChanged(PropertyChangedEventArgs e)
		{
			// Listeners are notified first and SaveRequired is raised last, in the order the
			// existing comment requires.
			if (PropertyChanged != null)
			{
				PropertyChanged(this, e);
			}
			// A property changed, we can Save. This method must be called at the END of the OnPropertyChanged Method Only.
			base.OnSaveRequired(EventArgs.Empty);
		}

		/// <summary>
		/// Override ToString().
		/// </summary>
		/// <returns>ToString.</returns>
		public override string ToString()
		{
			// This reads the stored text of the view. Editing Name or the references here does not
			// update it.
			return this._familyView.StringRepresentation;
		}

		/// <summary>
		/// Convert a family to a view.
		/// </summary>
		/// <param name="family">Family.</param>
		/// <returns>View.</returns>
		internal static FamilyView FamilyToFamilyView(Family family)
		{
			if (family == null)
			{
				return null;
			}
			FamilyView view = new FamilyView();
			view.ExternalReference = family.ExternalReference;
			view.FamilyTypeId = family.FamilyTypeId;
			view.Id = family.Id;
			view.InternalReference = family.InternalReference;
			view.MailingAllowed = family.MailingAllowed;
			view.Name = family.Name;
			// StringRepresentation is taken from ToString, which is the view's stored text.
			view.StringRepresentation = family.ToString();
			return view;
		}

		/// <summary>
		/// Convert a family view to a short view because family is a selection view in spite of its name.
		/// </summary>
		/// <param name="family">Family view.</param>
		/// <returns>ShortView.</returns>
		internal static ShortView FamilyViewToShortView(FamilyView family)
		{
			if (family == null)
			{
				return null;
			}
			ShortView view = new ShortView();
			view.Id = family.Id;
			// The internal reference serves as the short name.
			view.ShortName = family.InternalReference;
			view.StringRepresentation = family.ToString();
			return view;
		}

		/// <summary>
		/// Convert a family to a short view because family is a selection view in spite of its name.
		/// </summary>
		/// <param name="family">Family view.</param>
		/// <returns>ShortView.</returns>
		internal static ShortView FamilyToShortView(Family family)
		{
			if (family == null)
			{
				return null;
			}
			ShortView view = new ShortView();
			view.Id = family.Id;
			view.ShortName = family.InternalReference;
			view.StringRepresentation = family.ToString();
			return view;
		}

		#endregion
	}
}
