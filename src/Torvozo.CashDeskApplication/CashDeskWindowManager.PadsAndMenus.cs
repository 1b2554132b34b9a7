/*
 * Implements the cash desk window's exit and shift-closing flow, quantity entry from the numeric
 * money pad, and the handlers behind the tools and administration menu items. Most handlers follow
 * one pattern: show the wait cursor, read a view from a singleton service manager, open a
 * secondary window through OnSecondaryWindowRequired, and on DialogResult.OK write the edited view
 * back and report the returned ValidationView through HelperClass.ShowValidationViewMessage. State
 * is shared through _currentContext (login, shift, transaction and current product operation) and
 * the flags _withQuantityConcat, _haveToEmptyOperationsToShow and ApplicationMustRestart. Setting
 * ApplicationMustRestart before OnCloseWindowRequired makes FinishProcess skip its exit-choice
 * dialog and treat the close as a plain exit.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Mail;
using System.Windows.Forms;

using Torvozo.PresentationLayer;
using Torvozo.Application;
using Torvozo.CashDeskServices;
using Torvozo.Helpers;
using Torvozo.CRMApplication;
using Torvozo.Services;
using Torvozo.Internationalization;

using TorvoZo.Resources.CashDeskServices;
using TorvoZo.Windows.Forms;

using Torvozo.CashDeskPresentationLayer;
using LoginServiceManager = Torvozo.CashDeskServices.LoginServiceManager;
using LoginView = Torvozo.CashDeskServices.LoginView;

namespace Torvozo.CashDeskApplication
{
    /// <summary>
    /// Handles the activities/user commands related to cash desk windows.
    /// </summary>
    internal partial class CashDeskWindowManager
        : Torvozo.CashDeskPresentationLayer.CashDeskWindowManager
    {
        #region TOP_ROW

        /// <summary>
        /// Decides whether the window may close: true lets the application exit, false keeps it
        /// open. The checks run in a fixed order: issuing done, logout allowed, autologon shortcut,
        /// then the user's choice of lock, close shift and exit, plain exit or cancel.
        /// </summary>
        public override bool FinishProcess()
        {
            // Pending issuing blocks every exit path, including autologon and restart, because
            // this check comes first.
            if (!IssuingManager.IsIssuingDone())
            {
                HelperClass.ShowValidationViewMessage(this, new ValidationView(false, FindMessage(LocalizationEnum.IssuingMustBeDone)));
                return false;
            }

            // The validation message is shown whatever its outcome; only an explicit false Value
            // stops the exit, so a null view counts as success.
            ValidationView validationView = LogoutServiceManager.MyInstance.ValidateLogout(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
            HelperClass.ShowValidationViewMessage(this, validationView);
            if (validationView != null
                && !validationView.Value)
            {
                return false;
            }

            // In autologon mode the exit is allowed without asking anything and without closing
            // the shift.
            if (_currentContext.Login.LoginMode == LoginModeEnum.Autologon)
            {
                return true;
            }

            // Each button carries a distinct identifier; the user's answer is matched on
            // RelatedObject, so these four identifiers must stay different from one another.
            OneToOneRelationStruct lockApplicationButton = new OneToOneRelationStruct("cmdBreak", FindMessage(LocalizationEnum.LockApplicationButtonLabel));
            OneToOneRelationStruct saveExitButton = new OneToOneRelationStruct("cmdSaveExit", FindMessage(LocalizationEnum.SaveExitButtonLabel));
            OneToOneRelationStruct exitButton = new OneToOneRelationStruct("cmdExit", FindMessage(LocalizationEnum.ExitButtonLabel));
            OneToOneRelationStruct cancelButton = new OneToOneRelationStruct("cmdCancel", FindMessage(LocalizationEnum.CancelButtonLabel));

            // Preset to the exit button so that when ApplicationMustRestart is set no dialog
            // appears and the method falls through to the plain-exit branch, returning true.
            OneToOneRelationStruct messageBoxResult = exitButton;
            if (!ApplicationMustRestart)
            {
                List<OneToOneRelationStruct> exitButtons = new List<OneToOneRelationStruct>();


                // The lock button is offered only when the login holds the LockWorkstation right;
                // a null view counts as no right.
                validationView = LoginServiceManager.MyInstance.GetLoginRight(_currentContext.Login, LoginFunctionEnum.LockWorkstation);
                if (validationView != null
                    && validationView.Value)
                {
                    exitButtons.Add(lockApplicationButton);
                }


                // The save-and-exit button is offered only when the shift can be closed right now.
                validationView = ShiftServiceManager.MyInstance.ValidateCloseShift(_currentContext.Login, _currentContext.Shift);
                if (validationView != null
                    && validationView.Value)
                {
                    exitButtons.Add(saveExitButton);
                }

                exitButtons.Add(exitButton);
                exitButtons.Add(cancelButton);
                // Exit and cancel are always offered, after the optional lock and save buttons;
                // cancelButton is also passed as the last argument, and a cancel answer falls to
                // the final else branch.
                messageBoxResult = HelperClass.ShowQuestionMessageBox(this, FindMessage(LocalizationEnum.ShiftExitMessageQuestion)
                    , string.Empty
                    , exitButtons
                    , cancelButton);
            }

            // Save-and-exit closes the shift before leaving: choose an accounting date, confirm,
            // store the date, close the shift, then return true.
            if (messageBoxResult.RelatedObject == saveExitButton.RelatedObject)
            {
                // Today is used when the user may not change the accounting date, so the selection
                // window is skipped.
                DateTime accountingDateSelected = DateTime.Today;
                validationView = ShiftServiceManager.MyInstance.GetShiftRight(_currentContext.Login, _currentContext.Shift, ShiftFunctionEnum.ChangeAccountingDate);
                // Unlike the button checks above, a null view here counts as permission, so the
                // date selection window is shown.
                if (validationView == null ||
                    validationView.Value)
                {
                    using (AccountingDateSelectionWindowManager accountingDateSelectionWindowManager =
                        new AccountingDateSelectionWindowManager(_currentContext.Login, _currentContext.Shift, true))
                    {
                        this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(accountingDateSelectionWindowManager, null));
                        // Cancelling the date selection aborts the whole exit, not just the date
                        // choice.
                        if (accountingDateSelectionWindowManager.DialogResult == DialogResult.Cancel)
                        {
                            return false;
                        }
                        accountingDateSelected = accountingDateSelectionWindowManager.SelectedDateTime;
                    }
                }


                OneToOneRelationStruct yesButton = new OneToOneRelationStruct("cmdCloseShiftYes", FindMessage(LocalizationEnum.ShiftClosingButtonYes));
                OneToOneRelationStruct noButton = new OneToOneRelationStruct("cmdCloseShiftNo", FindMessage(LocalizationEnum.ShiftClosingButtonNo));
                List<OneToOneRelationStruct> yesNoButtons = new List<OneToOneRelationStruct>();
                yesNoButtons.Add(yesButton);
                yesNoButtons.Add(noButton);

                // The confirmation title joins the valid dates, for example "<open label>: <open
                // date> - <accounting label>: <accounting date>"; when the open date is MinValue
                // or MaxValue only the accounting part is shown, with no leading separator.
                string title = string.Empty;

                if (_currentContext.Shift.OpenDate > DateTime.MinValue
                    && _currentContext.Shift.OpenDate < DateTime.MaxValue)
                {
                    title = FindMessage(LocalizationEnum.ShiftClosingHeaderOpenDate) + LocalizedText.Colon + " " + _currentContext.Shift.OpenDate.ToShortDateString();
                }

                if (accountingDateSelected > DateTime.MinValue
                    && accountingDateSelected < DateTime.MaxValue)
                {
                    title += !string.IsNullOrEmpty(title) ? " - " : string.Empty;
                    title += FindMessage(LocalizationEnum.ShiftClosingHeaderAccountingDate) + LocalizedText.Colon + " " + accountingDateSelected.ToShortDateString();
                }

                // The question passes noButton as its last argument, and a no answer returns false
                // with the shift untouched.
                OneToOneRelationStruct yesNoResult = HelperClass.ShowQuestionMessageBox(this, FindMessage(LocalizationEnum.ShiftClosingMessageQuestion), title, yesNoButtons, noButton);

                if (yesNoResult.RelatedObject == noButton.RelatedObject)
                {
                    return false;
                }

                // The accounting date is stored before CloseShift so the shift closes under the
                // chosen date; a failure here returns before the shift is closed.
                validationView = ShiftServiceManager.MyInstance.SetShiftAccountingDate(_currentContext.Login, _currentContext.Shift, accountingDateSelected);
                HelperClass.ShowValidationViewMessage(this, validationView);
                if (validationView != null
                    && !validationView.Value)
                {
                    return false;
                }


                validationView = ShiftServiceManager.MyInstance.CloseShift(_currentContext.Login, _currentContext.Shift, false);
                HelperClass.ShowValidationViewMessage(this, validationView);
                if (validationView != null
                    && !validationView.Value)
                {
                    return false;
                }

                // The follow-up timer handler is detached once the shift is closed, so
                // tmrFollowUp_Tick no longer runs for this window.
                if (tmrFollowUp != null)
                {
                    tmrFollowUp.Tick -= new EventHandler(tmrFollowUp_Tick);
                }

                // Show message box to inform user that process has been successfully executed
                this.OnStandardMessageBoxRequired(new StandardMessageBoxEventArgs(FindMessage(LocalizationEnum.ShiftClosingSuccess), ApplicationServiceManager.MyInstance.GetApplicationTitle(), StandardMessageBoxButtons.OK, StandardMessageBoxIcon.Information));

                return true;
            }
            else if (messageBoxResult.RelatedObject == exitButton.RelatedObject)
            {
                return true;
            }
            else if (messageBoxResult.RelatedObject == lockApplicationButton.RelatedObject)
            {
                // Locking keeps the application running, so the window must not close.
                RunLockApplication();
                return false;
            }
            else
            {
                // Cancel, or any answer not matched above, keeps the window open.
                return false;
            }
        }

        #endregion

        #region MONEY_PAD

        /// <summary>
        /// Edits the current product operation's quantity from digit keys; other keys are ignored.
        /// </summary>
        public override void ProcessKeyPress(KeyPressEventArgs e)
        {
            if (HelperClass.IsOKForNumbers(e.KeyChar))
            {
                // No operation, or a quantity of int.MinValue, means there is nothing to edit, so
                // the key is dropped.
                if (_currentContext.ProductOperation == null
                    || _currentContext.ProductOperation.Quantity == int.MinValue)
                {
                    // Quantitay filter has been displayed. User has to press valid button.
                    return;
                }

                // Get available quantities.
                NumericAttributeTypeView numericAttributeTypeView = ProductOperationServiceManager.MyInstance.GetQuantityFilter(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
                // A ListFilter restriction means the quantity comes from a fixed list, so typed
                // digits are ignored.
                if (numericAttributeTypeView != null
                    && numericAttributeTypeView.AttributeValueRestrictions == AttributeValueRestrictionsEnum.ListFilter)
                {
                    // Quantity can not be changed.
                    return;
                }

                // Builds the new quantity text from the current quantity and the key;
                // _withQuantityConcat is set after an accepted non-zero entry and cleared after a
                // reset to zero.
                string result = HelperClass.HandleCharForNumbers(e.KeyChar
                    , _currentContext.ProductOperation.Quantity.ToString()
                    , true
                    , _withQuantityConcat
                    , 4
                    , 0);

                // An empty result is treated as "0", which leads to the reset branch below.
                if (result == null
                    || result.Length == 0)
                {
                    result = "0";
                }

                int numResult = int.Parse(result);

                // An unchanged value returns early, except 1. For example, with quantity 1 and the
                // key 1, processing continues, ClearTransaction runs and _withQuantityConcat
                // becomes true without a change notification.
                if (numResult != 1 && numResult == _currentContext.ProductOperation.Quantity)
                {
                    return;
                }

                // Zero does not set a quantity of zero: it restores the preferred quantity and
                // clears _withQuantityConcat.
                if (numResult == 0)
                {
                    ClearTransaction();
                    int oldQuantity = _currentContext.ProductOperation.Quantity;
                    UpdateContextWithPreferredData(PreferredDataEnum.Quantity);
                    _withQuantityConcat = false;
                    // The notification and price update run only when the preferred quantity
                    // actually differs from the old one.
                    if (_currentContext.ProductOperation.Quantity != oldQuantity)
                    {
                        this.OnPropertyChanged(new PropertyChangedEventArgs("CurrentOperationQuantity"));
                        UpdateCurrentOperationPrices();
                    }
                }
                else
                {
                    // Without a filter any value is accepted; with one, the bounds are inclusive.
                    // For example, with MinValue 1 and MaxValue 10, typing 12 is silently ignored
                    // and the quantity stays as it was.
                    if (numericAttributeTypeView == null
                        || (numericAttributeTypeView != null
                        && numResult >= numericAttributeTypeView.MinValue
                        && numResult <= numericAttributeTypeView.MaxValue))
                    {
                        ClearTransaction();
                        _withQuantityConcat = true;
                        // The context is written, the quantity property is raised and prices are
                        // recomputed only on an actual change.
                        if (_currentContext.ProductOperation.Quantity != numResult)
                        {
                            _currentContext.ProductOperation.Quantity = numResult;
                            this.OnPropertyChanged(new PropertyChangedEventArgs("CurrentOperationQuantity"));
                            UpdateCurrentOperationPrices();
                        }
                    }
                }
            }
        }

        #endregion

        /// <summary>
        /// Runs its refresh at most once per setting of _haveToEmptyOperationsToShow; the flag is
        /// cleared first, then the operations list, action pad and unsecured data carrier text are
        /// refreshed from the transaction.
        /// </summary>
        private void ClearTransaction()
        {
            if (_haveToEmptyOperationsToShow)
            {
                _haveToEmptyOperationsToShow = false;
                UpdateOperationsToShowWithTransactionData();
                UpdateActionPad();
                UpdateUnsecuredDataCarrier(string.Empty);
            }
        }

        #region ACTIONS

        #region Utilitaires

        /// <summary>
        /// Opens the file or program at path, reusing a running instance when possible. A probe
        /// process is started to learn its process name and main window title, then closed and
        /// killed. A responding process with the same name and title is then brought to the
        /// foreground; if none is found, path is started again normally.
        /// </summary>
        private void LaunchApplicationWithPath(string path)
        {
            try
            {
                string processName = null;
                string machineName = null;
                string mainWindowTitle = null;

                using (Process processStart = new Process())
                {
                    processStart.StartInfo.FileName = path;
                    // The working directory is the folder that contains path.
                    processStart.StartInfo.WorkingDirectory = Path.GetDirectoryName(path);
                    processStart.StartInfo.UseShellExecute = true;
                    processStart.StartInfo.CreateNoWindow = true;
                    processStart.StartInfo.WindowStyle = ProcessWindowStyle.Minimized;
                    processStart.Start();

                    // Waits up to 500 ms so the probe's main window title can be read.
                    processStart.WaitForInputIdle(500);

                    processName = processStart.ProcessName;
                    machineName = processStart.MachineName;
                    mainWindowTitle = processStart.MainWindowTitle;
                    processStart.CloseMainWindow();

                    processStart.WaitForInputIdle(500);

                    try
                    {
                        // Kill failures, for example when the probe has already exited after
                        // CloseMainWindow, are ignored.
                        processStart.Kill();
                    }
                    catch
                    {
                        // Ignore
                    }
                }

                // Without a name or a title there is nothing to match, so path is simply started.
                if (string.IsNullOrEmpty(processName) || string.IsNullOrEmpty(mainWindowTitle))
                {
                    Process.Start(path);
                    return;
                }

                Process[] possibleProcesses = Process.GetProcessesByName(processName, machineName);
                if (possibleProcesses.Length == 0)
                {
                    Process.Start(path);
                    return;
                }

                Process processRestored = null;
                // The first candidate that is alive, responding and whose title matches
                // case-insensitively is chosen.
                foreach (Process possibleProcess in possibleProcesses)
                {
                    if (!possibleProcess.HasExited
                        && possibleProcess.Responding
                        && possibleProcess.MainWindowTitle.Equals(mainWindowTitle, StringComparison.InvariantCultureIgnoreCase))
                    {
                        processRestored = possibleProcess;
                        break;
                    }
                }

                if (processRestored == null)
                {
                    Process.Start(path);
                    return;
                }

                IntPtr intPtrMainWindow = IntPtr.Zero;

                // Polls for the main window handle up to 1000 times, refreshing and waiting up to
                // 2000 ms per try, and stops as soon as a handle is found.
                for (int retry = 0; intPtrMainWindow == IntPtr.Zero && retry < 1000; retry++)
                {
                    processRestored.Refresh();
                    processRestored.WaitForInputIdle(2000);
                    intPtrMainWindow = processRestored.MainWindowHandle;
                }

                // As a last resort, the window is looked up by its title.
                if (intPtrMainWindow == IntPtr.Zero)
                {
                    intPtrMainWindow = FindWindow(null, processRestored.MainWindowTitle);
                }

                if (intPtrMainWindow != IntPtr.Zero)
                {
                    // A minimized window is restored before it is brought to the foreground.
                    if (IsIconic(intPtrMainWindow))
                    {
                        ShowWindowAsync(intPtrMainWindow, SW_RESTORE);
                    }
                    SetForegroundWindow(intPtrMainWindow);
                }
            }
            catch (Exception ex)
            {
                // Every failure is only traced, so the menu command never throws to its caller.
                TraceHelper.WriteException(ex);
            }
        }

        #endregion

        #region ToolsMenuStrip

        /// <summary>
        /// Opens an e-mail window preset from the stored e-mail configuration; the cursor is
        /// restored on every path.
        /// </summary>
        private void MailTo()
        {
            Cursor currentCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;
            EMailConfigurationView eMailConfigurationView = EMailServiceManager.MyInstance.GetEMailConfiguration();
            ValidationView validationView = HelperClass.ValidateEMailConfiguration(eMailConfigurationView);
            // An invalid configuration is reported and no window is opened.
            if (validationView != null
                && !validationView.Value)
            {
                HelperClass.ShowValidationViewMessage(this, validationView);
                this.Cursor = currentCursor;
                return;
            }

            // With a null configuration and no validation failure, nothing is shown.
            if (eMailConfigurationView != null)
            {
                EMailWindowManager emailWindowManager = new EMailWindowManager();

                // Set smtp client
                if (!string.IsNullOrEmpty(eMailConfigurationView.SMTPServerAddress))
                {
                    emailWindowManager.EMail.SmtpClient.Host = eMailConfigurationView.SMTPServerAddress;
                    // A port of 0 builds the SmtpClient with the host alone, so the SmtpClient
                    // default port applies; otherwise the configured port is used.
                    if (eMailConfigurationView.SMTPPortNumber == 0)
                    {
                        emailWindowManager.EMail.SmtpClient = new SmtpClient(eMailConfigurationView.SMTPServerAddress);
                    }
                    else
                    {
                        emailWindowManager.EMail.SmtpClient = new SmtpClient(eMailConfigurationView.SMTPServerAddress, eMailConfigurationView.SMTPPortNumber);
                    }
                }

                // Without a configured login, the current user's default network credentials are
                // used.
                if (string.IsNullOrEmpty(eMailConfigurationView.Login))
                {
                    emailWindowManager.EMail.SmtpClient.Credentials = CredentialCache.DefaultNetworkCredentials;
                }
                else
                {
                    emailWindowManager.EMail.SmtpClient.Credentials = new NetworkCredential(eMailConfigurationView.Login, eMailConfigurationView.Password);
                }

                // Mail goes out over the network, with SSL taken from the configuration.
                emailWindowManager.EMail.SmtpClient.DeliveryMethod = SmtpDeliveryMethod.Network;
                emailWindowManager.EMail.SmtpClient.EnableSsl = eMailConfigurationView.UseSSLEncryption;

                // Set message
                emailWindowManager.EMail.AddressFromEnabled = string.IsNullOrEmpty(eMailConfigurationView.ShipperAddress);
                // The sender field is editable only when no shipper address is configured, or when
                // the configured one is rejected with a FormatException.
                try
                {
                    emailWindowManager.EMail.AddressFrom = eMailConfigurationView.ShipperAddress;
                }
                catch (FormatException)
                {
                    emailWindowManager.EMail.AddressFromEnabled = true;
                }

                // The recipient field follows the same rule: it is prefilled from the feedback
                // address and becomes editable when that address is empty or rejected.
                emailWindowManager.EMail.AddressesToEnabled = string.IsNullOrEmpty(eMailConfigurationView.FeedbackEMailAddress);
                if (!string.IsNullOrEmpty(eMailConfigurationView.FeedbackEMailAddress))
                {
                    try
                    {
                        emailWindowManager.EMail.AddAddressTo(eMailConfigurationView.FeedbackEMailAddress);
                    }
                    catch (FormatException)
                    {
                        emailWindowManager.EMail.AddressesToEnabled = true;
                    }
                }

                emailWindowManager.EMail.Subject = FindMessage(LocalizationEnum.FeedbackSubject);
                // CC, BCC and attachments are hidden, leaving sender, recipients, subject and
                // body.
                emailWindowManager.EMail.AddressesCCVisible = false;
                emailWindowManager.EMail.AddressesBCCVisible = false;
                emailWindowManager.EMail.AttachmentsVisible = false;

                // The touch screen setting is passed on so the e-mail window uses the same input
                // mode.
                emailWindowManager.UseTouchScreenExtension = this.UseTouchScreenExtension;
                this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(emailWindowManager, null));
            }

            this.Cursor = currentCursor;
        }

        /// <summary>
        /// Lets the user edit the variable text printed on tickets and saves it through
        /// IssuingServiceManager.
        /// </summary>
        private void PrintVariableTextOnTicket()
        {
            Cursor currentCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;

            MultilineStringAttributeTypeView multiLineStringAttributeTypeView = IssuingServiceManager.MyInstance.GetIssuingVariableText();

            // The control manager, the control and the window are disposed in reverse order of
            // creation by the nested using blocks.
            using (IMultilineStringDataControlManager multilineStringDataControlManager = HelperClass.GetMultilineStringAttributeTypeViewControlManager(multiLineStringAttributeTypeView))
            {
                using (ControlMultilineStringData controlMultilineStringData = new ControlMultilineStringData(multilineStringDataControlManager))
                {
                    using (SecondaryWindowManager secondaryWindowManager = new SecondaryWindowManager()
                    {
                        TitleIcon = ResourceAccessor.MyInstance.GetIcon("TorvoZo.Resources.CashDeskServices.Actions.Ticket-Configuration"),
                        DefinitionImage = ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Actions.Ticket-Configuration", 32, 32),
                        DefinitionText =  FindMessage(LocalizationEnum.GlossaryDefinitionForVariableText),
                        TitleText = FindMessage(LocalizationEnum.SingularTextForVariableText),
                        Size = PresentationLayerHelper.cSecondaryWindowBigSize,
                        ControlHeader = HelperClass.FormatLocalConfigurationHeader()
                    })
                    {
                        SecondaryWindowEventArgs secondaryWindowEventArgs = new SecondaryWindowEventArgs(secondaryWindowManager, controlMultilineStringData);
                        this.OnSecondaryWindowRequired(secondaryWindowEventArgs);
                        // The icon and bitmap were created for this window, so they are disposed
                        // once it has closed.
                        secondaryWindowManager.TitleIcon.Dispose();
                        secondaryWindowManager.DefinitionImage.Dispose();

                        // Any result other than OK discards the edit, restores the cursor and
                        // saves nothing.
                        if (secondaryWindowManager.DialogResult != DialogResult.OK)
                        {
                            this.Cursor = currentCursor;
                            return;
                        }
                    }
                    if (controlMultilineStringData != null 
                        && multilineStringDataControlManager != null)
                    {
                        // The edited text becomes the view's DefaultValue, which is what
                        // SetIssuingVariableText receives.
                        multiLineStringAttributeTypeView.DefaultValue = multilineStringDataControlManager.Value;
                    }

                    ValidationView validationView = IssuingServiceManager.MyInstance.SetIssuingVariableText(multiLineStringAttributeTypeView);
                    HelperClass.ShowValidationViewMessage(this, validationView);

                    this.Cursor = currentCursor;
                }
            }
        }

        private void ShowTraceWindow()
        {
            Cursor currentCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;

            // The trace window is opened with the current login and disposed once it closes.
            using (TraceWindowManager traceWindowManager = new TraceWindowManager(_currentContext.Login))
            {
                this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(traceWindowManager, null));
            }

            this.Cursor = currentCursor;
        }

        private void ShowAboutBox()
        {
            Cursor currentCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;

            using (Torvozo.CashDeskApplication.AboutBoxManager aboutBoxManager = new AboutBoxManager())
            {
                // The default cursor is shown while the dialog is open; the wait cursor returns
                // during disposal before the saved cursor is restored.
                this.Cursor = Cursors.Default;
                this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(aboutBoxManager, null));
                this.Cursor = Cursors.WaitCursor;
            }

            this.Cursor = currentCursor;
        }

        private void ShowHelp()
        {
            Cursor currentCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;

            // The help file path depends on the services login and is opened through
            // LaunchApplicationWithPath, so an already open help window is brought forward instead
            // of opened again.
            string filePathHelp = ApplicationServiceManager.MyInstance.GetHelpFilePath(_currentContext.Login.GetServicesLogin());
            LaunchApplicationWithPath(filePathHelp);

            this.Cursor = currentCursor;
        }

        private void UpdateSoftware()
        {
            // When an update is available, the user must be able to leave now and must confirm; a
            // successful update requests a restart.
            ValidationView validationView = ApplicationServiceManager.MyInstance.IsApplicationSoftwareUpdateAvailable();

            if (validationView != null
                && validationView.Value)
            {
                // An update needs the application to exit, so it is refused while
                // CanExitApplicationNow returns false.
                if (!CanExitApplicationNow())
                {
                    HelperClass.ShowWarningMessageBox(this, FindMessage(LocalizationEnum.CannotUpdateApplicationNowTransactionMustBeFinished), string.Empty);
                    return;
                }

                StandardMessageBoxButtons result = HelperClass.ShowQuestionMessageBox(this, FindMessage(LocalizationEnum.SoftwareUpdateAvailable), string.Empty);
                if (result == StandardMessageBoxButtons.Yes)
                {
                    validationView = ApplicationServiceManager.MyInstance.UpdateApplicationSoftware();

                    HelperClass.ShowValidationViewMessage(this, validationView);

                    if (validationView.Value)
                    {
                        // Setting the restart flag before the close request makes FinishProcess
                        // skip its exit dialog.
                        ApplicationMustRestart = true;
                        this.OnCloseWindowRequired(EventArgs.Empty);
                    }
                }
            }
            else
            {
                // When no update is available, the user is told so and the service is notified
                // through DoNotUpdateApplicationSoftware.
                HelperClass.ShowInformationMessageBox(this, FindMessage(LocalizationEnum.NoSoftwareUpdateAvailable), string.Empty);
                validationView = ApplicationServiceManager.MyInstance.DoNotUpdateApplicationSoftware();
                HelperClass.ShowValidationViewMessage(this, validationView);
            }
        }

        private void ShowCoderMaintenance()
        {
            Cursor currentCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;
            // Same cursor pattern as the about box: default cursor while the window is open, wait
            // cursor while it is disposed.
            CoderMaintenanceWindowManager coderMaintenanceWindowManager = new CoderMaintenanceWindowManager(_currentContext);

            using (coderMaintenanceWindowManager)
            {
                this.Cursor = Cursors.Default;
                this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(coderMaintenanceWindowManager, null));
                this.Cursor = Cursors.WaitCursor;
            }

            this.Cursor = currentCursor;
        }
        #endregion

        #region AdministrationMenuStrip

        private void ShowAutoLogonConfiguration()
        {
            Cursor currentCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;

            LoginView loginView = LoginServiceManager.MyInstance.GetAutoLogon();
            // The stored autologon login is edited when one exists; otherwise the current login is
            // used as the starting data.
            using (LoginWindowManager loginWindowManager = new LoginWindowManager(_currentContext.Login, loginView != null ? loginView : _currentContext.Login, LoginWindowManager.LoginWindowManagerUsageEnum.UpdateAutoLogon))
            {
                this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(loginWindowManager, null));

                if ( loginWindowManager.DialogResult == DialogResult.OK)
                {
                    // After an accepted change, the service decides whether a restart is needed.
                    ValidationView validationView = LoginServiceManager.MyInstance.IsRestartNeededAfterSetAutologon();
                    HelperClass.ShowValidationViewMessage(this, validationView);

                    if (validationView != null
                        && validationView.Value)
                    {
                        OneToOneRelationStruct closeNowButton = new OneToOneRelationStruct("CloseNow", FindMessage(LocalizationEnum.CloseNow));
                        OneToOneRelationStruct stayInApplicationButton = new OneToOneRelationStruct("StayInApplication", FindMessage(LocalizationEnum.StayInApplication));

                        // The question passes closeNowButton as its last argument; choosing to
                        // close sets ApplicationMustRestart and requests the close.
                        OneToOneRelationStruct messageBoxResul =
                            HelperClass.ShowQuestionMessageBox(this
                            , FindMessage(LocalizationEnum.RestartIsNeeded)
                            , string.Empty
                            , new List<OneToOneRelationStruct>(new OneToOneRelationStruct[] { closeNowButton, stayInApplicationButton })
                            , closeNowButton);
                        if (messageBoxResul.RelatedObject == closeNowButton.RelatedObject)
                        {
                            ApplicationMustRestart = true;
                            this.OnCloseWindowRequired(EventArgs.Empty);
                        }
                    }
                }
            }

            this.Cursor = currentCursor;
        }

        /// <summary>
        /// Shows the issuing configuration, optionally at a settings level the user chooses, saves
        /// it on OK and refreshes the preferred issuing media type.
        /// </summary>
        private void ShowIssuingConfiguration()
        {
            Cursor currentCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;

            IssuingConfigurationView issuingConfigurationView = IssuingServiceManager.MyInstance.GetIssuingConfiguration();
            string distant = null;
            ValidationView validationView = ApplicationServiceManager.MyInstance.IsApplicationConfigurationLevelChoiceAllowed();
            if (validationView != null &&
                validationView.Value)
            {
                // When level choice is allowed, the user picks a level; a null result cancels and
                // no window is shown, otherwise that level's configuration replaces the default
                // one.
                SettingsLevelEnum? settingsLevelEnum = GetSettingsLevel(issuingConfigurationView, out distant);
                if (settingsLevelEnum == null)
                {
                    issuingConfigurationView = null;
                }
                else
                {
                    issuingConfigurationView = IssuingServiceManager.MyInstance.GetIssuingConfiguration(settingsLevelEnum.Value);
                }
            }

            if (issuingConfigurationView != null)
            {
                string header = null;
                // A remote header, which uses the value set by GetSettingsLevel, is used only when
                // a level was chosen; otherwise the local header is shown.
                if (validationView != null && validationView.Value)
                {
                    header = HelperClass.FormatRemoteConfigurationHeader(issuingConfigurationView, distant);
                }
                else
                {
                    header = HelperClass.FormatLocalConfigurationHeader();
                }

                using (IssuingConfigurationWindowManager issuingConfigurationWindowManager = new IssuingConfigurationWindowManager(issuingConfigurationView, false, header))
                {
                    this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(issuingConfigurationWindowManager, null));
                    if (issuingConfigurationWindowManager.DialogResult == DialogResult.OK)
                    {
                        // The saved view gathers the general settings plus the media and print
                        // media configurations read from the window.
                        issuingConfigurationView = issuingConfigurationWindowManager.GetUpdatedIssuingConfigurationView();
                        issuingConfigurationView.IssuingMediaConfigurations = issuingConfigurationWindowManager.GetUpdatedIssuingMediaConfigurations();
                        issuingConfigurationView.IssuingMediaPrintConfigurations = issuingConfigurationWindowManager.GetUpdatedIssuingPrintMediaConfigurations();
                        CashDeskLoadingValidationView validationViewMessage = Torvozo.CashDeskServices.IssuingServiceManager.MyInstance.SetIssuingConfiguration(issuingConfigurationView);
                        // A non-empty message from saving is shown as information, whatever the
                        // outcome of the save.
                        if (validationViewMessage != null
                            && !string.IsNullOrEmpty(validationViewMessage.Message))
                        {
                            HelperClass.ShowInformationMessageBox(this, validationViewMessage.Message, string.Empty);
                        }
                        validationView = IssuingServiceManager.MyInstance.IsRestartNeededAfterSetIssuingConfiguration();
                        HelperClass.ShowValidationViewMessage(this, validationView);
                        if (validationView != null
                            && validationView.Value)
                        {
                            OneToOneRelationStruct closeNowButton = new OneToOneRelationStruct("CloseNow", FindMessage(LocalizationEnum.CloseNow));
                            OneToOneRelationStruct stayInApplicationButton = new OneToOneRelationStruct("StayInApplication", FindMessage(LocalizationEnum.StayInApplication));

                            OneToOneRelationStruct messageBoxResul =
                                HelperClass.ShowQuestionMessageBox(this
                                , FindMessage(LocalizationEnum.RestartIsNeeded)
                                , string.Empty
                                , new List<OneToOneRelationStruct>(new OneToOneRelationStruct[] { closeNowButton, stayInApplicationButton })
                                , closeNowButton);
                            // Choosing to close now sets ApplicationMustRestart and requests the
                            // close; choosing to stay keeps the window open.
                            if (messageBoxResul.RelatedObject == closeNowButton.RelatedObject)
                            {
                                ApplicationMustRestart = true;
                                this.OnCloseWindowRequired(EventArgs.Empty);
                            }
                        }

                        // Runs after any accepted edit, even when a restart was requested, so the
                        // context uses the new preferred issuing media type.
                        UpdateContextWithPreferredData(PreferredDataEnum.IssuingMediaType);
                    }
                }
            }

            this.Cursor = currentCursor;
        }

        private void ShowLetterConfiguration()
        {
            Cursor currentCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;
            // Letter configuration is handled entirely by CRMApplicationHelper; only the cursor is
            // managed here.
            CRMApplicationHelper.ShowLetterConfiguration(this);
            this.Cursor = currentCursor;
        }

        private void ShowTraceConfiguration()
        {
            Cursor currentCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;

            TraceConfigurationView traceConfigurationView = TraceServiceManager.MyInstance.GetTraceConfiguration();
            // Without a configuration, nothing is shown.
            if (traceConfigurationView == null)
            {
                this.Cursor = currentCursor;
                return;
            }

            using (TraceConfigurationWindowManager traceConfigurationWindowManager = new TraceConfigurationWindowManager(traceConfigurationView))
            {
                this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(traceConfigurationWindowManager, null));

                if (traceConfigurationWindowManager.DialogResult == DialogResult.OK)
                {
                    // Only the trace level is copied from the window into the view before saving.
                    traceConfigurationView.TraceLevel = traceConfigurationWindowManager.TraceLevel;
                    ValidationView validationView = TraceServiceManager.MyInstance.SetTraceConfiguration(traceConfigurationView);
                    HelperClass.ShowValidationViewMessage(this, validationView);
                }
            }

            this.Cursor = currentCursor;
        }
        #endregion

        #endregion
    }
}
