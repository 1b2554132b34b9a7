namespace Torvozo.ConfiguratorApplication
{
	using System;
	using Torvozo.Application;
	using Torvozo.Services;
	using Torvozo.ConfiguratorPresentationLayer;
	using Torvozo.ConfiguratorServices;
	using System.Windows.Forms;
	using TorvoZo.Windows.Forms;
	using System.ComponentModel;
	using System.Reflection;

	/// <summary>
	/// This is the base wrapper shared by the cash desk, sales profile and user preferences. All
	/// state lives in the wrapped PreferenceView. The wrapper adds change notices, the rights
	/// checks before update or removal, and cloning through the preference service.
	/// </summary>
	abstract class Preference : StorableObject, INotifyPropertyChanged
	{
		/// <summary>
		/// Shared by all preferences of every level. Save sets it only after a successful save, and
		/// it keeps the last such id until another save succeeds.
		/// </summary>
		internal static string LastSavedObjectIdToSelect { get; set; }

		#region Attributes

		/// <summary>
		/// Content : L'objet netoyé de la preference qui sera sauvegardé.
		/// </summary>
		private PreferenceView preferenceView;

		/// <summary>
		/// Content : vue du login.
		/// </summary>
		private readonly LoginView login;

		/// <summary>
		/// Content : Gestionaire de windows du manager.
		/// </summary>
		private readonly IWindowManager windowManagerOwner;

		#endregion Attributes

		#region Constructors

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="windowManagerOwner">Owner's window manager.</param>
		/// <param name="login">Login view.</param>
		/// <param name="preferenceView">Preference view.</param>
		public Preference( IWindowManager windowManagerOwner, LoginView login, PreferenceView preferenceView )
		{
			this.login = login;
			this.windowManagerOwner = windowManagerOwner;
			// A null view is replaced by an empty cash-desk level view, whatever the subclass. Id,
			// Level and every other property can then read the view without a null check, and
			// Retrieve keeps that same level if its fetch fails.
			this.preferenceView = preferenceView != null ? preferenceView : new PreferenceView( SettingsLevelEnum.CashDesk );
		}

		#endregion Constructors

		#region properties

		/// <summary>
		/// Content : identifiant du champ Id.
		/// </summary>
		public string Id { get { return this.preferenceView.Id; } }

		/// <summary>
		/// Content : identifiant unique
		/// </summary>
		public override object UniqueId { get { return Id; } }

		/// <summary>
		/// Contenu : niveau de l'objet
		/// </summary>
		public SettingsLevelEnum Level { get { return this.preferenceView.Level; } }

		/// <summary>
		///identifiant du champ OwnerId.
		/// </summary>
		public string OwnerId
		{
			get { return this.preferenceView.OwnerId; }
			set
			{
				// Setters compare with the current value first. Assigning an equal value raises no
				// notice and does not call OnSaveRequired. String comparison here is by value, and
				// null equals null.
				if ( value != OwnerId )
				{
					this.preferenceView.OwnerId = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "OwnerId" ) );
				}
			}
		}

		/// <summary>
		///identifiant du champ PriceCategoryId.
		/// </summary>
		public string PriceCategoryId
		{
			get { return this.preferenceView.PriceCategoryId; }
			set
			{
				if ( value != PriceCategoryId )
				{
					this.preferenceView.PriceCategoryId = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "PriceCategoryId" ) );
				}
			}
		}

		/// <summary>
		/// Content: préférence sur le produit par defaut
		/// </summary>
		public string ProductId
		{
			get { return this.preferenceView.ProductId; }
			set
			{
				if ( value != ProductId )
				{
					this.preferenceView.ProductId = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "ProductId" ) );
				}
			}
		}

		/// <summary>
		///identifiant du champ PaymentId.
		/// </summary>
		public string PaymentId
		{
			get { return this.preferenceView.PaymentId; }
			set
			{
				if ( value != PaymentId )
				{
					this.preferenceView.PaymentId = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "PaymentId" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur le déport d'imprimante
		/// </summary>
		public bool Depot
		{
			get { return this.preferenceView.Depot; }
			set
			{
				if ( value != Depot )
				{
					this.preferenceView.Depot = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "Depot" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur la validation d'une quantité
		/// </summary>
		public int QuantityValidation
		{
			get { return this.preferenceView.QuantityValidation; }
			set
			{
				if ( value != QuantityValidation )
				{
					this.preferenceView.QuantityValidation = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "QuantityValidation" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur l'action en début de transaction
		/// </summary>
		public BeginningOfTransactionActionEnum BeginningOfTransactionAction
		{
			// This property is stored in the view's StartDate field. PreferenceToPreferenceView
			// uses the same mapping, so the two must change together.
			get { return this.preferenceView.StartDate; }
			set
			{
				if ( value != BeginningOfTransactionAction )
				{
					this.preferenceView.StartDate = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "BeginningOfTransactionAction" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur la date/heure du changement de la journée
		/// </summary>
		public DateTime DayChangeTime
		{
			get { return this.preferenceView.DayChangeTime; }
			set
			{
				// DateTime inequality compares ticks only. Two values with the same ticks but a
				// different Kind are treated as equal, and no notice is raised.
				if ( value != DayChangeTime )
				{
					this.preferenceView.DayChangeTime = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "DayChangeTime" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur la date du changement de la journée
		/// </summary>
		public DayChangePreferenceEnum DayChangePreference
		{
			get { return this.preferenceView.DayChangePreference; }
			set
			{
				if ( value != DayChangePreference )
				{
					this.preferenceView.DayChangePreference = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "DayChangePreference" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur la période d'annulation
		/// </summary>
		public TimeSpan CancellationPeriod
		{
			get { return this.preferenceView.CancellationPeriod; }
			set
			{
				// TimeSpan inequality compares ticks. A period of zero is an ordinary value and
				// raises a notice when it differs from the current one.
				if ( value != CancellationPeriod )
				{
					this.preferenceView.CancellationPeriod = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "CancellationPeriod" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur le remboursement par cash
		/// </summary>
		public bool AutoRefundByCash
		{
			get { return this.preferenceView.AutoRefundByCash; }
			set
			{
				if ( value != AutoRefundByCash )
				{
					this.preferenceView.AutoRefundByCash = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "AutoRefundByCash" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur la prise immédiate de tickets
		/// </summary>
		public bool ImmediatIssuing
		{
			get { return this.preferenceView.ImmediatIssuing; }
			set
			{
				if ( value != ImmediatIssuing )
				{
					this.preferenceView.ImmediatIssuing = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "ImmediatIssuing" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur la duplication de ticket
		/// </summary>
		public bool DuplicateTicket
		{
			get { return this.preferenceView.DuplicateTicket; }
			set
			{
				if ( value != DuplicateTicket )
				{
					this.preferenceView.DuplicateTicket = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "DuplicateTicket" ) );
				}
			}
		}

		/// <summary>
		/// Content : preference de l'interface de Favorites
		/// </summary>
		public string FavoritePadId
		{
			get { return this.preferenceView.FavoritePadId; }
			set
			{
				if ( value != FavoritePadId )
				{
					this.preferenceView.FavoritePadId = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "FavoritePadId" ) );
				}
			}
		}

		/// <summary>
		/// Content : preference de l'interface de Encaissement
		/// </summary>
		public string PaymentPadId
		{
			get { return this.preferenceView.PaymentPadId; }
			set
			{
				if ( value != PaymentPadId )
				{
					this.preferenceView.PaymentPadId = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "PaymentPadId" ) );
				}
			}
		}

		/// <summary>
		/// Content : preference de l'interface de la caisse
		/// </summary>
		public string CashDeskPadId
		{
			get { return this.preferenceView.CashDeskPadId; }
			set
			{
				if ( value != CashDeskPadId )
				{
					this.preferenceView.CashDeskPadId = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "CashDeskPadId" ) );
				}
			}
		}

		/// <summary>
		/// Content : preference de l'interface de l'historique de la session
		/// </summary>
		public string ShiftHistoryPadId
		{
			get { return this.preferenceView.ShiftHistoryPadId; }
			set
			{
				if ( value != ShiftHistoryPadId )
				{
					this.preferenceView.ShiftHistoryPadId = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "ShiftHistoryPadId" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur le aspect du CompanyName
		/// </summary>
		public bool SInvoiceCorporateName
		{
			get { return this.preferenceView.SInvoiceCorporateName; }
			set
			{
				if ( value != SInvoiceCorporateName )
				{
					this.preferenceView.SInvoiceCorporateName = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "SInvoiceCorporateName" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur le aspect du CompanyLogo
		/// </summary>
		public bool SInvoiceCompanyLogo
		{
			get { return this.preferenceView.SInvoiceCompanyLogo; }
			set
			{
				if ( value != SInvoiceCompanyLogo )
				{
					this.preferenceView.SInvoiceCompanyLogo = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "SInvoiceCompanyLogo" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur le aspect du CompanyAddress
		/// </summary>
		public bool SInvoiceCompanyAddress
		{
			get { return this.preferenceView.SInvoiceCompanyAddress; }
			set
			{
				if ( value != SInvoiceCompanyAddress )
				{
					this.preferenceView.SInvoiceCompanyAddress = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "SInvoiceCompanyAddress" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur le aspect du CompanySIRET
		/// </summary>
		public bool SInvoiceCompanySIRET
		{
			get { return this.preferenceView.SInvoiceCompanySIRET; }
			set
			{
				if ( value != SInvoiceCompanySIRET )
				{
					this.preferenceView.SInvoiceCompanySIRET = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "SInvoiceCompanySIRET" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur le aspect du TaxId
		/// </summary>
		public bool SInvoiceTaxId
		{
			get { return this.preferenceView.SInvoiceTaxId; }
			set
			{
				if ( value != SInvoiceTaxId )
				{
					this.preferenceView.SInvoiceTaxId = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "SInvoiceTaxId" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur le aspect du Addressee
		/// </summary>
		public bool SInvoiceAddressee
		{
			get { return this.preferenceView.SInvoiceAddressee; }
			set
			{
				if ( value != SInvoiceAddressee )
				{
					this.preferenceView.SInvoiceAddressee = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "SInvoiceAddressee" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur le aspect OverwriteAddressee
		/// </summary>
		public bool SInvoiceOverwriteAddress
		{
			get { return this.preferenceView.SInvoiceOverwriteAddress; }
			set
			{
				// Compares with the view field directly. The getter returns that same field, so
				// the result matches the other setters.
				if ( value != this.preferenceView.SInvoiceOverwriteAddress )
				{
					this.preferenceView.SInvoiceOverwriteAddress = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "SInvoiceOverwriteAddress" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur AutomaticInvoice
		/// </summary>
		public bool SAutomaticInvoice
		{
			get { return this.preferenceView.SAutomaticInvoice; }
			set
			{
				if ( value != SAutomaticInvoice )
				{
					this.preferenceView.SAutomaticInvoice = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "SAutomaticInvoice" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur la quantité de factures
		/// </summary>
		public int SInvoiceQuantity
		{
			get { return this.preferenceView.SInvoiceQuantity; }
			set
			{
				if ( value != SInvoiceQuantity )
				{
					this.preferenceView.SInvoiceQuantity = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "SInvoiceQuantity" ) );
				}
			}
		}


		/// <summary>
		/// Content : préférence sur le aspect KeycardSerial
		/// </summary>
		public bool SInvoiceKeycardSerial
		{
			// Stored in the view's SInvoiceKeycardSerialOnEachLine field. The notice carries the
			// wrapper's property name, not the view's field name.
			get { return this.preferenceView.SInvoiceKeycardSerialOnEachLine; }
			set
			{
				if ( value != SInvoiceKeycardSerial )
				{
					this.preferenceView.SInvoiceKeycardSerialOnEachLine = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "SInvoiceKeycardSerial" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur l'aspect ShowOnCreditInformation
		/// </summary>
		public bool SInvoiceShowOnCreditInformation
		{
			get { return this.preferenceView.SInvoiceShowOnCreditInformation; }
			set
			{
				if ( value != SInvoiceShowOnCreditInformation )
				{
					this.preferenceView.SInvoiceShowOnCreditInformation = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "SInvoiceShowOnCreditInformation" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur l'aspect SInvoiceConfirmation
		/// </summary>
		public bool SInvoiceConfirmation
		{
			get { return this.preferenceView.SInvoiceConfirmation; }
			set
			{
				if ( value != SInvoiceConfirmation )
				{
					this.preferenceView.SInvoiceConfirmation = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "SInvoiceConfirmation" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur l'aspect DeliveryMode
		/// </summary>
		public InvoiceDeliveryModeEnum SInvoiceDeliveryMode
		{
			get { return this.preferenceView.SInvoiceDeliveryMode; }
			set
			{
				if ( value != SInvoiceDeliveryMode )
				{
					this.preferenceView.SInvoiceDeliveryMode = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "SInvoiceDeliveryMode" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur le aspect du CompanyName
		/// </summary>
		public bool InvoiceCorporateName
		{
			get { return this.preferenceView.InvoiceCorporateName; }
			set
			{
				if ( value != InvoiceCorporateName )
				{
					this.preferenceView.InvoiceCorporateName = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "InvoiceCorporateName" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur le aspect du CompanyLogo
		/// </summary>
		public bool InvoiceCompanyLogo
		{
			get { return this.preferenceView.InvoiceCompanyLogo; }
			set
			{
				if ( value != InvoiceCompanyLogo )
				{
					this.preferenceView.InvoiceCompanyLogo = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "InvoiceCompanyLogo" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur le aspect du CompanyAddress
		/// </summary>
		public bool InvoiceCompanyAddress
		{
			get { return this.preferenceView.InvoiceCompanyAddress; }
			set
			{
				if ( value != InvoiceCompanyAddress )
				{
					this.preferenceView.InvoiceCompanyAddress = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "InvoiceCompanyAddress" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur le aspect du CompanySIRET
		/// </summary>
		public bool InvoiceCompanySIRET
		{
			get { return this.preferenceView.InvoiceCompanySIRET; }
			set
			{
				if ( value != InvoiceCompanySIRET )
				{
					this.preferenceView.InvoiceCompanySIRET = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "InvoiceCompanySIRET" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur le aspect du TaxId
		/// </summary>
		public bool InvoiceTaxId
		{
			get { return this.preferenceView.InvoiceTaxId; }
			set
			{
				if ( value != InvoiceTaxId )
				{
					this.preferenceView.InvoiceTaxId = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "InvoiceTaxId" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur le aspect du Addressee
		/// </summary>
		public bool InvoiceAddressee
		{
			get { return this.preferenceView.InvoiceAddressee; }
			set
			{
				if ( value != InvoiceAddressee )
				{
					this.preferenceView.InvoiceAddressee = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "InvoiceAddressee" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur le aspect OverwriteAddressee
		/// </summary>
		public bool InvoiceOverwriteAddress
		{
			get { return this.preferenceView.InvoiceOverwriteAddress; }
			set
			{
				// Compares with the view field directly, as in SInvoiceOverwriteAddress. The
				// getter returns the same field.
				if ( value != this.preferenceView.InvoiceOverwriteAddress )
				{
					this.preferenceView.InvoiceOverwriteAddress = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "InvoiceOverwriteAddress" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur AutomaticInvoice
		/// </summary>
		public bool AutomaticInvoice
		{
			get { return this.preferenceView.AutomaticInvoice; }
			set
			{
				if ( value != AutomaticInvoice )
				{
					this.preferenceView.AutomaticInvoice = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "AutomaticInvoice" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur la quantité de factures
		/// </summary>
		public int InvoiceQuantity
		{
			get { return this.preferenceView.InvoiceQuantity; }
			set
			{
				if ( value != InvoiceQuantity )
				{
					this.preferenceView.InvoiceQuantity = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "InvoiceQuantity" ) );
				}
			}
		}


		/// <summary>
		/// Content : préférence sur le aspect KeycardSerial
		/// </summary>
		public bool InvoiceKeycardSerial
		{
			// Stored in the view's InvoiceKeycardSerialOnEachLine field. The notice carries the
			// wrapper's property name.
			get { return this.preferenceView.InvoiceKeycardSerialOnEachLine; }
			set
			{
				if ( value != InvoiceKeycardSerial )
				{
					this.preferenceView.InvoiceKeycardSerialOnEachLine = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "InvoiceKeycardSerial" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur l'aspect ShowOnCreditInformation
		/// </summary>
		public bool InvoiceShowOnCreditInformation
		{
			get { return this.preferenceView.InvoiceShowOnCreditInformation; }
			set
			{
				if ( value != InvoiceShowOnCreditInformation )
				{
					this.preferenceView.InvoiceShowOnCreditInformation = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "InvoiceShowOnCreditInformation" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur l'aspect InvoiceConfirmation
		/// </summary>
		public bool InvoiceConfirmation
		{
			get { return this.preferenceView.InvoiceConfirmation; }
			set
			{
				if ( value != InvoiceConfirmation )
				{
					this.preferenceView.InvoiceConfirmation = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "InvoiceConfirmation" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur l'aspect DeliveryMode
		/// </summary>
		public InvoiceDeliveryModeEnum InvoiceDeliveryMode
		{
			get { return this.preferenceView.InvoiceDeliveryMode; }
			set
			{
				if ( value != InvoiceDeliveryMode )
				{
					this.preferenceView.InvoiceDeliveryMode = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "InvoiceDeliveryMode" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur le solde
		/// </summary>
		public bool TurnoverDisplay
		{
			get { return this.preferenceView.TurnoverDisplay; }
			set
			{
				if ( value != TurnoverDisplay )
				{
					this.preferenceView.TurnoverDisplay = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "TurnoverDisplay" ) );
				}
			}
		}

		/// <summary>
		/// Content : pref sur le client B2B.
		/// </summary>
		public string B2bCustomerId
		{
			get { return this.preferenceView.B2bCustomerId; }
			set
			{
				if ( value != B2bCustomerId )
				{
					this.preferenceView.B2bCustomerId = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "B2bCustomerId" ) );
				}
			}
		}

		/// <summary>
		/// Content : préférence sur la date depart pour la validation des forfait-temps.
		/// </summary>
		public DateTime RideStartDate
		{
			get { return this.preferenceView.RideStartDate; }
			set
			{
				if ( value != RideStartDate )
				{
					this.preferenceView.RideStartDate = value;
					OnPropertyChanged( new PropertyChangedEventArgs( "RideStartDate" ) );
				}
			}
		}

		#endregion

		#region INotifyPropertyChanged Membres

		/// <summary>
		/// Occurs when a property value changes.
		/// </summary>
		public event PropertyChangedEventHandler PropertyChanged;

		/// <summary>
		/// Calls the property changed listeners and notifies a save is required.
		/// </summary>
		/// <param name="e">Arguments of the property changed.</param>
		protected void OnPropertyChanged( PropertyChangedEventArgs e )
		{
			// Listeners are called synchronously on the calling thread, before the save-required
			// signal.
			if( PropertyChanged != null )
			{
				PropertyChanged( this, e );
			}
			// This is raised after the listeners, and it is raised even when no listener is
			// attached. Every accepted property change therefore also signals that a save is
			// required.
			OnSaveRequired( EventArgs.Empty );
		}
		#endregion

		#region Public Methods

		/// <summary>
		/// Content : Cloner l'info
		/// </summary>
		/// <returns>Content : Cloned info</returns>
		public override object Clone()
		{
			// The duplicate comes from the preference service, not from a memberwise copy. When
			// the service returns null, an empty view at the same level is used, so Clone never
			// returns null.
			PreferenceView preferenceViewClone = (PreferenceView)ConfiguratorServices.PreferenceServiceManager.MyInstance.DuplicateObject( this.login, this.preferenceView );
			if ( preferenceViewClone == null )
			{
				preferenceViewClone = new PreferenceView( this.Level );
			}
			// The level test uses the level stored in the view. A subclass that hides Level with
			// new is not consulted through this call. Cash desk and sales profile levels map to
			// their own classes; any other level, including an unknown one, yields a
			// PreferenceUser.
			if ( Level == SettingsLevelEnum.CashDesk )
			{
				return new PreferenceCashDesk( this.windowManagerOwner, this.login, preferenceViewClone );
			}
			else if ( Level == SettingsLevelEnum.SaleProfile )
			{
				return new PreferenceSaleProfile( this.windowManagerOwner, this.login, preferenceViewClone );
			}
			else
			{
				return new PreferenceUser( this.windowManagerOwner, this.login, preferenceViewClone );
			}
		}

		/// <summary>
		/// Content: Sauvegarde de la préférence.
		/// </summary>
		public override void Save()
		{
			// The rights check uses a short view holding only the id and the text form. A null
			// right is treated as permission, and the update is then attempted. When the right is
			// refused, the result stays null.
			ValidationView validationViewRight = PreferenceServiceManager.MyInstance.GetObjectRight( this.login, Preference.PreferenceViewToShortView( this.preferenceView ), ObjectFunctionEnum.Update );
			ValidationView validationViewResult = null;
			if ( ( validationViewRight == null ) || ( validationViewRight.Value == true ) )
			{
				validationViewResult = PreferenceServiceManager.MyInstance.UpdateObject( this.login, this.preferenceView );
			}
			// A notice is raised for every public property of Preference, whether or not the
			// rights check allowed the update and whether or not the update succeeded. These
			// notices go to the listeners only and do not pass through OnSaveRequired.
			foreach( PropertyInfo propertyInfo in typeof( Preference ).GetProperties() )
			{
				if( PropertyChanged != null )
				{
					PropertyChanged( this, new PropertyChangedEventArgs( propertyInfo.Name ) );
				}
			}
			// Messages are shown after the notices, with the right first and the update result
			// second.
			Torvozo.Application.HelperClass.ShowValidationViewMessage( this.windowManagerOwner, validationViewRight );
			Torvozo.Application.HelperClass.ShowValidationViewMessage( this.windowManagerOwner, validationViewResult );
			// A null validation counts as success for both the right and the result. The id is
			// recorded only when neither was refused. A refused right leaves the result null, but
			// the right itself blocks the record.
			if ( ( validationViewRight == null || validationViewRight.Value ) && ( validationViewResult == null || validationViewResult.Value ) )
			{
				Preference.LastSavedObjectIdToSelect = this.Id;
			}
		}

		/// <summary>
		/// Content : Suppression de la préférence.
		/// </summary>
		public override void Delete()
		{
			// Unlike Save, the right message is shown before the removal is attempted. A null
			// right again counts as permission.
			ValidationView validationViewRight = PreferenceServiceManager.MyInstance.GetObjectRight( this.login, Preference.PreferenceViewToShortView( this.preferenceView ), ObjectFunctionEnum.Delete );
			Torvozo.Application.HelperClass.ShowValidationViewMessage( this.windowManagerOwner, validationViewRight );
			ValidationView validationViewResult = null;
			if ( ( validationViewRight == null ) || ( validationViewRight.Value == true ) )
			{
				validationViewResult = PreferenceServiceManager.MyInstance.RemoveObject( this.login, this.preferenceView );
			}
			// Delete raises no change notice and does not touch LastSavedObjectIdToSelect.
			Torvozo.Application.HelperClass.ShowValidationViewMessage( this.windowManagerOwner, validationViewResult );
		}

		/// <summary>
		/// Content : récupération de la vue complète de l'objet
		/// </summary>
		public override void Retrieve()
		{
			// The level is read before the view is replaced, because the service may return null.
			// The fallback view must then be rebuilt at the original level rather than the default
			// cash-desk level.
			SettingsLevelEnum level = this.Level;
			// Swapping the view changes every property at once, since each one reads the view
			// directly. This raises no change notice and no save-required notice.
			this.preferenceView = (PreferenceView)PreferenceServiceManager.MyInstance.GetFullView( this.login, this.Id );
			if ( this.preferenceView == null )
			{
				this.preferenceView = new PreferenceView( level );
			}
		}

		/// <summary>
		/// Content : Chaine représentant l'élément
		/// </summary>
		/// <returns>Content : Chaine</returns>
		public override string ToString()
		{
			// Returns the view's StringRepresentation as it stands. The conversion helpers use
			// this text as both the short name and the string form.
			return this.preferenceView.StringRepresentation;
		}
		#endregion

		#region Conversion

		/// <summary>
		/// Content : convert Preference to PreferenceView.
		/// </summary>
		/// <param name="preference">Content : Preference.</param>
		/// <returns>Content : PreferenceView.</returns>
		internal static PreferenceView PreferenceToPreferenceView( Preference preference )
		{
			// A null preference gives a null view rather than a default one.
			if ( preference == null )
			{
				return null;
			}

			// The new view is built field by field from the wrapper's properties. A property added
			// to Preference but not copied here is lost in the converted view. The name passed to
			// the constructor and StringRepresentation both come from ToString.
			PreferenceView preferenceView = new PreferenceView( preference.Id, preference.ToString(), preference.Level ) { 
				AutoRefundByCash		= preference.AutoRefundByCash,
				B2bCustomerId			= preference.B2bCustomerId,
				CancellationPeriod		= preference.CancellationPeriod,
				CashDeskPadId			= preference.CashDeskPadId,
				Depot						= preference.Depot,
				DuplicateTicket		= preference.DuplicateTicket,
				FavoritePadId			= preference.FavoritePadId,
				ImmediatIssuing		= preference.ImmediatIssuing };
			// StringRepresentation is assigned the same ToString text again after construction.
			preferenceView.StringRepresentation	= preference.ToString();
			preferenceView.RideStartDate			= preference.RideStartDate;
			preferenceView.SInvoiceCorporateName				= preference.SInvoiceCorporateName;
			preferenceView.SInvoiceCompanyLogo					= preference.SInvoiceCompanyLogo;
			preferenceView.SInvoiceCompanyAddress				= preference.SInvoiceCompanyAddress;
			preferenceView.SInvoiceCompanySIRET					= preference.SInvoiceCompanySIRET;
			preferenceView.SInvoiceTaxId							= preference.SInvoiceTaxId;
			preferenceView.SInvoiceAddressee						= preference.SInvoiceAddressee;
			preferenceView.SInvoiceOverwriteAddress			= preference.SInvoiceOverwriteAddress;
			// The wrapper's KeycardSerial properties map back to the view's OnEachLine fields.
			preferenceView.SInvoiceKeycardSerialOnEachLine	= preference.SInvoiceKeycardSerial;
			preferenceView.SInvoiceShowOnCreditInformation	= preference.SInvoiceShowOnCreditInformation;
			preferenceView.SAutomaticInvoice						= preference.SAutomaticInvoice;
			preferenceView.SInvoiceQuantity						= preference.SInvoiceQuantity;
			preferenceView.SInvoiceConfirmation					= preference.SInvoiceConfirmation;
			preferenceView.SInvoiceDeliveryMode					= preference.SInvoiceDeliveryMode;
			preferenceView.InvoiceCorporateName				= preference.InvoiceCorporateName;
			preferenceView.InvoiceCompanyLogo				= preference.InvoiceCompanyLogo;
			preferenceView.InvoiceCompanyAddress				= preference.InvoiceCompanyAddress;
			preferenceView.InvoiceCompanySIRET				= preference.InvoiceCompanySIRET;
			preferenceView.InvoiceTaxId						= preference.InvoiceTaxId;
			preferenceView.InvoiceAddressee					= preference.InvoiceAddressee;
			preferenceView.InvoiceOverwriteAddress			= preference.InvoiceOverwriteAddress;
			preferenceView.InvoiceKeycardSerialOnEachLine	= preference.InvoiceKeycardSerial;
			preferenceView.InvoiceShowOnCreditInformation	= preference.InvoiceShowOnCreditInformation;
			preferenceView.AutomaticInvoice						= preference.AutomaticInvoice;
			preferenceView.InvoiceQuantity						= preference.InvoiceQuantity;
			preferenceView.OwnerId									= preference.OwnerId;
			preferenceView.PaymentPadId							= preference.PaymentPadId;
			preferenceView.PriceCategoryId						= preference.PriceCategoryId;
			preferenceView.ProductId								= preference.ProductId;
			preferenceView.PaymentId								= preference.PaymentId;
			preferenceView.QuantityValidation					= preference.QuantityValidation;
			preferenceView.ShiftHistoryPadId						= preference.ShiftHistoryPadId;
			// BeginningOfTransactionAction goes back into StartDate, mirroring the property
			// mapping.
			preferenceView.StartDate								= preference.BeginningOfTransactionAction;
			preferenceView.DayChangePreference					= preference.DayChangePreference;
			preferenceView.DayChangeTime							= preference.DayChangeTime;
			preferenceView.TurnoverDisplay						= preference.TurnoverDisplay;
			preferenceView.InvoiceConfirmation					= preference.InvoiceConfirmation;
			preferenceView.InvoiceDeliveryMode					= preference.InvoiceDeliveryMode;
			return preferenceView;
		}

		/// <summary>
		/// Content : conversion d'un PreferenceView sur ShortView.
		/// </summary>
		internal static ShortView PreferenceViewToShortView( PreferenceView preference )
		{
			// A null view gives a null short view. Only the id and the text form are filled in,
			// which is all the rights checks in Save and Delete receive.
			if ( preference == null ) return null;
			// Id may be null when the view has none, and the short view then carries that null id
			// into the rights check.
			ShortView shortView = new ShortView();
			shortView.Id = preference.Id;
			shortView.ShortName = preference.ToString();
			shortView.StringRepresentation = preference.ToString();
			return shortView;
		}

		/// <summary>
		/// Content : convert Preference to ShortView.
		/// </summary>
		internal static ShortView PreferenceToShortView( Preference preference )
		{
			// Same shape as PreferenceViewToShortView, but the text comes from the wrapper's
			// ToString, that is, from the view's StringRepresentation.
			if ( preference == null ) return null;
			ShortView shortView = new ShortView();
			shortView.Id = preference.Id;
			shortView.ShortName = preference.ToString();
			shortView.StringRepresentation = preference.ToString();
			return shortView;
		}
		#endregion
	}
}
