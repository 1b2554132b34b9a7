namespace Torvozo.CRMApplication
{
	using System;
	using System.Collections.Generic;
	using System.Windows.Forms;

	using Torvozo.Application;
	using Torvozo.CRMServices;
	using Torvozo.Services;

	using Torvozo.Internationalization;


	using TorvoZo.Windows.Forms;


	///<summary>
	/// Represents an <see cref="ObjectPadWindowManager"/> that displays produce labels for orders.
	///</summary> 
	public class LabelsOrderObjectPadWindowManager : BasicOrderObjectPadWindowManager
	{
		#region Data Members
		/// <summary>
		/// The login information. Used for the communication with host components.
		/// </summary>
		/// <seealso cref="Login"/>
		private readonly LoginView _login;

		/// <summary>
		/// An array of <see cref="TypeDisplay"/> objects that represents the <b>Types</b> handled.
		/// </summary>
		/// <seealso cref="WindowManager.HandledTypes"/>
		private TypeDisplay[] _handledTypes;

		/// <summary>
		/// The <see cref="TypeDisplay"/> that represents the <b>Type</b> that is handled by this instance.
		/// </summary>
		/// <seealso cref="WindowManager.MyTypeDisplay"/>
		private TypeDisplay _myTypeDisplay;

		/// <summary>
		/// Indicates whether the <see cref="MyTypeDisplay"/> has to be initialized.
		/// </summary>
		private bool _isMyTypeDisplayInitNeeded = true;


		/// <summary>
		/// The text that is rendered on the button that is used to start the print job. Use 
		/// this property to overwrite the default text.
		/// </summary>
		private string _acceptButtonText;
		#endregion

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="LabelsOrderObjectPadWindowManager"/> class.
		/// </summary>
		/// <param name="login">
		/// The login information.  
		/// </param>
		public LabelsOrderObjectPadWindowManager(LoginView login) : base(login, new OrderLimitationView(OrderLimitationEnum.start)) 
		{
			// Order pad that lets staff pick orders and then produce the letters, mails and labels
			// chosen in LabelsOrderCheckListWindowManager. The login is kept for the service calls
			// made in FinishProcess.
			this._login = login;
		}

		#endregion


		#region Methods - Properties - Public

		/// <summary>
		/// Gets an array of <see cref="TypeDisplay"/> objects that represents the <b>Types</b> handled.
		/// </summary>
		///
		/// <remarks>
		/// <h2 class="StdTitle">For your information</h2>
		/// <p class="StdSpecial">Tell the inheritor about it the type(s) handled by changing this property.</p>
		/// </remarks>
		/// <seealso cref="TorvoZo.Windows.Forms.WindowManager.HandledTypes"/>
		public override TypeDisplay[] HandledTypes
		{
			get 
			{
				//
				// Handle dependencies
				//
				if (this._handledTypes == null)
				{
					// Built on first access and then reused, with the shared helper displays for
					// orders and order payments.
					this._handledTypes = new TypeDisplay[]
											 {
												 HelperClass.OrderTypeDisplay,
												 HelperClass.OrderPaymentTypeDisplay
											 };
				}
				//
				// Ready
				//
				return this._handledTypes;
			}
		}

		/// <summary>
		/// Gets the <see cref="TypeDisplay"/> that represents the <b>Type</b> that is handled by this instance.
		/// </summary>
		///
		/// <remarks>
		/// <h2 class="StdTitle">For your information</h2>
		/// <p class="StdSpecial">Tell the inheritor about it the type handled by changing this property.</p>
		/// </remarks>
		/// <seealso cref="TorvoZo.Windows.Forms.WindowManager.MyTypeDisplay"/>
		public override TypeDisplay MyTypeDisplay
		{
			get 
			{
				//
				// Handle dependencies
				//
				if (this._isMyTypeDisplayInitNeeded)
				{
					// The shared display for the all-orders pad.
					this._myTypeDisplay = HelperClass.OrderPadTypeDisplayForAllOrders;
				}
				//
				// Ready
				//
				return this._myTypeDisplay;
			}
		}

		/// <summary>
		/// Gets the text that is rendered on the button that is used to start the print job.
		/// Use this property to overwrite the default text.
		/// </summary>
		///
		/// <remarks>
		/// <h2 class="StdTitle">For your information</h2>
		/// <p class="StdSpecial">If you want to overwrite this property, you <b>must</b> use the <see cref="AcceptButtonImage"/> property as well, i.e. randomly changing the default text without adjusting the <see cref="AcceptButtonImage"/> will lead to unsatisfying results!</p>
		/// </remarks>
		public override string AcceptButtonText
		{
			get
			{
				//
				// Handle dependencies
				//
				if (this._acceptButtonText == null)
				{
					// Read from domain 21 on first access. A null result is looked up again on
					// each later access.
					this._acceptButtonText = FindMessage(LocalizationEnum.ProduceLettersLabels);
				}
				//
				// Ready
				//
				return this._acceptButtonText;
			}
		}


		#endregion

		#region Methods - Public

		/// <summary>
		/// Finishes the process and produces the chosen letters, mails and labels for the selected orders.
		/// </summary>
		public override bool FinishProcess()
		{
			// The base class runs first and its result is returned, except when the choice dialog
			// is left without OK.
			bool BaseResult = base.FinishProcess();

			if (this.DialogResult == DialogResult.OK)
			{
				// With no orders selected, no dialog is shown and nothing is produced.
				if ((this.SelectedIds != null) && (this.SelectedIds.Length > 0))
				{
					Cursor OldCursor = this.Cursor;
					// The wait cursor covers the choice dialog and all service calls, and the
					// finally block restores the cursor even if they throw.
					this.Cursor = Cursors.WaitCursor;
					try
					{
						using (LabelsOrderCheckListWindowManager Window = new LabelsOrderCheckListWindowManager())
						{
							// The choice dialog is shown through the secondary-window event, and
							// its DialogResult is read afterwards.
							this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(Window, null));

							if (Window.DialogResult == DialogResult.OK)
							{
								if ((Window.SelectedItems != null) && (Window.SelectedItems.Length > 0))
								{
									List<string> MyDeliveryLetterOrderPrintIds = new List<string>();
									List<string> MyNoConformityLetterOrderPrintIds = new List<string>();
									List<string> MyLabelOrderPrintIds = new List<string>();

									// Each order is fetched in full to sort it into the lists. Ids
									// whose full view is null are left out of every list.
									foreach (string Id in this.SelectedIds)
									{
										OrderView MyOrderView = (OrderView)OrderServiceManager.MyInstance.GetFullView(this._login, Id);
										if (MyOrderView != null)
										{
											// Delivery letters and delivery mails go only to
											// confirmed orders with send-out delivery.
											if ((MyOrderView.Status == OrderStatusEnum.ConfirmedOrder) && (MyOrderView.DeliveryMode == OrderDeliveryModeEnum.DELIVERY))
											{
												MyDeliveryLetterOrderPrintIds.Add(MyOrderView.Id);
											}
											// Non-conformity output goes to orders whose status is
											// Invalid or Unchecked.
											if ((MyOrderView.ConformityStatus == OrderConformityStatusEnum.INVALID) || (MyOrderView.ConformityStatus == OrderConformityStatusEnum.UNCHECKED))
											{
												MyNoConformityLetterOrderPrintIds.Add(MyOrderView.Id);
											}
											// Every order found receives a label.
											MyLabelOrderPrintIds.Add(MyOrderView.Id);
										}
									}


									bool isCancelled = false;
									// The e-mail configuration is validated once, at the first
									// mail item selected. mailSettingsDone then turns false, so
									// later items skip the check.
									bool mailSettingsDone = true;
									ValidationView  myValidation = null;
									foreach (OneToNRelationStruct OneToNRelation in Window.SelectedItems)
									{
										if (OneToNRelation.RelatedObject is LetterLabelProducible)
										{

											LetterLabelProducible Item = (LetterLabelProducible)OneToNRelation.RelatedObject;

											if (!isCancelled)
											{
												if (mailSettingsDone)
												{
													if (Item == LetterLabelProducible.DeliveryMail || Item == LetterLabelProducible.NoConformityMail)
													{
														EMailConfigurationView myEmailConfiguration = Torvozo.Services.EMailServiceManager.MyInstance.GetEMailConfiguration();
														myValidation = Torvozo.Application.HelperClass.ValidateEMailConfiguration(myEmailConfiguration);
														// A failed validation sets isCancelled and shows the
														// message, which suppresses both mail kinds. Letters
														// and labels are still produced.
														if (myValidation != null && !myValidation.Value)
														{
															isCancelled = true;
															Torvozo.Application.HelperClass.ShowValidationViewMessage(this, myValidation);
														}
														mailSettingsDone = false;
													}

												}
											}


											if (Item == LetterLabelProducible.DeliveryLetter)
											{
												// All delivery-letter orders are sent in a single
												// call, and its result is shown.
												myValidation = OrderServiceManager.MyInstance.ProduceLettersAndLabels(_login, OrderLetterAndLabelEnum.DeliveryLetter, MyDeliveryLetterOrderPrintIds.ToArray(), true);
												Torvozo.Application.HelperClass.ShowValidationViewMessage(this, myValidation);
											}

											if (!isCancelled)
											{
												if (Item == LetterLabelProducible.DeliveryMail)
												{
													// Delivery mails are produced one order per call, so
													// each order gets its own call and its own
													// validation message.
													List<string> myId = new List<string>();
													foreach (string id in MyDeliveryLetterOrderPrintIds)
													{
														myId.Add(id);
														myValidation = OrderServiceManager.MyInstance.ProduceLettersAndLabels(_login, OrderLetterAndLabelEnum.DeliveryMail, myId.ToArray(), true);
														Torvozo.Application.HelperClass.ShowValidationViewMessage(this, myValidation);
														myId.Clear();
													}
												}
											}


											if (Item == LetterLabelProducible.NoConformityLetter)
											{
												// All non-conformity-letter orders are sent in a
												// single call.
												myValidation = OrderServiceManager.MyInstance.ProduceLettersAndLabels(_login, OrderLetterAndLabelEnum.NonConformityLetter, MyNoConformityLetterOrderPrintIds.ToArray(), true);
												Torvozo.Application.HelperClass.ShowValidationViewMessage(this, myValidation);
											}

											if (!isCancelled)
											{
												if (Item == LetterLabelProducible.NoConformityMail)
												{
													// Non-conformity mails are produced one order at a
													// time, like delivery mails.
													List<string> myId = new List<string>();
													foreach (string id in MyNoConformityLetterOrderPrintIds)
													{
														myId.Add(id);
														myValidation = OrderServiceManager.MyInstance.ProduceLettersAndLabels(_login, OrderLetterAndLabelEnum.NonConformityMail, myId.ToArray(), true);
														Torvozo.Application.HelperClass.ShowValidationViewMessage(this, myValidation);
														myId.Clear();
													}

												}

											}

											if (Item == LetterLabelProducible.Labels)
											{
												// Labels are produced for every order that was
												// found, regardless of status.
												myValidation = OrderServiceManager.MyInstance.ProduceLettersAndLabels(_login, OrderLetterAndLabelEnum.Label, MyLabelOrderPrintIds.ToArray(), true);
												Torvozo.Application.HelperClass.ShowValidationViewMessage(this, myValidation);
											}
										}
									}
								}
							}
							else
							{
								// Leaving the choice dialog without OK returns false, which
								// overrides the base result.
								return false;
							}
						}
					}
					finally
					{
						this.Cursor = OldCursor;
					}
				}
			}

			return BaseResult;
		}

		#endregion

		#region Enumerations
		/// <summary>
		/// The enumeration of the messages to be taken from the localization domain.
		/// <see cref="LabelsOrderObjectPadWindowManager"/>
		/// </summary>
		private enum LocalizationEnum
		{
			/// <summary>
			/// Befehlstext für Schaltfläche zum starten des Etikettendrucks.
			/// </summary>
			ProduceLettersLabels = 0
		}

		#endregion
		
		#region Constants

		/// <summary>
		/// The number of the localization domain the messages are to be taken from.
		/// </summary>
		private const int _cLocalizationDomain = 21;

		#endregion

		///<summary>
		/// Localizes the message text by the passed id.
		///</summary>
		///
		///<param name="localizationNumber">The id of the message to localize.</param>
		///
		///<returns>
		/// The localized message text by the id.
		///</returns>
		private static string FindMessage(LocalizationEnum localizationNumber)
		{
			return Torvozo.Internationalization.LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
		}
	}
}
