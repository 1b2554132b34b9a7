/*
 * Drives the cash desk's settings dialogs, its money movements and the lookup of the items behind
 * action pad buttons. Each configuration method follows the same path: set the wait cursor, load
 * the current view from a service singleton, and, if allowed, let the user pick a settings level
 * and reload at that level. It then builds a header, shows a window manager through
 * OnSecondaryWindowRequired and, on OK, copies the edited values back, saves them and reports the
 * returned ValidationView. GetObjectsArray turns an action's reference ids into views, either
 * through the reflection-based get-and-validate loop of GetObjectsFromIds or by filtering service
 * lists. Service calls share _currentContext's Login, Shift, Transaction and ProductOperation.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;

using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.Services;

using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskApplication
{
    internal partial class CashDeskWindowManager : Torvozo.CashDeskPresentationLayer.CashDeskWindowManager
    {
        #region Private Methods

        /// <summary>
        /// Affiche la configuration du périphérique fiscal.
        /// </summary>
        private void ShowFiscalDeviceConfiguration()
        {
            // The cursor is saved first and put back at the end. The method has no early return,
            // so the final assignment runs on every normal exit.
            Cursor saveCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;

            // This loads the default-level configuration. When level choice is allowed, it only
            // serves as input to GetSettingsLevel and is replaced below.
            FiscalDeviceConfigurationView fiscalDeviceConfigurationView = FiscalDeviceConfigurationServiceManager.MyInstance.GetFiscalDeviceConfiguration();

            string configurationOriginDeviceName = null;
            // A null result counts as a refusal, so the default-level view is edited directly
            // under a local header.
            ValidationView configurationLevelChoiceResult = Services.ApplicationServiceManager.MyInstance.IsApplicationConfigurationLevelChoiceAllowed();
            if (configurationLevelChoiceResult != null && configurationLevelChoiceResult.Value)
            {
                // GetSettingsLevel fills configurationOriginDeviceName as an out value, which
                // later feeds the remote header. A null level clears the view, so no dialog is
                // shown and nothing is saved.
                SettingsLevelEnum? serviceLevel = this.GetSettingsLevel(fiscalDeviceConfigurationView, out configurationOriginDeviceName);
                if (serviceLevel == null)
                {
                    fiscalDeviceConfigurationView = null;
                }
                else
                {
                    // Reloads the configuration at the chosen level. If this service call returns
                    // null, the check below also skips the dialog.
                    fiscalDeviceConfigurationView = FiscalDeviceConfigurationServiceManager.MyInstance.GetFiscalDeviceConfiguration(serviceLevel.Value);
                }
            }

            if (fiscalDeviceConfigurationView != null)
            {
                string configurationHeader = null;
                // Repeats the level-choice test so the header matches the path taken above. It is
                // a remote header naming the origin device when a level was chosen, and a local
                // header otherwise.
                if (configurationLevelChoiceResult != null && configurationLevelChoiceResult.Value)
                {
                    configurationHeader = HelperClass.FormatRemoteConfigurationHeader(fiscalDeviceConfigurationView, configurationOriginDeviceName);
                }
                else
                {
                    configurationHeader = HelperClass.FormatLocalConfigurationHeader();
                }
                // The window manager is disposed when the block ends, so its DialogResult and
                // edited properties must be read inside it. Unlike the other device windows, this
                // one also receives the current login.
                using (FiscalDeviceConfigurationWindowManager fiscalDeviceConfigurationWindowManager = new FiscalDeviceConfigurationWindowManager(fiscalDeviceConfigurationView, this._currentContext.Login, configurationHeader))
                {
                    // DialogResult is read as soon as this call returns, so the window must have
                    // been shown and closed by then. Any result other than OK leaves the stored
                    // configuration untouched.
                    this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(fiscalDeviceConfigurationWindowManager));
                    if (fiscalDeviceConfigurationWindowManager.DialogResult == DialogResult.OK)
                    {
                        // Only the communication channel and the device id are taken from the
                        // window. The other fields of the view keep the values loaded from the
                        // service.
                        fiscalDeviceConfigurationView.CommunicationChannel = fiscalDeviceConfigurationWindowManager.CommunicationChannel;
                        fiscalDeviceConfigurationView.DeviceId = fiscalDeviceConfigurationWindowManager.DeviceId;

                        // The device is initialized with the edited view before anything is
                        // stored, so a configuration that fails initialization is never saved.
                        ValidationView validationView = FiscalDeviceConfigurationServiceManager.MyInstance.InitializeFiscalDevice(this._currentContext.Login, fiscalDeviceConfigurationView);
                        if (validationView.Value)
                        {
                            // 
                            // on met à jour les informations sur le périphérique fiscal si l'initialisation s'est bien passée !
                            // 
                            validationView = FiscalDeviceConfigurationServiceManager.MyInstance.SetFiscalDeviceConfiguration(fiscalDeviceConfigurationView);
                        }
                        // Shows whichever result came last: the initialization failure, or the
                        // outcome of the save when initialization succeeded.
                        HelperClass.ShowValidationViewMessage(this, validationView);
                    }
                }
            }

            this.Cursor = saveCursor;
        }

        /// <summary>
        /// Affiche la configuration du dispaly client.
        /// </summary>
        private void ShowCustomerDisplayConfiguration()
        {
            // Same level-choice and header flow as the fiscal device configuration. The window
            // manager is built from the view and header only.
            Cursor saveCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;

            CustomerDisplayConfigurationView customerDisplayConfigurationView = CustomerDisplayConfigurationServiceManager.MyInstance.GetCustomerDisplayConfiguration();

            string configurationOriginDeviceName = null;
            ValidationView configurationLevelChoiceResult = Services.ApplicationServiceManager.MyInstance.IsApplicationConfigurationLevelChoiceAllowed();
            if (configurationLevelChoiceResult != null && configurationLevelChoiceResult.Value)
            {
                SettingsLevelEnum? serviceLevel = this.GetSettingsLevel(customerDisplayConfigurationView, out configurationOriginDeviceName);
                if (serviceLevel == null)
                {
                    customerDisplayConfigurationView = null;
                }
                else
                {
                    customerDisplayConfigurationView = CustomerDisplayConfigurationServiceManager.MyInstance.GetCustomerDisplayConfiguration(serviceLevel.Value);
                }
            }

            if (customerDisplayConfigurationView != null)
            {
                string configurationHeader = null;
                if (configurationLevelChoiceResult != null && configurationLevelChoiceResult.Value)
                {
                    configurationHeader = HelperClass.FormatRemoteConfigurationHeader(customerDisplayConfigurationView, configurationOriginDeviceName);
                }
                else
                {
                    configurationHeader = HelperClass.FormatLocalConfigurationHeader();
                }
                // The window manager receives the view and header but not the login.
                using (CustomerDisplayConfigurationWindowManager customerDisplayConfigurationWindowManager = new CustomerDisplayConfigurationWindowManager(customerDisplayConfigurationView, configurationHeader))
                {
                    this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(customerDisplayConfigurationWindowManager));
                    if (customerDisplayConfigurationWindowManager.DialogResult == DialogResult.OK)
                    {
                        // No property is read back from the window here, so
                        // InitializeCustomerDisplay receives the same view instance that was
                        // handed to the window. As with the fiscal device, the save happens only
                        // after a successful initialization.
                        ValidationView validationView = CustomerDisplayConfigurationServiceManager.MyInstance.InitializeCustomerDisplay(this._currentContext.Login, customerDisplayConfigurationView);
                        if (validationView.Value)
                        {
                            // 
                            // on met à jour les informations sur le display client si l'initialisation s'est bien passée !
                            // 
                            validationView = CustomerDisplayConfigurationServiceManager.MyInstance.SetCustomerDisplayConfiguration(customerDisplayConfigurationView);
                        }
                        HelperClass.ShowValidationViewMessage(this, validationView);
                    }
                }
            }
            this.Cursor = saveCursor;
        }

        /// <summary>
        /// Affiche la configuration du terminal de paiement.
        /// </summary>
        private void ShowPaymentTerminalConfiguration()
        {
            // Same flow as the other device settings, but with no initialization step: the edited
            // channel and device id are saved directly.
            Cursor saveCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;

            PaymentTerminalConfigurationView paymentTerminalConfigurationView = PaymentTerminalConfigurationServiceManager.MyInstance.GetPaymentTerminalConfiguration();

            string configurationOriginDeviceName = null;
            ValidationView configurationLevelChoiceResult = Services.ApplicationServiceManager.MyInstance.IsApplicationConfigurationLevelChoiceAllowed();
            if (configurationLevelChoiceResult != null && configurationLevelChoiceResult.Value)
            {
                SettingsLevelEnum? serviceLevel = this.GetSettingsLevel(paymentTerminalConfigurationView, out configurationOriginDeviceName);
                if (serviceLevel == null)
                {
                    paymentTerminalConfigurationView = null;
                }
                else
                {
                    paymentTerminalConfigurationView = PaymentTerminalConfigurationServiceManager.MyInstance.GetPaymentTerminalConfiguration(serviceLevel.Value);
                }
            }

            if (paymentTerminalConfigurationView != null)
            {
                string configurationHeader = null;
                if (configurationLevelChoiceResult != null && configurationLevelChoiceResult.Value)
                {
                    configurationHeader = HelperClass.FormatRemoteConfigurationHeader(paymentTerminalConfigurationView, configurationOriginDeviceName);
                }
                else
                {
                    configurationHeader = HelperClass.FormatLocalConfigurationHeader();
                }
                using (PaymentTerminalConfigurationWindowManager paymentTerminalConfigurationWindowManager = new PaymentTerminalConfigurationWindowManager(paymentTerminalConfigurationView, configurationHeader))
                {
                    this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(paymentTerminalConfigurationWindowManager));
                    if (paymentTerminalConfigurationWindowManager.DialogResult == DialogResult.OK)
                    {
                        paymentTerminalConfigurationView.CommunicationChannel = paymentTerminalConfigurationWindowManager.CommunicationChannel;
                        paymentTerminalConfigurationView.DeviceId = paymentTerminalConfigurationWindowManager.DeviceId;
                        // The result of the save is the only feedback. Nothing in this method
                        // contacts the terminal with the new channel before it is stored.
                        ValidationView validationView = PaymentTerminalConfigurationServiceManager.MyInstance.SetPaymentTerminalConfiguration(paymentTerminalConfigurationView);
                        HelperClass.ShowValidationViewMessage(this, validationView);
                    }
                }
            }

            this.Cursor = saveCursor;
        }

        /// <summary>
        /// Affiche la configuration des récépissés.
        /// </summary>
        private void ShowReceiptConfiguration()
        {
            // Same level-choice and header flow as the device settings. On OK, the receipt lists
            // and the comment come from the window and are saved.
            Cursor saveCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;

            ReceiptConfigurationView receiptConfigurationView = ReceiptConfigurationServiceManager.MyInstance.GetReceiptConfiguration();

            string configurationOriginDeviceName = null;
            ValidationView configurationLevelChoiceResult = Services.ApplicationServiceManager.MyInstance.IsApplicationConfigurationLevelChoiceAllowed();
            if (configurationLevelChoiceResult != null && configurationLevelChoiceResult.Value)
            {
                SettingsLevelEnum? serviceLevel = this.GetSettingsLevel(receiptConfigurationView, out configurationOriginDeviceName);
                if (serviceLevel == null)
                {
                    receiptConfigurationView = null;
                }
                else
                {
                    receiptConfigurationView = ReceiptConfigurationServiceManager.MyInstance.GetReceiptConfiguration(serviceLevel.Value);
                }
            }

            if (receiptConfigurationView != null)
            {
                string configurationHeader = null;
                if (configurationLevelChoiceResult != null && configurationLevelChoiceResult.Value)
                {
                    configurationHeader = HelperClass.FormatRemoteConfigurationHeader(receiptConfigurationView, configurationOriginDeviceName);
                }
                else
                {
                    configurationHeader = HelperClass.FormatLocalConfigurationHeader();
                }
                using (ReceiptConfigurationWindowManager receiptConfigurationWindowManager = new ReceiptConfigurationWindowManager(receiptConfigurationView, configurationHeader))
                {
                    this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(receiptConfigurationWindowManager));
                    if (receiptConfigurationWindowManager.DialogResult == DialogResult.OK)
                    {
                        // Both receipt lists come from the window's getter methods and replace the
                        // loaded lists as a whole.
                        receiptConfigurationView.AutomaticReceipts = receiptConfigurationWindowManager.GetAutomaticConfigurations();
                        receiptConfigurationView.OnDemandReceipts = receiptConfigurationWindowManager.GetOnDemandConfigurations();
                        receiptConfigurationView.Comment = receiptConfigurationWindowManager.Comment;
                        ValidationView validationView = ReceiptConfigurationServiceManager.MyInstance.SetReceiptConfiguration(receiptConfigurationView);
                        HelperClass.ShowValidationViewMessage(this, validationView);

                        // The invoice reports for ending the current transaction are fetched again
                        // after every OK, whether or not the save succeeded. The cached
                        // _invoiceReports is refreshed with the current login, shift and
                        // transaction.
                        this._invoiceReports = TransactionServiceManager.MyInstance.GetInvoiceReportsForEndTransaction(this._currentContext.Login, this._currentContext.Shift, this._currentContext.Transaction);
                    }
                }
            }

            this.Cursor = saveCursor;
        }

        /// <summary>
        /// Affiche la configuration des emails
        /// </summary>
        private void ShowEMailConfiguration()
        {
            // Same level-choice and header flow as the other settings. On OK, seven mail fields,
            // including the password, are copied from the window before the save.
            Cursor saveCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;

            EMailConfigurationView eMailConfigurationView = EMailServiceManager.MyInstance.GetEMailConfiguration();

            string configurationOriginDeviceName = null;
            ValidationView configurationLevelChoiceResult = Services.ApplicationServiceManager.MyInstance.IsApplicationConfigurationLevelChoiceAllowed();
            if (configurationLevelChoiceResult != null && configurationLevelChoiceResult.Value)
            {
                SettingsLevelEnum? serviceLevel = this.GetSettingsLevel(eMailConfigurationView, out configurationOriginDeviceName);
                if (serviceLevel == null)
                {
                    eMailConfigurationView = null;
                }
                else
                {
                    eMailConfigurationView = EMailServiceManager.MyInstance.GetEMailConfiguration(serviceLevel.Value);
                }
            }

            if (eMailConfigurationView != null)
            {
                string configurationHeader = null;
                if (configurationLevelChoiceResult != null && configurationLevelChoiceResult.Value)
                {
                    configurationHeader = HelperClass.FormatRemoteConfigurationHeader(eMailConfigurationView, configurationOriginDeviceName);
                }
                else
                {
                    configurationHeader = HelperClass.FormatLocalConfigurationHeader();
                }
                using (EMailConfigurationWindowManager eMailConfigurationWindowManager = new EMailConfigurationWindowManager(eMailConfigurationView, configurationHeader))
                {
                    this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(eMailConfigurationWindowManager));
                    if (eMailConfigurationWindowManager.DialogResult == DialogResult.OK)
                    {
                        eMailConfigurationView.ShipperAddress = eMailConfigurationWindowManager.ShipperAddress;
                        eMailConfigurationView.SMTPServerAddress = eMailConfigurationWindowManager.SMTPServerAddress;
                        // The port number is copied as the window returns it, with no range check
                        // in this method.
                        eMailConfigurationView.SMTPPortNumber = eMailConfigurationWindowManager.SMTPPortNumber;
                        eMailConfigurationView.Login = eMailConfigurationWindowManager.Login;
                        eMailConfigurationView.Password = eMailConfigurationWindowManager.Password;
                        eMailConfigurationView.UseSSLEncryption = eMailConfigurationWindowManager.UseSSLEncryption;
                        eMailConfigurationView.FeedbackEMailAddress = eMailConfigurationWindowManager.FeedbackEMailAddress;

                        ValidationView validationView = EMailServiceManager.MyInstance.SetEMailConfiguration(eMailConfigurationView);
                        HelperClass.ShowValidationViewMessage(this, validationView);
                    }
                }
            }

            this.Cursor = saveCursor;
        }

        /// <summary>
        /// Edits the cash desk preferences without the settings-level choice or the header used by
        /// the other settings dialogs. A null preferences view skips the dialog entirely.
        /// </summary>
        private void ShowCashDeskPreferences()
        {
            Cursor saveCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;

            PreferencesView preferencesView = PreferencesServiceManager.MyInstance.GetPreferences();
            if (preferencesView != null)
            {
                using (PreferencesWindowManager preferencesWindowManager = new PreferencesWindowManager(preferencesView))
                {
                    this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(preferencesWindowManager));
                    if (preferencesWindowManager.DialogResult == DialogResult.OK)
                    {
                        // Only these three preferences are taken from the window. The minute
                        // values are copied with no range check here.
                        preferencesView.CheckOnLineStatusInMinutes = preferencesWindowManager.CheckOnLineStatusInMinutes;
                        preferencesView.DeadlineBeforeProductionInMinutes = preferencesWindowManager.DeadlineBeforeProductionInMinutes;
                        preferencesView.IsDynamicPricing = preferencesWindowManager.IsDynamicPricing;
                        ValidationView validationView = PreferencesServiceManager.MyInstance.SetPreferences(preferencesView);
                        HelperClass.ShowValidationViewMessage(this, validationView);
                    }
                }
            }

            this.Cursor = saveCursor;
        }

        /// <summary>
        /// Affiche la fenêtre de mouvement d'argent correspondant
        /// </summary>
        /// <param name="moneyAction">Action sur l'argent en cours</param>
        private void ShowMoneyWindow(MoneyActionEnum moneyAction)
        {
            // Unlike the settings dialogs, this sets the default cursor while the money window is
            // open and sets the wait cursor on return, without saving or restoring a previous
            // cursor.
            Cursor = Cursors.Default;

            // A null cash desk for the current login means no window is shown and no movement is
            // recorded. Otherwise its Id identifies the desk in the recorded movement.
            ShortView cashDesk = CashDeskServices.LoginServiceManager.MyInstance.GetCashDesk(this._currentContext.Login);
            if (cashDesk != null)
            {
                using (MoneyWindowManager moneyWindowManager = new MoneyWindowManager(this._currentContext, moneyAction))
                {
                    this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(moneyWindowManager));
                    // Nothing is recorded unless the window closes with OK. The type, amount and
                    // comment are all read from it.
                    if (moneyWindowManager.DialogResult == DialogResult.OK)
                    {
                        // The presentation and service layers each define their own
                        // MoneyMovementTypeEnum, so the chosen type is mapped case by case. A
                        // value not listed keeps the default value of the service enum.
                        CashDeskServices.MoneyMovementTypeEnum moneyMovementType = new CashDeskServices.MoneyMovementTypeEnum();
                        switch (moneyWindowManager.MoneyMovementType)
                        {
                            case Torvozo.CashDeskPresentationLayer.MoneyMovementTypeEnum.InPayment:
                                moneyMovementType = CashDeskServices.MoneyMovementTypeEnum.InPayment;
                                break;
                            case Torvozo.CashDeskPresentationLayer.MoneyMovementTypeEnum.OutPayment:
                                moneyMovementType = CashDeskServices.MoneyMovementTypeEnum.OutPayment;
                                break;
                            case Torvozo.CashDeskPresentationLayer.MoneyMovementTypeEnum.OverageCorrection:
                                moneyMovementType = CashDeskServices.MoneyMovementTypeEnum.OverageCorrection;
                                break;
                            case Torvozo.CashDeskPresentationLayer.MoneyMovementTypeEnum.ShortageCorrection:
                                moneyMovementType = CashDeskServices.MoneyMovementTypeEnum.ShortageCorrection;
                                break;
                        }

                        // The timestamp comes from the local clock when OK is confirmed, not when
                        // the window opened.
                        MoneyMovementView moneyMovementView = new MoneyMovementView(cashDesk.Id, DateTime.Now,
                            moneyWindowManager.Amount, moneyMovementType);
                        moneyMovementView.Comment = moneyWindowManager.Comment;

                        // The movement is recorded against the current login and shift, and the
                        // returned ValidationView is shown as is.
                        ValidationView validationView = MoneyServiceManager.MyInstance.AddMoneyMovement(this._currentContext.Login, this._currentContext.Shift, moneyMovementView);
                        HelperClass.ShowValidationViewMessage(this, validationView);
                    }
                }
            }
            Cursor = Cursors.WaitCursor;
        }

        /// <summary>
        /// Forwards a child window manager's request for a secondary window through this manager's
        /// own event. Nested windows therefore reach the same handler as the windows opened here.
        /// </summary>
        private void PaymentWindowManager_SecondaryWindowRequired(object sender, SecondaryWindowEventArgs e)
        {
            this.OnSecondaryWindowRequired(e);
        }

        /// <summary>
        /// Forwards message box requests from a child window manager in the same way.
        /// </summary>
        private void PaymentWindowManager_StandardMessageBoxRequired(object sender, StandardMessageBoxEventArgs e)
        {
            this.OnStandardMessageBoxRequired(e);
        }

        /// <summary>
        /// Resolves each id through two public methods named at run time on serviceManager. The get
        /// method is invoked with (Login, id), and the validate method with the additional
        /// parameters followed by the fetched object. An object is kept only when it is a BaseView
        /// and validation returns a ValidationView whose Value is true, and the result keeps the
        /// order of ids. For example, ids { "A", "", "$NONE$", "B" } where B fails validation give
        /// [A's view, null].
        /// </summary>
        private BaseView[] GetObjectsFromIds(string[] ids,
            Object serviceManager, string getMethodName, string validateObjectMethodName, Object[] validateObjectMethodAdditionalParameters)
        {
            // Null or empty input returns null rather than an empty array. A list in which nothing
            // is kept also returns null.
            if (ids == null || ids.Length == 0)
            {
                return null;
            }
            List<BaseView> objectList = new List<BaseView>(ids.Length);
            foreach (string id in ids)
            {
                // Null or empty ids are skipped and leave no slot in the result.
                if (!String.IsNullOrEmpty(id))
                {
                    // The literal "$NONE$" keeps a null entry in its place. A list made only of
                    // such ids therefore yields a non-empty array of nulls, not null.
                    if (id == "$NONE$")
                    {
                        objectList.Add(null);
                    }
                    else
                    {
                        // Type.GetMethod(string) finds a public method by name and throws
                        // AmbiguousMatchException if the name is overloaded. If no such method
                        // exists, the whole call returns null, discarding any entries already
                        // collected.
                        MethodInfo getMethod = serviceManager.GetType().GetMethod(getMethodName);
                        if (getMethod == null)
                        {
                            return null;
                        }
                        // The get method must accept exactly (login, id), and MethodInfo.Invoke
                        // wraps any exception it throws in a TargetInvocationException. A null
                        // result drops the id without a message.
                        Object getObject = getMethod.Invoke(serviceManager, new Object[] { this._currentContext.Login, id });
                        if (getObject != null)
                        {
                            // on pourrait se contenter du getObject en regardant l'état. 
                            // Mais on préfére s'acquitter du droit de validité

                            MethodInfo validationObjectMethod = serviceManager.GetType().GetMethod(validateObjectMethodName);
                            if (validationObjectMethod == null)
                            {
                                return null;
                            }
                            // parameter list
                            ArrayList parameterList = new ArrayList(validateObjectMethodAdditionalParameters);
                            // The fetched object goes last, after the additional parameters. With
                            // GetObjectsArray's arguments, the validate method is called as
                            // (Login, Shift, Transaction, ProductOperation, object). The
                            // additional-parameter array must not be null, because the ArrayList
                            // constructor throws ArgumentNullException for a null collection.
                            parameterList.Add(getObject);
                            Object validationResult = validationObjectMethod.Invoke(serviceManager, parameterList.ToArray());
                            if (getObject is BaseView)
                            {
                                // Any other return type, or a Value of false, drops the object
                                // without a message.
                                if (validationResult is ValidationView && ((ValidationView)validationResult).Value)
                                {
                                    objectList.Add((BaseView)getObject);
                                }
                            }

                        }
                    }
                }
            }
            // objectList is never null here. The Count test is the one that matters: it turns an
            // empty list into a null result.
            if (objectList != null && objectList.Count > 0)
            {
                return objectList.ToArray();
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Returns the views an action pad action works on. With reference ids, it resolves or
        /// filters those ids; without them, it returns the full list the service offers for the
        /// action. Depending on the branch, callers get null, a subset or the whole list.
        /// </summary>
        private BaseView[] GetObjectsArray(ActionInfoView actionInfo)
        {
            // A null or empty ReferenceIds array selects the full-list branch below.
            if (actionInfo.ReferenceIds != null && actionInfo.ReferenceIds.Length > 0)
            {
                // 
                // on ne prend en compte que les objets qui on passé la validation ('Value' à 'true')
                // 
                Object serviceManager = null;
                string getMethodName = null;
                string validateObjectMethodName = null;
                Object[] validateObjectMethodAdditionalParameters = null;
                // Customer, catalog and product actions only pick the service singleton and the
                // get/validate method names that are passed to GetObjectsFromIds. Category actions
                // filter and return directly from their case.
                switch (actionInfo.Action)
                {
                    case ActionPadActionEnum.SetB2BCustomer:
                    case ActionPadActionEnum.QuickB2BCustomerSelection:
                        serviceManager = B2BCustomerServiceManager.MyInstance;
                        // These names are resolved by reflection, so renaming the service methods
                        // breaks the lookup at run time rather than at compile time.
                        getMethodName = "GetB2BCustomer";
                        validateObjectMethodName = "ValidateB2BCustomer";
                        validateObjectMethodAdditionalParameters = new Object[] { this._currentContext.Login, this._currentContext.Shift, this._currentContext.Transaction, this._currentContext.ProductOperation };
                        break;
                    case ActionPadActionEnum.Set_B2CCustomer:
                    case ActionPadActionEnum.QuickB2CCustomerSelection:
                        serviceManager = B2CCustomerServiceManager.MyInstance;
                        getMethodName = "GetB2CCustomer";
                        validateObjectMethodName = "ValidateB2CCustomer";
                        validateObjectMethodAdditionalParameters = new Object[] { this._currentContext.Login, this._currentContext.Shift, this._currentContext.Transaction, this._currentContext.ProductOperation };
                        break;
                    case ActionPadActionEnum.SetCatalog:
                    case ActionPadActionEnum.QuickCatalogSelection:
                        serviceManager = ProductOperationServiceManager.MyInstance;
                        getMethodName = "GetCatalog";
                        validateObjectMethodName = "ValidateCatalog";
                        validateObjectMethodAdditionalParameters = new Object[] { this._currentContext.Login, this._currentContext.Shift, this._currentContext.Transaction, this._currentContext.ProductOperation };
                        break;
                    case ActionPadActionEnum.QuickPriceCategorySelection:
                        // Categories are not validated one by one. The full list from the service
                        // is read and each category is kept where an id matches it.
                        PriceCategoryView[] priceCategories = ProductOperationServiceManager.MyInstance.GetPriceCategories(this._currentContext.Login, this._currentContext.Shift, this._currentContext.Transaction, this._currentContext.ProductOperation);
                        if (priceCategories == null)
                        {
                            return null;
                        }
                        // The result keeps the service's order, not the order of ReferenceIds, and
                        // an id that matches nothing is ignored. The break stops at the first
                        // matching id, so a repeated id adds a category once. For example,
                        // categories [P1, P2, P3] with ids { "P3", "P1", "X" } give [P1, P3].
                        // Unlike the full-list branch, disabled price categories are not removed
                        // here.
                        List<PriceCategoryView> cleanedPriceCategories = new List<PriceCategoryView>();
                        foreach (PriceCategoryView o in priceCategories)
                        {
                            foreach (string id in actionInfo.ReferenceIds)
                            {
                                if (o.Id == id)
                                {
                                    cleanedPriceCategories.Add(o);
                                    break;
                                }
                            }
                        }
                        // If no id matches, this returns an empty array, whereas GetObjectsFromIds
                        // returns null when nothing is kept.
                        return cleanedPriceCategories.ToArray();
                    case ActionPadActionEnum.QuickProductCategorySelection:
                        ProductCategoryView[] productCategories = ProductOperationServiceManager.MyInstance.GetProductCategories(
                            this._currentContext.Login, this._currentContext.Shift, this._currentContext.Transaction, this._currentContext.ProductOperation);
                        if (productCategories == null)
                        {
                            return null;
                        }
                        // Same id filtering as for price categories: the service order is kept and
                        // unmatched ids are ignored.
                        List<ProductCategoryView> cleanedProductCategories = new List<ProductCategoryView>();
                        foreach (ProductCategoryView o in productCategories)
                        {
                            foreach (string id in actionInfo.ReferenceIds)
                            {
                                if (o.Id == id)
                                {
                                    cleanedProductCategories.Add(o);
                                    break;
                                }
                            }
                        }
                        return cleanedProductCategories.ToArray();
                    case ActionPadActionEnum.QuickConsumerCategorySelection:
                        ConsumerCategoryView[] consumerCategories = ProductOperationServiceManager.MyInstance.GetConsumerCategories(
                            this._currentContext.Login, this._currentContext.Shift, this._currentContext.Transaction, this._currentContext.ProductOperation);
                        if (consumerCategories == null)
                        {
                            return null;
                        }
                        List<ConsumerCategoryView> cleanedConsumerCategories = new List<ConsumerCategoryView>();
                        foreach (ConsumerCategoryView o in consumerCategories)
                        {
                            foreach (string id in actionInfo.ReferenceIds)
                            {
                                if (o.Id == id)
                                {
                                    cleanedConsumerCategories.Add(o);
                                    break;
                                }
                            }
                        }
                        return cleanedConsumerCategories.ToArray();
                    case ActionPadActionEnum.QuickValidityCategorySelection:
                        ValidityCategoryView[] validityCategories = ProductOperationServiceManager.MyInstance.GetValidityCategories(
                            this._currentContext.Login, this._currentContext.Shift, this._currentContext.Transaction, this._currentContext.ProductOperation);
                        if (validityCategories == null)
                        {
                            return null;
                        }
                        List<ValidityCategoryView> cleanedValidityCategories = new List<ValidityCategoryView>();
                        foreach (ValidityCategoryView o in validityCategories)
                        {
                            foreach (string id in actionInfo.ReferenceIds)
                            {
                                if (o.Id == id)
                                {
                                    cleanedValidityCategories.Add(o);
                                    break;
                                }
                            }
                        }
                        return cleanedValidityCategories.ToArray();
                    // Plain product selection and each assistant action listed here resolve ids
                    // through the same get/validate product pair. The product type filter used in
                    // the full-list branch plays no part when ids are given.
                    case ActionPadActionEnum.SetProduct:
                    case ActionPadActionEnum.QuickProductSelection:
                    case ActionPadActionEnum.QuickAssistantAddContentSelection:
                    case ActionPadActionEnum.QuickAssistantAddContentParkingSelection:
                    case ActionPadActionEnum.QuickAssistantSetPaymentSelection:
                    case ActionPadActionEnum.QuickAssistantSetPaymentParkingSelection:
                    case ActionPadActionEnum.QuickAssistantSetReturnMediumSelection:
                    case ActionPadActionEnum.QuickAssistantSetReturnMediumParkingSelection:
                    case ActionPadActionEnum.QuickAssistantSetExtensionSelection:
                    case ActionPadActionEnum.QuickAssistantSetExtensionParkingSelection:
                        serviceManager = ProductOperationServiceManager.MyInstance;
                        getMethodName = "GetProduct";
                        validateObjectMethodName = "ValidateProduct";
                        validateObjectMethodAdditionalParameters = new Object[] { this._currentContext.Login, this._currentContext.Shift, this._currentContext.Transaction, this._currentContext.ProductOperation };
                        break;
                    default:
                        break;
                }
                //
                // on récupère la liste en utilisant les différentes méthodes existantes pour récupérer un objet à partir d'un id. Ainsi, on 
                // se sert de la prise en compte du fait que la méthode GetXXX peut retourner null si la validation de l'objet en entrée échoue
                // 
                return GetObjectsFromIds(actionInfo.ReferenceIds, serviceManager, getMethodName,
                    validateObjectMethodName, validateObjectMethodAdditionalParameters);
            }
            else
            {
                // Without reference ids, each listed action returns the service's list for the
                // current context. Only price categories are filtered afterwards.
                switch (actionInfo.Action)
                {
                    case ActionPadActionEnum.SetB2BCustomer:
                    case ActionPadActionEnum.QuickB2BCustomerSelection:
                        return B2BCustomerServiceManager.MyInstance.GetB2BCustomers(this._currentContext.Login, this._currentContext.Shift, this._currentContext.Transaction, this._currentContext.ProductOperation);
                    case ActionPadActionEnum.Set_B2CCustomer:
                    case ActionPadActionEnum.QuickB2CCustomerSelection:
                        return B2CCustomerServiceManager.MyInstance.GetB2CCustomers(this._currentContext.Login, this._currentContext.Shift, this._currentContext.Transaction, this._currentContext.ProductOperation);
                    case ActionPadActionEnum.SetCatalog:
                    case ActionPadActionEnum.QuickCatalogSelection:
                        return ProductOperationServiceManager.MyInstance.GetCatalogs(this._currentContext.Login, this._currentContext.Shift, this._currentContext.Transaction, this._currentContext.ProductOperation);
                    case ActionPadActionEnum.QuickPriceCategorySelection:
                        PriceCategoryView[] priceCategories = ProductOperationServiceManager.MyInstance.GetPriceCategories(
                            this._currentContext.Login, this._currentContext.Shift, this._currentContext.Transaction, this._currentContext.ProductOperation);
                        // Null entries and disabled price categories are dropped. A null list from
                        // the service is returned as null.
                        if (priceCategories != null)
                        {
                            List<PriceCategoryView> priceCategoriesList = new List<PriceCategoryView>(priceCategories.Length);
                            foreach (PriceCategoryView priceCategory in priceCategories)
                            {
                                if (priceCategory != null && priceCategory.Enabled)
                                {
                                    priceCategoriesList.Add(priceCategory);
                                }
                            }
                            priceCategories = priceCategoriesList.ToArray();
                        }
                        return priceCategories;
                    case ActionPadActionEnum.QuickProductCategorySelection:
                        return ProductOperationServiceManager.MyInstance.GetProductCategories(this._currentContext.Login, this._currentContext.Shift, this._currentContext.Transaction, this._currentContext.ProductOperation);
                    case ActionPadActionEnum.QuickConsumerCategorySelection:
                        return ProductOperationServiceManager.MyInstance.GetConsumerCategories(this._currentContext.Login, this._currentContext.Shift, this._currentContext.Transaction, this._currentContext.ProductOperation);
                    case ActionPadActionEnum.QuickValidityCategorySelection:
                        return ProductOperationServiceManager.MyInstance.GetValidityCategories(this._currentContext.Login, this._currentContext.Shift, this._currentContext.Transaction, this._currentContext.ProductOperation);
                    case ActionPadActionEnum.SetProduct:
                    case ActionPadActionEnum.QuickProductSelection:
                        return ProductOperationServiceManager.MyInstance.GetProducts(this._currentContext.Login, this._currentContext.Shift, this._currentContext.Transaction, this._currentContext.ProductOperation);
                    case ActionPadActionEnum.QuickAssistantAddContentSelection:
                    case ActionPadActionEnum.QuickAssistantAddContentParkingSelection:
                    case ActionPadActionEnum.QuickAssistantSetPaymentSelection:
                    case ActionPadActionEnum.QuickAssistantSetPaymentParkingSelection:
                    case ActionPadActionEnum.QuickAssistantSetReturnMediumSelection:
                    case ActionPadActionEnum.QuickAssistantSetReturnMediumParkingSelection:
                    case ActionPadActionEnum.QuickAssistantSetExtensionSelection:
                    case ActionPadActionEnum.QuickAssistantSetExtensionParkingSelection:
                        // 
                        // ne doit se produire que dans le cas d'un assistant pour la recherche parking ou pour un assistant pour les livres/tickets !
                        // 
                        ProductTypeFilterEnum filter = new ProductTypeFilterEnum();
                        // The two AddContent actions match no case here and keep the default value
                        // of ProductTypeFilterEnum, which GetProductsFromCategories then receives
                        // like any other filter.
                        switch (actionInfo.Action)
                        {
                            case ActionPadActionEnum.QuickAssistantSetPaymentSelection:
                            case ActionPadActionEnum.QuickAssistantSetPaymentParkingSelection:
                                filter = ProductTypeFilterEnum.Payment;
                                break;
                            case ActionPadActionEnum.QuickAssistantSetReturnMediumSelection:
                            case ActionPadActionEnum.QuickAssistantSetReturnMediumParkingSelection:
                                filter = ProductTypeFilterEnum.ReturnMedium;
                                break;
                            case ActionPadActionEnum.QuickAssistantSetExtensionSelection:
                            case ActionPadActionEnum.QuickAssistantSetExtensionParkingSelection:
                                filter = ProductTypeFilterEnum.Extension;
                                break;
                        }
                        // Assistant actions read products by category with the filter, while
                        // SetProduct and QuickProductSelection above use GetProducts.
                        return ProductOperationServiceManager.MyInstance.GetProductsFromCategories(this._currentContext.Login, this._currentContext.Shift, this._currentContext.Transaction, this._currentContext.ProductOperation, filter);
                }
            }
            // Reached only when ReferenceIds is null or empty and the action matches no case in
            // the switch above.
            return null;
        }

        #endregion
    }
}
