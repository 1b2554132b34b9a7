/*
 * Holds the state of a generic secondary window that can offer up to three one-to-one selection
 * lists, three text boxes and two date periods. Each property getter and setter first throws
 * ObjectDisposedException once Disposed is true, then reads or writes one private field. Each
 * setter then raises a change notification through OnPropertyChanged, carrying the property's own
 * name. No value is validated or coordinated with another here: setting a date never clamps it to
 * its min or max, text is never cut to its max length, and nothing in this class applies
 * EnabledControls or VisibleControls to anything. Fields start with empty labels, a max length of
 * 32767, date values taken at creation and the full DateTime range as limits.
 */
using System.ComponentModel; 
using System; 

using TorvoZo.Windows.Forms; 
using System.Drawing;

namespace Torvozo.PresentationLayer {
	
	/// <summary>
	/// Every property is virtual, so a subclass can add checks or side effects without changing the
	/// public surface that the interface exposes.
	/// </summary>
	public class GenericWindowManager : SecondaryWindowManager, IGenericWindowManager {
		/// <summary>
		/// Every base constructor argument is null or an empty string, so no window-specific
		/// content is supplied at construction and callers fill it in later through the properties.
		/// The size is assigned after the base constructor has run, so this shared small size
		/// replaces any size the base set.
		/// </summary>
		public GenericWindowManager() : base(null, string.Empty, string.Empty, null, string.Empty) {
			this.Size = PresentationLayerHelper.cSecondaryWindowSmallSize;
		}

		/// <summary>
		/// Caption for the first selection list; the second and third lists below repeat the same
		/// label, items and selection pattern.
		/// </summary>
		public virtual string FirstOneToOneLabel {
			get {
				// The disposed check comes before the field is read, so a disposed manager fails
				// with its runtime type name instead of returning leftover state.
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _firstOneToOneLabel;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_firstOneToOneLabel = value;
					// The notification is raised after the field is stored, so a handler that
					// reads the property sees the new value. It is raised on every assignment,
					// even when the value is unchanged, so assigning the same label twice notifies
					// twice.
					OnPropertyChanged(new PropertyChangedEventArgs("FirstOneToOneLabel"));
			}
		}

		/// <summary>
		/// The setter keeps the caller's array reference. Changing an element of that array later
		/// raises no notification, because only assigning a whole array goes through this setter.
		/// </summary>
		public virtual OneToOneRelationStruct[] FirstOneToOneObjects {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _firstOneToOneObjects;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_firstOneToOneObjects = value;
					OnPropertyChanged(new PropertyChangedEventArgs("FirstOneToOneObjects"));
			}
		}

		/// <summary>
		/// Nothing here checks that the selected entry is one of FirstOneToOneObjects; any value is
		/// stored and announced as is.
		/// </summary>
		public virtual OneToOneRelationStruct FirstOneToOneSelectedObject {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _firstOneToOneSelectedObject;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_firstOneToOneSelectedObject = value;
					OnPropertyChanged(new PropertyChangedEventArgs("FirstOneToOneSelectedObject"));
			}
		}

		/// <summary>
		/// Second list caption, kept apart from the first so each list can be labelled
		/// independently.
		/// </summary>
		public virtual string SecondOneToOneLabel {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _secondOneToOneLabel;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_secondOneToOneLabel = value;
					OnPropertyChanged(new PropertyChangedEventArgs("SecondOneToOneLabel"));
			}
		}

		/// <summary>
		/// Same reference behaviour as the first list: the array is null until it is assigned, and
		/// later edits to its elements go unannounced.
		/// </summary>
		public virtual OneToOneRelationStruct[] SecondOneToOneObjects {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _secondOneToOneObjects;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_secondOneToOneObjects = value;
					OnPropertyChanged(new PropertyChangedEventArgs("SecondOneToOneObjects"));
			}
		}

		/// <summary>
		/// The second selection is not tied to the second list's items or to the other selections.
		/// </summary>
		public virtual OneToOneRelationStruct SecondOneToOneSelectedObject {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _secondOneToOneSelectedObject;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_secondOneToOneSelectedObject = value;
					OnPropertyChanged(new PropertyChangedEventArgs("SecondOneToOneSelectedObject"));
			}
		}

		/// <summary>
		/// Third list caption, following the same disposed check and notify-after-store order as
		/// the others.
		/// </summary>
		public virtual string ThirdOneToOneLabel {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _thirdOneToOneLabel;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_thirdOneToOneLabel = value;
					OnPropertyChanged(new PropertyChangedEventArgs("ThirdOneToOneLabel"));
			}
		}

		public virtual OneToOneRelationStruct[] ThirdOneToOneObjects {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _thirdOneToOneObjects;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_thirdOneToOneObjects = value;
					OnPropertyChanged(new PropertyChangedEventArgs("ThirdOneToOneObjects"));
			}
		}

		/// <summary>
		/// As with the other selections, any value is accepted and reported.
		/// </summary>
		public virtual OneToOneRelationStruct ThirdOneToOneSelectedObject {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _thirdOneToOneSelectedObject;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_thirdOneToOneSelectedObject = value;
					OnPropertyChanged(new PropertyChangedEventArgs("ThirdOneToOneSelectedObject"));
			}
		}

		/// <summary>
		/// The text box properties come in label, value and max-length triples, one triple per box.
		/// </summary>
		public virtual string FirstTextBoxLabel {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _firstTextBoxLabel;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_firstTextBoxLabel = value;
					OnPropertyChanged(new PropertyChangedEventArgs("FirstTextBoxLabel"));
			}
		}

		/// <summary>
		/// The value is not cut to FirstTextBoxMaxLength here. A 40-character string stored while
		/// the max length is 10 keeps all 40 characters.
		/// </summary>
		public virtual string FirstTextBoxValue {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _firstTextBoxValue;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_firstTextBoxValue = value;
					OnPropertyChanged(new PropertyChangedEventArgs("FirstTextBoxValue"));
			}
		}

		/// <summary>
		/// Any int is accepted, including zero or a negative number; the default is 32767 until
		/// something assigns another value.
		/// </summary>
		public virtual int FirstTextBoxMaxLength {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _firstTextBoxMaxLength;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_firstTextBoxMaxLength = value;
					OnPropertyChanged(new PropertyChangedEventArgs("FirstTextBoxMaxLength"));
			}
		}

		public virtual string SecondTextBoxLabel {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _secondTextBoxLabel;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_secondTextBoxLabel = value;
					OnPropertyChanged(new PropertyChangedEventArgs("SecondTextBoxLabel"));
			}
		}

		/// <summary>
		/// Same value rules as the first box: the value is stored whole, whatever
		/// SecondTextBoxMaxLength holds.
		/// </summary>
		public virtual string SecondTextBoxValue {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _secondTextBoxValue;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_secondTextBoxValue = value;
					OnPropertyChanged(new PropertyChangedEventArgs("SecondTextBoxValue"));
			}
		}

		public virtual int SecondTextBoxMaxLength {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _secondTextBoxMaxLength;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_secondTextBoxMaxLength = value;
					OnPropertyChanged(new PropertyChangedEventArgs("SecondTextBoxMaxLength"));
			}
		}

		public virtual string ThirdTextBoxLabel {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _thirdTextBoxLabel;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_thirdTextBoxLabel = value;
					OnPropertyChanged(new PropertyChangedEventArgs("ThirdTextBoxLabel"));
			}
		}

		/// <summary>
		/// Like the other two boxes, the value and its max length are independent fields with
		/// separate notifications.
		/// </summary>
		public virtual string ThirdTextBoxValue {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _thirdTextBoxValue;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_thirdTextBoxValue = value;
					OnPropertyChanged(new PropertyChangedEventArgs("ThirdTextBoxValue"));
			}
		}

		public virtual int ThirdTextBoxMaxLength {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _thirdTextBoxMaxLength;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_thirdTextBoxMaxLength = value;
					OnPropertyChanged(new PropertyChangedEventArgs("ThirdTextBoxMaxLength"));
			}
		}

		/// <summary>
		/// The period properties group a label, an IsSpecified flag and start and end pickers, each
		/// picker with its own value, min and max.
		/// </summary>
		public virtual string FirstPeriodLabel {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _firstPeriodLabel;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_firstPeriodLabel = value;
					OnPropertyChanged(new PropertyChangedEventArgs("FirstPeriodLabel"));
			}
		}

		/// <summary>
		/// This flag is separate from the dates. Setting it to false leaves every FirstPeriod date
		/// as it was, so callers must read the flag before trusting the dates.
		/// </summary>
		public virtual bool FirstPeriodIsSpecified {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _firstPeriodIsSpecified;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_firstPeriodIsSpecified = value;
					OnPropertyChanged(new PropertyChangedEventArgs("FirstPeriodIsSpecified"));
			}
		}

		/// <summary>
		/// The start value is not compared with its min, its max or the end value. A start after
		/// the end is stored and announced just like any other date.
		/// </summary>
		public virtual DateTime FirstPeriodStartDatePickerValue {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _firstPeriodStartDatePickerValue;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_firstPeriodStartDatePickerValue = value;
					OnPropertyChanged(new PropertyChangedEventArgs("FirstPeriodStartDatePickerValue"));
			}
		}

		/// <summary>
		/// Changing the min does not move a current start value that now falls below it; the two
		/// fields are not linked here.
		/// </summary>
		public virtual DateTime FirstPeriodStartDatePickerMinDate {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _firstPeriodStartDatePickerMinDate;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_firstPeriodStartDatePickerMinDate = value;
					OnPropertyChanged(new PropertyChangedEventArgs("FirstPeriodStartDatePickerMinDate"));
			}
		}

		public virtual DateTime FirstPeriodStartDatePickerMaxDate {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _firstPeriodStartDatePickerMaxDate;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_firstPeriodStartDatePickerMaxDate = value;
					OnPropertyChanged(new PropertyChangedEventArgs("FirstPeriodStartDatePickerMaxDate"));
			}
		}

		/// <summary>
		/// The end value follows the same rule as the start: no range or order check against the
		/// start is made in this class.
		/// </summary>
		public virtual DateTime FirstPeriodEndDatePickerValue {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _firstPeriodEndDatePickerValue;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_firstPeriodEndDatePickerValue = value;
					OnPropertyChanged(new PropertyChangedEventArgs("FirstPeriodEndDatePickerValue"));
			}
		}

		/// <summary>
		/// The notification uses the public property name, not the backing field's name, so
		/// listeners match on FirstPeriodEndDatePickerMinDate.
		/// </summary>
		public virtual DateTime FirstPeriodEndDatePickerMinDate {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _firstPerioEndDatePickerMinDate;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_firstPerioEndDatePickerMinDate = value;
					OnPropertyChanged(new PropertyChangedEventArgs("FirstPeriodEndDatePickerMinDate"));
			}
		}

		public virtual DateTime FirstPeriodEndDatePickerMaxDate {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _firstPeriodEndDatePickerMaxDate;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_firstPeriodEndDatePickerMaxDate = value;
					OnPropertyChanged(new PropertyChangedEventArgs("FirstPeriodEndDatePickerMaxDate"));
			}
		}

		public virtual string SecondPeriodLabel {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _secondPeriodLabel;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_secondPeriodLabel = value;
					OnPropertyChanged(new PropertyChangedEventArgs("SecondPeriodLabel"));
			}
		}

		/// <summary>
		/// Second period flag; it is independent of the first period's flag and dates.
		/// </summary>
		public virtual bool SecondPeriodIsSpecified {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _secondPeriodIsSpecified;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_secondPeriodIsSpecified = value;
					OnPropertyChanged(new PropertyChangedEventArgs("SecondPeriodIsSpecified"));
			}
		}

		/// <summary>
		/// Same rules as the first period: the start is stored without any range or order check.
		/// </summary>
		public virtual DateTime SecondPeriodStartDatePickerValue {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _secondPeriodStartDatePickerValue;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_secondPeriodStartDatePickerValue = value;
					OnPropertyChanged(new PropertyChangedEventArgs("SecondPeriodStartDatePickerValue"));
			}
		}

		public virtual DateTime SecondPeriodStartDatePickerMinDate {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _secondPeriodStartDatePickerMinDate;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_secondPeriodStartDatePickerMinDate = value;
					OnPropertyChanged(new PropertyChangedEventArgs("SecondPeriodStartDatePickerMinDate"));
			}
		}

		public virtual DateTime SecondPeriodStartDatePickerMaxDate {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _secondPeriodStartDatePickerMaxDate;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_secondPeriodStartDatePickerMaxDate = value;
					OnPropertyChanged(new PropertyChangedEventArgs("SecondPeriodStartDatePickerMaxDate"));
			}
		}

		public virtual DateTime SecondPeriodEndDatePickerValue {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _secondPeriodEndDatePickerValue;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_secondPeriodEndDatePickerValue = value;
					OnPropertyChanged(new PropertyChangedEventArgs("SecondPeriodEndDatePickerValue"));
			}
		}

		/// <summary>
		/// As in the first period, the event carries the property name, while the backing field has
		/// its own spelling.
		/// </summary>
		public virtual DateTime SecondPeriodEndDatePickerMinDate {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _secondPerioEndDatePickerMinDate;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_secondPerioEndDatePickerMinDate = value;
					OnPropertyChanged(new PropertyChangedEventArgs("SecondPeriodEndDatePickerMinDate"));
			}
		}

		public virtual DateTime SecondPeriodEndDatePickerMaxDate {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _secondPeriodEndDatePickerMaxDate;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_secondPeriodEndDatePickerMaxDate = value;
					OnPropertyChanged(new PropertyChangedEventArgs("SecondPeriodEndDatePickerMaxDate"));
			}
		}

		/// <summary>
		/// The whole enum value is stored and reported. This class never enables or disables a
		/// control from it; that effect depends on whoever handles the notification.
		/// </summary>
		public virtual Controls4GenericWindowEnum EnabledControls {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _enabledControls;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_enabledControls = value;
					OnPropertyChanged(new PropertyChangedEventArgs("EnabledControls"));
			}
		}

		/// <summary>
		/// Kept in a separate field from EnabledControls, so a control can be given different
		/// visible and enabled settings.
		/// </summary>
		public virtual Controls4GenericWindowEnum VisibleControls {
			get {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					return _visibleControls;
			}
			set {
				if( Disposed ) throw new ObjectDisposedException(GetType().Name);
					_visibleControls = value;
					OnPropertyChanged(new PropertyChangedEventArgs("VisibleControls"));
			}
		}

    	
		/// <summary>
		/// The item arrays stay null until they are assigned, so a getter called before any
		/// assignment returns null and callers must allow for that.
		/// </summary>
		private OneToOneRelationStruct[] _firstOneToOneObjects = null;
		/// <summary>
		/// Selections hold their type's default value until assigned.
		/// </summary>
		private OneToOneRelationStruct _firstOneToOneSelectedObject;
		private OneToOneRelationStruct[] _secondOneToOneObjects = null;
		private OneToOneRelationStruct _secondOneToOneSelectedObject;
		private OneToOneRelationStruct[] _thirdOneToOneObjects = null;
		private OneToOneRelationStruct _thirdOneToOneSelectedObject;
		/// <summary>
		/// Both periods start out unspecified, so their dates carry no meaning until a caller sets
		/// the flag.
		/// </summary>
		private bool _firstPeriodIsSpecified = false;
		private bool _secondPeriodIsSpecified = false;
		/// <summary>
		/// Zero is the starting value for both control settings, whatever named members the enum
		/// defines.
		/// </summary>
		private Controls4GenericWindowEnum _enabledControls = 0;
		private Controls4GenericWindowEnum _visibleControls = 0;
		
		/// <summary>
		/// Labels start as empty strings rather than null, so a reader can use them before any
		/// assignment without a null check.
		/// </summary>
		private string _firstOneToOneLabel = string.Empty;
		private string _secondOneToOneLabel = string.Empty;
		private string _thirdOneToOneLabel = string.Empty;
		private string _firstTextBoxLabel = string.Empty;
		private string _firstTextBoxValue = string.Empty;
		/// <summary>
		/// 32767 is the starting limit for each of the three boxes until a caller assigns another
		/// one.
		/// </summary>
		private Int32 _firstTextBoxMaxLength = 32767;		
		private string _secondTextBoxLabel = string.Empty;
		private string _secondTextBoxValue = string.Empty;
		private Int32 _secondTextBoxMaxLength = 32767;		
		private string _thirdTextBoxLabel = string.Empty;
		private string _thirdTextBoxValue = string.Empty;
		private Int32 _thirdTextBoxMaxLength = 32767;		
		
		private string _firstPeriodLabel = string.Empty;
		/// <summary>
		/// DateTime.Now is taken in local time when the instance is created, because field
		/// initializers run when the object is built. A manager created at 09:15 reports 09:15 as
		/// both of its first-period values until they are set.
		/// </summary>
		private DateTime _firstPeriodStartDatePickerValue = DateTime.Now;
		/// <summary>
		/// The min and max defaults span the whole DateTime range, so no restriction applies until
		/// a caller narrows it.
		/// </summary>
		private DateTime _firstPeriodStartDatePickerMinDate = DateTime.MinValue;
		private DateTime _firstPeriodStartDatePickerMaxDate = DateTime.MaxValue;
		private DateTime _firstPeriodEndDatePickerValue = DateTime.Now;
		private DateTime _firstPerioEndDatePickerMinDate = DateTime.MinValue;
		private DateTime _firstPeriodEndDatePickerMaxDate = DateTime.MaxValue;
		
		private string _secondPeriodLabel = string.Empty;
		/// <summary>
		/// The second period's values are also taken when the instance is created, so both periods
		/// start out with the same moment.
		/// </summary>
		private DateTime _secondPeriodStartDatePickerValue = DateTime.Now;
		private DateTime _secondPeriodStartDatePickerMinDate = DateTime.MinValue;
		private DateTime _secondPeriodStartDatePickerMaxDate = DateTime.MaxValue;
		private DateTime _secondPeriodEndDatePickerValue = DateTime.Now;
		/// <summary>
		/// Same full-range defaults as the first period, using the field's own spelling, which the
		/// property maps to SecondPeriodEndDatePickerMinDate.
		/// </summary>
		private DateTime _secondPerioEndDatePickerMinDate = DateTime.MinValue;
		private DateTime _secondPeriodEndDatePickerMaxDate = DateTime.MaxValue;	
		
	}
}
