/*
 * Drives an electronic payment at the terminal and, when it does not succeed, lets the user have
 * the payment operation taken off the transaction. HandlePayment starts the payment inside a loop
 * and polls a pending terminal behind an abortable waiting form. Each resulting status leads
 * either to an immediate return or to a break out of the loop. Breaking out runs the removal,
 * wrapped in BeginPersistence and EndPersistence on the transaction service.
 */
using System.Threading;
using TorvoZo.Windows.Forms;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.Internationalization;
using Torvozo.Services;
using Torvozo.Application;
using Torvozo.PresentationLayer;
using QuestionButtonEnum = TorvoZo.Windows.Forms.StandardMessageBoxButtons;

namespace Torvozo.CashDeskApplication
{
    /// <summary> Defines a manager for electronic payments. </summary>
    internal static class ElectronicPaymentManager
    {
        #region Localization numbers

        /// <summary>
        /// Each member's value, counting from zero, is its text number within domain 45, so
        /// reordering or inserting members changes which texts are shown.
        /// </summary>
        private enum LocalizationEnum
        {
            PaymentFailed,
            AskRemovePayment,
            PreviousPaymentPending,
            WaitPaymentTerminalTitle,
            WaitPaymentTerminalMessage,

        }

        #endregion


        #region LocalizedText

        private const int _cLocalizationDomain = 45;
        
        private static string FindMessage(LocalizationEnum localizationNumber) { return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber); }

        #endregion LocalizedText



        /// <summary> Handle the specified payment.</summary>
        /// <param name="paymentWindowManager"> A window manager for payments. </param>
        /// <param name="context"> The current context. </param>
        /// <param name="paymentOperation"> The current payment.</param>
        /// <returns> True, if the payment was cancelled; otherwise, false. </returns>
        public static bool HandlePayment(PaymentsWindowManager paymentWindowManager, Context context, PaymentOperationView paymentOperation)
        {
            // Only the AlreadyPending path with a Yes answer comes back round; every other path
            // returns or breaks.
            while (true)
            {
                ElectronicPaymentView paymentResult = ElectronicPaymentServiceManager.MyInstance.StartPayment(context.Login, context.Shift, context.Transaction, paymentOperation);

                // True is returned on every path that keeps the payment operation; false follows
                // only a removal that got past BeginPersistence.
                if (paymentResult == null || paymentResult.Status == ElectronicPaymentStatusEnum.Success) return true;

                // The operation's text followed by the amount formatted in the login's main
                // currency, used as the waiting form caption and the question caption.
                string caption = paymentOperation.StringRepresentation + " " + CurrencyServiceManager.MyInstance.Format(paymentOperation.Amount, CurrencyServiceManager.MyInstance.GetMainCurrency(context.Login));
                
                bool removePayment = false;
                if (paymentResult.Status == ElectronicPaymentStatusEnum.Pending)
                {
                    AbortableTask abortableTask = new AbortableTask();
                    abortableTask.WaitingFormIcon = paymentWindowManager.TitleIcon;
                    abortableTask.WaitingFormCaption = caption;
                    abortableTask.WaitingFormMessage = FindMessage(LocalizationEnum.WaitPaymentTerminalMessage);
                    // The delegate polls CheckPayment every 250 ms, passing in the last result,
                    // until it gets a non-null result whose status is not Pending. It writes to
                    // paymentResult, so the status checks below see that final result.
                    if (abortableTask.DoAbortableWork(delegate() {
                        while (true)
                        {
                            paymentResult = ElectronicPaymentServiceManager.MyInstance.CheckPayment(context.Login, context.Shift, context.Transaction, paymentOperation, paymentResult);
                            if (paymentResult != null && paymentResult.Status != ElectronicPaymentStatusEnum.Pending) break;
                            Thread.Sleep(250);
                        }
                    }, 0, false, true))
                    {
                        // When DoAbortableWork returns true, the payment is cancelled at the
                        // service before the user is asked. No keeps the operation and returns
                        // true; any other answer removes it.
                        ElectronicPaymentServiceManager.MyInstance.CancelPayment(context.Login, context.Shift, context.Transaction, paymentResult);
                        string message = FindMessage(LocalizationEnum.PaymentFailed) + "\n" + FindMessage(LocalizationEnum.AskRemovePayment);
                        QuestionButtonEnum choice = HelperClass.ShowQuestionMessageBox(paymentWindowManager, message, caption);
                        if (choice == QuestionButtonEnum.No) { return true; }
                        removePayment = true;
                    }
                }
                
                if (removePayment) break;

                if (paymentResult.Status == ElectronicPaymentStatusEnum.Cancelled) { return true; }
                // Failed shows the service's message as detail and then always goes on to removal.
                if (paymentResult.Status == ElectronicPaymentStatusEnum.Failed)
                {
                    HelperClass.ShowWarningMessageBox(paymentWindowManager, FindMessage(LocalizationEnum.PaymentFailed), paymentResult.Message);
                    break;
                }
                // Complete is handled as a failure the user must confirm: any answer except No
                // removes the operation, and No keeps it.
                if (paymentResult.Status == ElectronicPaymentStatusEnum.Complete)
                {
                    string message = FindMessage(LocalizationEnum.PaymentFailed) + "\n" + FindMessage(LocalizationEnum.AskRemovePayment);
                    QuestionButtonEnum choice = HelperClass.ShowQuestionMessageBox(paymentWindowManager, message, paymentResult.Message);
                    if (choice != QuestionButtonEnum.No) { break; }
                    return true;
                }
                // Yes cancels the earlier pending payment and restarts this payment; any other
                // answer removes this operation.
                if (paymentResult.Status == ElectronicPaymentStatusEnum.AlreadyPending)
                {
                    QuestionButtonEnum choice = HelperClass.ShowQuestionMessageBox(paymentWindowManager, FindMessage(LocalizationEnum.PreviousPaymentPending), caption);
                    if (choice != QuestionButtonEnum.Yes) { break; }
                    ElectronicPaymentServiceManager.MyInstance.CancelPayment(context.Login, context.Shift, context.Transaction, paymentResult);
                }
                else
                {
                    // Any other status goes straight to removal.
                    break;
                }
            } // End of while

            ValidationView validation;
            
            // If persistence cannot begin, the failure is shown, the operation stays and the
            // method returns true.
            validation = TransactionServiceManager.MyInstance.BeginPersistence(context.Login, context.Shift, context.Transaction);
            HelperClass.ShowValidationViewMessage(paymentWindowManager, validation);
            if (validation != null && !validation.Value)
            {
                return true;
            }

            validation = TransactionServiceManager.MyInstance.RemovePaymentOperation(context.Login, context.Shift, context.Transaction, paymentOperation);
            HelperClass.ShowValidationViewMessage(paymentWindowManager, validation);

            // Commits only when the removal returned no validation or a successful one. The method
            // returns false whatever EndPersistence reports.
            validation = TransactionServiceManager.MyInstance.EndPersistence(validation == null || validation.Value);
            HelperClass.ShowValidationViewMessage(paymentWindowManager, validation);

            return false;
        }
    }
}
