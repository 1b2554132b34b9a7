/*
 * Describes a shift whose identifier, name and opening date are fixed at construction. Its
 * accounting date, two adjustment flags and Tag can change, and each raises PropertyChanged only
 * when the new value differs.
 */
using System;
using System.ComponentModel;

namespace Torvozo.CashDeskPresentationLayer {
	public class Shift : INotifyPropertyChanged {
		private string _identifier;
		private string _name;
		/// <summary>
		/// Every constructor overwrites both date initializers, since all of them end in the
		/// seven-argument constructor.
		/// </summary>
		private DateTime _openDate = DateTime.Now;
		private DateTime _accountingDate = DateTime.Now;
		private bool _isAdjustable;
		private bool _isAdjusted;
		private object _tag;

		/// <summary>
		/// Without arguments, a new GUID string becomes the identifier. The one-argument form reads
		/// DateTime.Now separately for the open and accounting dates, so the two can differ by a
		/// few ticks.
		/// </summary>
		public Shift() : this(Guid.NewGuid().ToString()) { }
		public Shift(string identifier) :
			this(identifier, string.Empty, DateTime.Now, DateTime.Now, false, false, null) { }
		public Shift(string identifier, string name, DateTime openDate, DateTime accountingDate,
			bool isAdjustable, bool isAdjusted, object tag) {
			_identifier = identifier;
			_name = name;
			_openDate = openDate;
			_accountingDate = accountingDate;
			_isAdjustable = isAdjustable;
			_isAdjusted = isAdjusted;
			Tag = tag;
		}
		public string Identifier { get { return _identifier; } }
		public string Name { get { return _name; } }
		public DateTime OpenDate { get { return _openDate; } }
		public DateTime AccountingDate {
			get { return _accountingDate; }
			set {
				if(AccountingDate != value) {
					_accountingDate = value;
					OnPropertyChanged(new PropertyChangedEventArgs("AccountingDate"));
				}
			}
		}
		public bool IsAdjustable {
			get { return _isAdjustable; }
			set {
				if(IsAdjustable != value) {
					_isAdjustable = value;
					OnPropertyChanged(new PropertyChangedEventArgs("IsAdjustable"));
				}
			}
		}
		public bool IsAdjusted {
			get { return _isAdjusted; }
			set {
				if(IsAdjusted != value) {
					_isAdjusted = value;
					OnPropertyChanged(new PropertyChangedEventArgs("IsAdjusted"));
				}
			}
		}
		public object Tag {
			get { return _tag; }
			set {
				// Tag is compared as object, which means by reference, so an equal value in
				// another boxed object still raises the event.
				if(Tag != value) {
					_tag = value;
					OnPropertyChanged(new PropertyChangedEventArgs("Tag"));
				}
			}
		}
		#region Events
		public event PropertyChangedEventHandler PropertyChanged;
		protected virtual void OnPropertyChanged(PropertyChangedEventArgs e) {
			if(PropertyChanged != null) { PropertyChanged(this, e); }
		}
		#endregion


	}
}
