/*
 * Static helpers for order capture, rights checks, letter configuration checks, card warnings, and
 * letter, mail, label and export production around order production. Rights answers come from the
 * service managers as ValidationView results. A null view counts as allowed for the object pad
 * checks but as refused for the wizard, report and letter configuration checks. The letter
 * validation, production and configuration methods each start from
 * LetterServiceManager.GetLetterConfiguration and do nothing when it returns null. Production
 * methods pass each result to Application.HelperClass.ShowValidationViewMessage as soon as it is
 * produced, and localized messages are looked up by casting a private enum to its number.
 */
using System;
using System.IO;
using Torvozo.CRMServices;
using Torvozo.Services;

namespace Torvozo.CRMApplication
{
	/// <summary>
	/// Principal methods for the CRM BLL.
	/// </summary>
	public static class CRMApplicationHelper
	{
		#region Some Constants

		/// <summary>
		/// Localization numbers used for messages.
		/// </summary>
		private enum LocalizationEnum
		{
			/// <summary>
			/// Card is blocked.
			/// </summary>
			CardIsBlocked,
			/// <summary>
			/// The card is out of date.
			/// </summary>
			CardIsOutOfDate,
			/// <summary>
			/// Problem(s) in automatic letter configuration.
			/// </summary>
			AutomaticLetterConfigurationProblem,
			/// <summary>
			/// Problem(s) in manual letter configuration.
			/// </summary>
			ManualLetterConfigurationProblem,
		}
		/// <summary>
		/// Domain for CRM..
		/// </summary>
		private const Int32 _cLocalizationDomain = 1;

		#endregion
		#region Private Methods

		/// <summary>
		/// Return a localized text for a message according to a localization number.
		/// </summary>
		/// <param name="localizationNumber">Localization number.</param>
		/// <returns>Text found in the data base.</returns>
		private static String FindMessage(LocalizationEnum localizationNumber)
		{
			// The lookup key is the private enum's implicit ordinal: CardIsBlocked sends 0,
			// CardIsOutOfDate 1, AutomaticLetterConfigurationProblem 2 and
			// ManualLetterConfigurationProblem 3, always in domain _cLocalizationDomain.
			// Reordering or inserting enum members changes which stored text each message resolves
			// to.
			return Internationalization.LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (Int32)localizationNumber);
		}

		#endregion
		#region Public Methods

		/// <summary>
		/// Should be called when leaving a CRM Module (CRM and Service).
		/// </summary>
		/// <param name="login">Login.</param>
		/// <param name="currentCapturedOrderId">Captured order.</param>
		/// <returns>Possible validation view.</returns>
		public static ValidationView StopOrderCapture(LoginView login, String currentCapturedOrderId)
		{
			// A null or empty id means no order is being captured here, so there is nothing to
			// stop and the service is not queried.
			if (String.IsNullOrEmpty(currentCapturedOrderId))
			{
				return null;
			}
			// While switching to and from a specified module, the IClient may contain a captured order left by
			// the other module. In such a case, stop the order capture.
			OrderView alreadyCapturedOrder = OrderServiceManager.MyInstance.GetCapturedOrder(login);
			// The capture is cleared only when the service still holds this very order; for
			// example, current "A" with captured "B" returns null and leaves "B" captured.
			if (alreadyCapturedOrder == null || alreadyCapturedOrder.Id != currentCapturedOrderId)
			{
				return null;
			}
			// Setting the captured order to null ends the capture, and whatever validation view
			// the service returns is handed back to the caller.
			return OrderServiceManager.MyInstance.SetCapturedOrder(login, null);
		}

		/// <summary>
		/// Answer if B2CCustomer selection is allowed in ObjectPad.
		/// </summary>
		/// <param name="login">Context.</param>
		/// <returns>True if allowed.</returns>
		public static Boolean IsB2CCustomerSelectionAllowed(LoginView login)
		{
			// A missing validation view is read as permission here, so only an explicit false
			// result refuses selection.
			ValidationView validationView = B2CCustomerServiceManager.MyInstance.GetObjectPadRight(login, ObjectPadFunctionEnum.ObjectSelection);
			if (validationView == null || validationView.Value)
			{
				return true;
			}
			return false;
		}

		/// <summary>
		/// Answer if B2CCustomer object pad is allowed.
		/// </summary>
		/// <param name="login">Context.</param>
		/// <returns>True if allowed.</returns>
		public static Boolean IsB2CCustomerObjectPadAllowed(LoginView login)
		{
			// Checks selection, creation, duplication, update and deletion in that order and
			// returns true at the first right that is null or true. False comes only when all five
			// queries return a non-null false view, and an early grant skips the later service
			// calls.
			ValidationView validationView = B2CCustomerServiceManager.MyInstance.GetObjectPadRight(login, ObjectPadFunctionEnum.ObjectSelection);
			if (validationView == null || validationView.Value)
			{
				return true;
			}
			else
			{
				validationView = B2CCustomerServiceManager.MyInstance.GetObjectPadRight(login, ObjectPadFunctionEnum.ObjectCreation);
				if (validationView == null || validationView.Value)
				{
					return true;
				}
			}
			validationView = B2CCustomerServiceManager.MyInstance.GetObjectPadRight(login, ObjectPadFunctionEnum.ObjectDuplication);
			if (validationView == null || validationView.Value)
			{
				return true;
			}
			validationView = B2CCustomerServiceManager.MyInstance.GetObjectPadRight(login, ObjectPadFunctionEnum.ObjectUpdate);
			if (validationView == null || validationView.Value)
			{
				return true;
			}
			validationView = B2CCustomerServiceManager.MyInstance.GetObjectPadRight(login, ObjectPadFunctionEnum.ObjectDeletion);
			if (validationView == null || validationView.Value)
			{
				return true;
			}
			return false;
		}

		/// <summary>
		/// Answer if B2CCustomer is allowed to be created by wizard.
		/// </summary>
		/// <param name="login">Context.</param>
		/// <returns>True if allowed.</returns>
		public static Boolean IsGroupWizardAllowed(LoginView login)
		{
			// The GroupCreationWithoutDefinition limitation is set on the login before the right
			// is queried and reset to null straight after, so it applies only to this one query.
			B2CCustomerServiceManager.MyInstance.SetLimitation(login, new B2CCustomerLimitationView(B2CCustomerLimitationEnum.GroupCreationWithoutDefinition, null));
			ValidationView validationView = B2CCustomerServiceManager.MyInstance.GetB2CCustomerRight(login, null, B2CCustomerFunctionEnum.GroupCreationWithoutDefinition);
			B2CCustomerServiceManager.MyInstance.SetLimitation(login, null);
			// Unlike the object pad checks, a null view counts as refusal here; only an explicit
			// true allows the wizard.
			if (validationView != null && validationView.Value)
			{
				return true;
			}
			return false;
		}

		/// <summary>
		/// Warn if card is blocked on B2CCustomer selection.
		/// </summary>
		/// <param name="login">Context.</param>
		/// <returns>True if business logic layer warning.</returns>
		public static Boolean WarnIfNullOnB2CCustomerSelection(LoginView login)
		{
			return CardServiceManager.MyInstance.WarnIfNullOnB2CCustomerSelection(login);
		}

		/// <summary>
		/// Answer if order object pad is allowed.
		/// </summary>
		/// <param name="login">Context.</param>
		/// <returns>True if allowed.</returns>
		public static Boolean IsOrderObjectPadAllowed(LoginView login)
		{
			ValidationView validationView = OrderServiceManager.MyInstance.GetObjectPadRight(login, ObjectPadFunctionEnum.ObjectSelection);
			if (validationView == null || validationView.Value)
			{
				return true;
			}
			else
			{
				validationView = OrderServiceManager.MyInstance.GetObjectPadRight(login, ObjectPadFunctionEnum.ObjectCreation);
				if (validationView == null || validationView.Value)
				{
					return true;
				}
			}
			validationView = OrderServiceManager.MyInstance.GetObjectPadRight(login, ObjectPadFunctionEnum.ObjectDuplication);
			if (validationView == null || validationView.Value)
			{
				return true;
			}
			validationView = OrderServiceManager.MyInstance.GetObjectPadRight(login, ObjectPadFunctionEnum.ObjectUpdate);
			if (validationView == null || validationView.Value)
			{
				return true;
			}
			validationView = OrderServiceManager.MyInstance.GetObjectPadRight(login, ObjectPadFunctionEnum.ObjectDeletion);
			if (validationView == null || validationView.Value)
			{
				return true;
			}
			return false;
		}

		/// <summary>
		/// Answer if order report is allowed.
		/// </summary>
		/// <param name="login">Context.</param>
		/// <returns>True if allowed.</returns>
		public static Boolean IsOrderReportAllowed(LoginView login)
		{
			// The order argument is null, so the right is asked without a specific order; as with
			// the wizard, a null view means refused.
			ValidationView validationView = OrderServiceManager.MyInstance.GetOrderRight(login, null, OrderFunctionEnum.OrdersReport);
			if (validationView != null && validationView.Value)
			{
				return true;
			}
			return false;
		}

		/// <summary>
		/// Answer if letter configuration modification is allowed.
		/// </summary>
		/// <param name="login">Context.</param>
		/// <returns>True if allowed.</returns>
		public static Boolean IsLetterConfigurationModificationAllowed(LoginView login)
		{
			// Same null-means-refused rule as the report and wizard checks.
			ValidationView validationView = LetterServiceManager.MyInstance.IsLetterConfigurationModificationAllowed(login);
			if (validationView != null && validationView.Value)
			{
				return true;
			}
			return false;
		}

		/// <summary>
		/// Validate letter configuration for automatic mode.
		/// </summary>
		/// <returns>Validation view with False if a problem was detected with the configuration.</returns>
		public static ValidationView ValidateAutomaticLetterConfiguration()
		{
			// With no configuration there is nothing to validate and the method returns null, the
			// same result as a valid configuration.
			LetterConfigurationView letterConfiguration = LetterServiceManager.MyInstance.GetLetterConfiguration();
			if (letterConfiguration != null)
			{
				// Each output is checked only when its Produce flag is on, and its template path
				// must then be non-empty and name an existing file. The first failing output
				// returns false with the shared automatic-configuration message, so the result
				// does not say which output failed.
				if (letterConfiguration.ProduceReservationLetter &&
					(String.IsNullOrEmpty(letterConfiguration.ReservationLetterTemplate) ||
					!File.Exists(letterConfiguration.ReservationLetterTemplate)))
				{
					return new ValidationView(false, FindMessage(LocalizationEnum.AutomaticLetterConfigurationProblem));
				}
				if (letterConfiguration.ProduceNonconformityLetter &&
					(String.IsNullOrEmpty(letterConfiguration.NonconformityLetterTemplate) ||
					!File.Exists(letterConfiguration.NonconformityLetterTemplate)))
				{
					return new ValidationView(false, FindMessage(LocalizationEnum.AutomaticLetterConfigurationProblem));
				}
				if (letterConfiguration.ProduceReservationMail &&
					(String.IsNullOrEmpty(letterConfiguration.ReservationMailTemplate) ||
					!File.Exists(letterConfiguration.ReservationMailTemplate)))
				{
					return new ValidationView(false, FindMessage(LocalizationEnum.AutomaticLetterConfigurationProblem));
				}
				if (letterConfiguration.ProduceNonConformityMail &&
					(String.IsNullOrEmpty(letterConfiguration.NonConformityMailTemplate) ||
					!File.Exists(letterConfiguration.NonConformityMailTemplate)))
				{
					return new ValidationView(false, FindMessage(LocalizationEnum.AutomaticLetterConfigurationProblem));
				}
				if (letterConfiguration.ProduceLabel &&
					(String.IsNullOrEmpty(letterConfiguration.LabelTemplate) ||
					!File.Exists(letterConfiguration.LabelTemplate)))
				{
					return new ValidationView(false, FindMessage(LocalizationEnum.AutomaticLetterConfigurationProblem));
				}
				// The data export target is a folder, so it is tested with Directory.Exists rather
				// than File.Exists.
				if (letterConfiguration.ProduceDataExport &&
					(String.IsNullOrEmpty(letterConfiguration.FilePathDataExport) ||
					!Directory.Exists(letterConfiguration.FilePathDataExport)))
				{
					return new ValidationView(false, FindMessage(LocalizationEnum.AutomaticLetterConfigurationProblem));
				}
			}
			// Null, not a true view, signals a valid or absent configuration.
			return null;
		}

		/// <summary>
		/// Validate letter configuration for manual mode.
		/// </summary>
		/// <returns>Validation view with False if a problem was detected with the configuration.</returns>
		public static ValidationView ValidateManualLetterConfiguration()
		{
			LetterConfigurationView letterConfiguration = LetterServiceManager.MyInstance.GetLetterConfiguration();
			if (letterConfiguration != null)
			{
				// Unlike the automatic check, all five templates are required whatever the Produce
				// flags say, and the data export folder is not checked. Any empty or missing path
				// yields the manual-configuration message.
				if (String.IsNullOrEmpty(letterConfiguration.ReservationLetterTemplate) ||
					!File.Exists(letterConfiguration.ReservationLetterTemplate) ||
					String.IsNullOrEmpty(letterConfiguration.NonconformityLetterTemplate) ||
					!File.Exists(letterConfiguration.NonconformityLetterTemplate) ||
					String.IsNullOrEmpty(letterConfiguration.ReservationMailTemplate) ||
					!File.Exists(letterConfiguration.ReservationMailTemplate) ||
					String.IsNullOrEmpty(letterConfiguration.NonConformityMailTemplate) ||
					!File.Exists(letterConfiguration.NonConformityMailTemplate) ||
					String.IsNullOrEmpty(letterConfiguration.LabelTemplate) ||
					!File.Exists(letterConfiguration.LabelTemplate))
				{
					return new ValidationView(false, FindMessage(LocalizationEnum.ManualLetterConfigurationProblem));
				}
			}
			return null;
		}

		/// <summary>
		/// Produce letters associated with orders production at each order production end.
		/// </summary>
		/// <param name="windowManagerOwner">Window manager that will be the owner of message boxes displayed.</param>
		/// <param name="login">Login.</param>
		/// <param name="orderId">Order id.</param>
		public static void ProduceLettersAfterEachProducedOrder(TorvoZo.Windows.Forms.IWindowManager windowManagerOwner, LoginView login, String orderId)
		{
			// Holds only the latest production result long enough to show it; each step overwrites
			// it.
			ValidationView validationView = null;
			LetterConfigurationView letterConfiguration = LetterServiceManager.MyInstance.GetLetterConfiguration();
			if (letterConfiguration != null)
			{
				// Only outputs that are enabled and set to AfterEachReservation run here. Outputs
				// set to AtTheEndOfTheBatch run in ProduceLettersAtOrdersProductionEnd, so a
				// letter or label runs in at most one of the two methods, and an
				// AtConformityChecking one runs in neither.
				if (letterConfiguration.ProduceReservationLetter && letterConfiguration.ReservationLetterProductionMode == AutomaticLetterLabelProductionModeEnum.AfterEachReservation)
				{
					// The single order id is wrapped in a one-element array because the production
					// helpers take a batch of ids.
					validationView = HelperClass.ProduceDeliveryLetter(login, new String[] { orderId });
					// Results are shown right after each output, so several messages may appear in
					// turn for one order.
					Application.HelperClass.ShowValidationViewMessage(windowManagerOwner, validationView);
				}
				if (letterConfiguration.ProduceNonconformityLetter && letterConfiguration.NonConformityLetterProductionMode == AutomaticLetterLabelProductionModeEnum.AfterEachReservation)
				{
					validationView = HelperClass.ProduceNonConformityLetter(login, new String[] { orderId });
					Application.HelperClass.ShowValidationViewMessage(windowManagerOwner, validationView);
				}
				if (letterConfiguration.ProduceLabel && letterConfiguration.LabelProductionMode == AutomaticLetterLabelProductionModeEnum.AfterEachReservation)
				{
					validationView = HelperClass.ProduceReservationLabel(login, new String[] { orderId });
					Application.HelperClass.ShowValidationViewMessage(windowManagerOwner, validationView);
				}
				// E-mails.
				if (letterConfiguration.ReservationMailProductionMode == AutomaticLetterLabelProductionModeEnum.AfterEachReservation || letterConfiguration.NonConformityMailProductionMode == AutomaticLetterLabelProductionModeEnum.AfterEachReservation)
				{
					if (letterConfiguration.ProduceReservationMail || letterConfiguration.ProduceNonConformityMail)
					{
						EMailConfigurationView eMailConfiguration = EMailServiceManager.MyInstance.GetEMailConfiguration();
						// The e-mail configuration is validated once for both mail types. A false
						// result is shown once and both mails are skipped, while a null result
						// counts as valid.
						ValidationView validationViewEMail = Application.HelperClass.ValidateEMailConfiguration(eMailConfiguration);
						if (validationViewEMail != null && !validationViewEMail.Value)
						{
							Application.HelperClass.ShowValidationViewMessage(windowManagerOwner, validationViewEMail);
						}
						if (validationViewEMail == null || validationViewEMail.Value)
						{
							if (letterConfiguration.ProduceReservationMail && letterConfiguration.ReservationMailProductionMode == AutomaticLetterLabelProductionModeEnum.AfterEachReservation)
							{
								// Each mail still needs its own flag and its own
								// AfterEachReservation mode, since the outer test lets either mode
								// match.
								validationView = HelperClass.ProduceDeliveryMail(login, new String[] { orderId });
								Application.HelperClass.ShowValidationViewMessage(windowManagerOwner, validationView);
							}
						}
						if (validationViewEMail == null || validationViewEMail.Value)
						{
							if (letterConfiguration.ProduceNonConformityMail && letterConfiguration.NonConformityMailProductionMode == AutomaticLetterLabelProductionModeEnum.AfterEachReservation)
							{
								validationView = HelperClass.ProduceNonConformityMail(login, new String[] { orderId });
								Application.HelperClass.ShowValidationViewMessage(windowManagerOwner, validationView);
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Produce letters associated with orders production at the end of orders production, and data export if needed.
		/// </summary>
		/// <param name="windowManagerOwner">Window manager that will be the owner of message boxes displayed.</param>
		/// <param name="login">Login.</param>
		/// <param name="orderIds">Useful order ids.</param>
		public static void ProduceLettersAtOrdersProductionEnd(TorvoZo.Windows.Forms.IWindowManager windowManagerOwner, LoginView login, String[] orderIds)
		{
			ValidationView validationView = null;
			LetterConfigurationView letterConfiguration = LetterServiceManager.MyInstance.GetLetterConfiguration();
			if (letterConfiguration != null)
			{
				// Same pattern as the per-order method, but for AtTheEndOfTheBatch outputs,
				// passing the whole orderIds array at once; no e-mails are produced here.
				if (letterConfiguration.ProduceReservationLetter && letterConfiguration.ReservationLetterProductionMode == AutomaticLetterLabelProductionModeEnum.AtTheEndOfTheBatch)
				{
					validationView = HelperClass.ProduceDeliveryLetter(login, orderIds);
					Application.HelperClass.ShowValidationViewMessage(windowManagerOwner, validationView);
				}
				if (letterConfiguration.ProduceNonconformityLetter && letterConfiguration.NonConformityLetterProductionMode == AutomaticLetterLabelProductionModeEnum.AtTheEndOfTheBatch)
				{
					validationView = HelperClass.ProduceNonConformityLetter(login, orderIds);
					Application.HelperClass.ShowValidationViewMessage(windowManagerOwner, validationView);
				}
				if (letterConfiguration.ProduceLabel && letterConfiguration.LabelProductionMode == AutomaticLetterLabelProductionModeEnum.AtTheEndOfTheBatch)
				{
					validationView = HelperClass.ProduceReservationLabel(login, orderIds);
					Application.HelperClass.ShowValidationViewMessage(windowManagerOwner, validationView);
				}
				// Data export has no production mode test, so when enabled it runs at every batch
				// end; DataExportProductionMode is not consulted here.
				if (letterConfiguration.ProduceDataExport)
				{
					validationView = HelperClass.ProduceDataExport(login, orderIds);
					Application.HelperClass.ShowValidationViewMessage(windowManagerOwner, validationView);
				}
			}
			// The issuing report likewise ignores production modes and runs last, after any
			// letters, labels and export.
			if (letterConfiguration != null && letterConfiguration.ProduceIssuingReport)
			{
				validationView = HelperClass.ProduceIssuingReport(login, orderIds);
				Application.HelperClass.ShowValidationViewMessage(windowManagerOwner, validationView);
			}
		}

		/// <summary>
		/// Get B2C customer id from card.
		/// </summary>
		/// <param name="login">Context.</param>
		/// <param name="cardId">CardId to be controlled.</param>
		/// <returns>B2C customer id, or null if none is found.</returns>
		public static String GetB2CCustomerIdFromCardId(LoginView login, String cardId)
		{
			// Empty card ids short-circuit to null without a service call, the same result as a
			// card that has no customer.
			if (String.IsNullOrEmpty(cardId))
			{
				return null;
			}
			B2CCustomerView b2cCustomer = B2CCustomerServiceManager.MyInstance.GetB2CCustomerFromCard(login, cardId);
			if (b2cCustomer == null)
			{
				return null;
			}
			// Only the id is returned; the rest of the customer view is dropped.
			return b2cCustomer.Id;
		}

		/// <summary>
		/// Validate card for a b2cCustomer.
		/// </summary>
		/// <param name="login">Context.</param>
		/// <param name="cardId">Card id.</param>
		/// <param name="b2cCustomerId">Id of the b2cCustomer that should possess the card.</param>
		/// <returns>Validation view with possibility message.</returns>
		public static ValidationView ValidateCardForB2CCustomer(LoginView login, String cardId, String b2cCustomerId)
		{
			if (String.IsNullOrEmpty(cardId))
			{
				return null;
			}
			// The card is looked up with the customer's short view passed alongside the card id.
			ShortView b2cCustomerShortView = B2CCustomerServiceManager.MyInstance.GetShortView(login, b2cCustomerId);
			CardView cardView = CardServiceManager.MyInstance.GetCard(login, b2cCustomerShortView, cardId);
			// A blocked card warns only when it has a blocking reason and the card service answers
			// true. The view stays true, marking a warning rather than a refusal. Because this
			// check comes first, a card that is both blocked and out of date reports only the
			// blocked message.
			if (cardView != null && !String.IsNullOrEmpty(cardView.BlockingReasonId) && CardServiceManager.MyInstance.WarnIfBlockedOnB2CCustomerSelection(login, b2cCustomerShortView, cardView))
			{
				// Warning.
				return new ValidationView(true, FindMessage(LocalizationEnum.CardIsBlocked));
			}
			// A card counts as out of date once its validity end is at or before the local current
			// time; this warning query passes null instead of the customer short view.
			if (cardView != null && cardView.ValidityEndDate <= DateTime.Now && CardServiceManager.MyInstance.WarnIfOutOfDateOnB2CCustomerSelection(login, null, cardView))
			{
				// Warning.
				return new ValidationView(true, FindMessage(LocalizationEnum.CardIsOutOfDate));
			}
			// No warning applies, so the result is a true view with no message; only an empty card
			// id returns null.
			return new ValidationView(true);
		}

		/// <summary>
		/// Show window for letter configuration and update config if necessary after closing window.
		/// </summary>
		/// <param name="windowManagerOwner">Window manager that will be the owner of message boxes displayed.</param>
		public static void ShowLetterConfiguration(TorvoZo.Windows.Forms.IWindowManager windowManagerOwner)
		{
			// Without a stored configuration the dialog is not opened at all.
			LetterConfigurationView letterConfiguration = LetterServiceManager.MyInstance.GetLetterConfiguration();
			if (letterConfiguration == null)
			{
				return;
			}
			// The window manager is built from the current configuration. The nested using blocks
			// dispose the form first and then the manager, whether or not the user confirms.
			using (LetterConfigurationWindowManager letterConfigurationWindowManager = new LetterConfigurationWindowManager(letterConfiguration))
			{
				using (TorvoZo.Windows.Forms.SecondaryWindowForm formLetterConfiguration = new FormLetterConfiguration(letterConfigurationWindowManager))
				{
					// ShowDialog blocks until the form closes. The decision is then read from the
					// window manager's DialogResult, not from the value ShowDialog returns.
					formLetterConfiguration.ShowDialog();
					// Only OK writes back; any other result leaves the configuration object
					// unchanged and nothing is saved.
					if (letterConfigurationWindowManager.DialogResult == System.Windows.Forms.DialogResult.OK)
					{
						letterConfiguration.LetterPrinter = letterConfigurationWindowManager.LetterPrinter;
						letterConfiguration.ProduceReservationLetter = letterConfigurationWindowManager.ProduceReservationLetter;
						// The window and the service use separate enum types, so modes are mapped
						// case by case. A window value with no matching case leaves the previous
						// mode in the configuration unchanged.
						switch(letterConfigurationWindowManager.ReservationLetterProductionMode)
						{
							case AutomaticLetterLabelProductionMode.AfterEachReservation:
								letterConfiguration.ReservationLetterProductionMode = AutomaticLetterLabelProductionModeEnum.AfterEachReservation;
								break;

							case AutomaticLetterLabelProductionMode.AtTheEndOfTheBatch:
								letterConfiguration.ReservationLetterProductionMode = AutomaticLetterLabelProductionModeEnum.AtTheEndOfTheBatch;
								break;
						}
						letterConfiguration.ReservationLetterTemplate = letterConfigurationWindowManager.ReservationLetterTemplate;
						letterConfiguration.ProduceNonconformityLetter = letterConfigurationWindowManager.ProduceNonconformityLetter;
						// The non-conformity letter also accepts AtConformityChecking, unlike the
						// reservation letter and the label.
						switch(letterConfigurationWindowManager.NonConformityLetterProductionMode)
						{
							case AutomaticLetterLabelProductionMode.AfterEachReservation:
								letterConfiguration.NonConformityLetterProductionMode = AutomaticLetterLabelProductionModeEnum.AfterEachReservation;
								break;

							case AutomaticLetterLabelProductionMode.AtTheEndOfTheBatch:
								letterConfiguration.NonConformityLetterProductionMode = AutomaticLetterLabelProductionModeEnum.AtTheEndOfTheBatch;
								break;

							case AutomaticLetterLabelProductionMode.AtConformityChecking:
								letterConfiguration.NonConformityLetterProductionMode = AutomaticLetterLabelProductionModeEnum.AtConformityChecking;
								break;
						}
						letterConfiguration.ProduceNonconformityLabel = letterConfigurationWindowManager.ProduceNonconformityLabel;
						// The non-conformity label mode is only ever written as
						// AtConformityChecking; any other window value keeps the stored mode.
						if (letterConfigurationWindowManager.NonConformityLabelProductionMode == AutomaticLetterLabelProductionMode.AtConformityChecking)
						{
							letterConfiguration.NonConformityLabelProductionMode = AutomaticLetterLabelProductionModeEnum.AtConformityChecking;
						}
						letterConfiguration.NonconformityLetterTemplate = letterConfigurationWindowManager.NonconformityLetterTemplate;
						letterConfiguration.LabelPrinter = letterConfigurationWindowManager.LabelPrinter;
						letterConfiguration.ProduceLabel = letterConfigurationWindowManager.ProduceLabel;
						switch(letterConfigurationWindowManager.LabelProductionMode)
						{
							case AutomaticLetterLabelProductionMode.AfterEachReservation:
								letterConfiguration.LabelProductionMode = AutomaticLetterLabelProductionModeEnum.AfterEachReservation;
								break;

							case AutomaticLetterLabelProductionMode.AtTheEndOfTheBatch:
								letterConfiguration.LabelProductionMode = AutomaticLetterLabelProductionModeEnum.AtTheEndOfTheBatch;
								break;
						}
						letterConfiguration.LabelTemplate = letterConfigurationWindowManager.LabelTemplate;
						// E-mails
						letterConfiguration.ProduceReservationMail = letterConfigurationWindowManager.ProduceReservationMail;
						// The reservation mail mode is copied only for AfterEachReservation, so
						// other choices keep the stored mode.
						if (letterConfigurationWindowManager.ReservationMailProductionMode == AutomaticLetterLabelProductionMode.AfterEachReservation)
						{
							letterConfiguration.ReservationMailProductionMode = AutomaticLetterLabelProductionModeEnum.AfterEachReservation;
						}
						letterConfiguration.ReservationMailTemplate = letterConfigurationWindowManager.ReservationMailTemplate;
						letterConfiguration.ReservationMailSubject = letterConfigurationWindowManager.ReservationMailSubject;
						letterConfiguration.ProduceNonConformityMail = letterConfigurationWindowManager.ProduceNonconformityMail;
						// The non-conformity mail accepts AfterEachReservation or
						// AtConformityChecking; AtTheEndOfTheBatch has no case and keeps the
						// stored mode.
						switch(letterConfigurationWindowManager.NonconformityMailProductionMode)
						{
							case AutomaticLetterLabelProductionMode.AfterEachReservation:
								letterConfiguration.NonConformityMailProductionMode = AutomaticLetterLabelProductionModeEnum.AfterEachReservation;
								break;

							case AutomaticLetterLabelProductionMode.AtConformityChecking:
								letterConfiguration.NonConformityMailProductionMode = AutomaticLetterLabelProductionModeEnum.AtConformityChecking;
								break;
						}
						letterConfiguration.NonConformityMailTemplate = letterConfigurationWindowManager.NonconformityMailTemplate;
						letterConfiguration.NonConformityMailSubject = letterConfigurationWindowManager.NonconformityMailSubject;
						// Data export
						letterConfiguration.ProduceDataExport = letterConfigurationWindowManager.ProduceDataExport;
						// Data export maps between its own pair of enums, with one file per day or
						// one per day and batch.
						switch(letterConfigurationWindowManager.DataExportProductionMode)
						{
							case AutomaticDataExportProductionMode.OneFilePerDay:
								letterConfiguration.DataExportProductionMode = AutomaticDataExportProductionModeEnum.OneFilePerDay;
								break;

							case AutomaticDataExportProductionMode.OneFilePerDayAndBatch:
								letterConfiguration.DataExportProductionMode = AutomaticDataExportProductionModeEnum.OneFilePerDayAndBatch;
								break;
						}
						letterConfiguration.FilePathDataExport = letterConfigurationWindowManager.FilePathDataExport;
						letterConfiguration.ProduceIssuingReport = letterConfigurationWindowManager.ProduceIssuingReport;
						// Update configuration.
						ValidationView validationView = LetterServiceManager.MyInstance.SetLetterConfiguration(letterConfiguration);
						// The whole edited configuration is saved in one SetLetterConfiguration
						// call, and the returned validation view is passed to the message helper.
						Application.HelperClass.ShowValidationViewMessage(windowManagerOwner, validationView);
					}
				}
			}
		}

		#endregion
	}
}
