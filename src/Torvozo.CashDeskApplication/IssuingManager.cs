/*
 * Tracks ticket and receipt issuing for the cash desk. The start methods put the IssuingView
 * objects returned by the issuing service into a static list. DoFollowUp is called repeatedly: it
 * refreshes those items through the service, removes finished ones and shows a dialog for the
 * first unfinished one. The user's answer becomes an IssuingStatusManagementModeEnum command that
 * is sent back through ContinueIssuing. A per-transaction dictionary keyed by product operation id
 * stops an operation from being issued twice until BeforeNewTransaction resets it. Init must run
 * first, and stopping takes two calls, BeginStopIssuing then FinishStopIssuing, which share the
 * clearing text in a static field.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;
using Torvozo.CashDeskServices;
using TorvoZo.Windows.Forms;
using Torvozo.Services;
using Torvozo.CashDeskPresentationLayer;
using System.Drawing;
using Torvozo.Application;
using TorvoZo.Resources;
using Torvozo.Internationalization;
using System.Reflection;
using System.Threading;
using LoginView = Torvozo.CashDeskServices.LoginView;

namespace Torvozo.CashDeskApplication
{
   #region Issuing manager block
   /// <summary>
   /// Les evenements s'executent en continu par rapport aux actions de l'usager,
   /// le comportement souhaite est le suivant:
   ///    1. L'evenement passe la demande de suivi d'emission sauf si une demande est deja en cours
   ///    2. Si un suivi est deja en cours le prochain passage a reponse negative aura un echo
   /// Ceci est realise par le tandem DoFollowUp et _bInsideFollowUp
   /// </summary>
   internal static class IssuingManager
   {
      #region Constant
      /// <summary>
      /// Domain number passed with every LocalizationEnum value to GetLocalizedText, so all texts
      /// of this class are read from this one domain.
      /// </summary>
      private const int _cLocalizationDomain = 33;
      /// <summary>
      /// Each value is a message number inside the localization domain; the cast to int in
      /// FindMessage passes the number as it stands.
      /// </summary>
      private enum LocalizationEnum
      {
         GetDuplicateAttrCaption = 1,
         GetDuplicateAttrDefinition = 2,
         StopIssuingCaption = 3, 
         StopIssuingPrompt = 4,
         StopIssuingDefinition = 5,
         CancelIssuingCaption = 6,
         CancelIssuingPrompt = 7,
         CancelIssuingDefinition = 8,
      }
      #endregion

      #region LocalizeText
      /// <summary>
      /// Reads a localized text from the file named by MyLocalization.MdbFileName, using the fixed
      /// domain and the given message number.
      /// </summary>
      private static string FindMessage(LocalizationEnum localizationNumber)
      {
         return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
      }
      #endregion localizetext

      #region Construction
      /// <summary>
      /// Until this runs, DoFollowUp, DoDuplicateOfOperation and BeginStopIssuing return at once.
      /// The window manager stored here is used for every dialog, message box and product operation
      /// deletion in this class.
      /// </summary>
      public static void Init(CashDeskWindowManager cashDeskWindowManager)
      {
         _IsInitDone = true;
         _cashDeskWindowManager = cashDeskWindowManager;
      }
      #endregion

      #region Data block
      // Emissions en cours jusqu'a la fin du suivi
      private static List<IssuingView> Issuings = new List<IssuingView>();
      // Dictionary des operations de produit deja traitees lors de cette transaction pour eviter les doublons
      private static Dictionary<string, ProductOperationView> ProductOperationsAlreadyIssued = new Dictionary<string, ProductOperationView>();

      // Vrai quand l'emission est en pause
      private static bool _IsIssuingPaused = false;
      // Vrai pendant l'execution du suivi
      private static bool _bInsideFollowUp = false;
      // Vrai si l'emission et le suivi sont termines 
      private static bool _IsIssuingDone = true;
      // Vrai si l'init est faite et le suivi peut commencer
      private static bool _IsInitDone = false;

      /// <summary>
      /// Shared by all static methods; stays null before Init, so paths that skip the init check
      /// still rely on Init having been called.
      /// </summary>
      private static CashDeskWindowManager _cashDeskWindowManager = null;

      /// <summary>
      /// The three icons are loaded once, when the type is first used, and are reused for the
      /// cancel, duplicate and stop input dialogs.
      /// </summary>
      private static Icon _iconCodingUnitCancel = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.CodingUnit-Cancel");
      private static Icon _iconDuplicate = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Duplicate");
      private static Icon _iconCodingUnitStop = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.CodingUnit-Stop");

      /// <summary>
      /// Set by ShowIssuing just before the waiting form starts, then read by
      /// WaitForDeviceCodingWarmingUp to build the progress text.
      /// </summary>
      private static string _warmingUpFormMessage = "";
      /// <summary>
      /// Task object created per warm-up wait; the worker method reports progress through it, so it
      /// must be assigned before the worker runs.
      /// </summary>
      private static AbortableTask _warmingUpTask;
      /// <summary>
      /// Text entered in BeginStopIssuing and kept until FinishStopIssuing passes it to
      /// ClearIssuingWaitingQueue; null means the user gave nothing.
      /// </summary>
      private static string _msgClearIssuing;
      #endregion

      #region Issuing Follow Up
      /// <summary>
      /// Retour vrai s'il faut resynchroniser l'ecran apres appel
      /// </summary>
      public static bool DoFollowUp(Context context)
      {
         // Before Init there is no window manager to show dialogs with, so no follow-up is done
         // and no refresh is requested.
         if (!_IsInitDone)
         {
            return false;
         }
         // Reentrancy guard: a dialog opened inside the loop can let another event reach here;
         // that nested call returns false instead of working on the same list.
         if (_bInsideFollowUp)
         {
            return false;
         }
         // With nothing queued, true is returned only on the first call after the queue emptied.
         // Example: _IsIssuingDone is false and the list is empty, so this call returns true and
         // sets the flag; the next call returns false.
         if (Issuings.Count == 0)
         {
            bool bDone = ! _IsIssuingDone;
            _IsIssuingDone = true;
            return bDone;
         }
         _IsIssuingDone = false;
         _bInsideFollowUp = true;
         bool bRefreshScreen = false;
         // The pause flag is rebuilt on every pass, so IsIssuingPaused only reflects the items
         // visited by the latest pass.
         _IsIssuingPaused = false;
         foreach (IssuingView issuing in Issuings.ToArray()) // le toarray est pour ne pas avoir de probleme sur les remove
         {
            // Quantity is captured before UpdateIssuing refreshes the view, so progress can be
            // detected below. Example: 1 before and 2 after means a ticket came out.
            int issuanceQuantity = issuing.IssuingQuantity;
            // The service updates the view in place; every test below reads the refreshed status,
            // messages and quantity.
            IssuingServiceManager.MyInstance.UpdateIssuing(context.Login, context.Shift, context.Transaction, issuing);

            if (issuing.IsPausedIssuing)
            {
               _IsIssuingPaused = true;
            }

            if (!string.IsNullOrWhiteSpace (issuing.WarningMessage))
            {
               // The message is cleared right after it is shown so the same warning does not pop
               // up again on the next pass.
               ShowWarning(issuing);
               issuing.WarningMessage = null;
            }
            if (!string.IsNullOrWhiteSpace(issuing.InformationMessage) )
            {
               // Information text goes to the window manager's display instead of a dialog, and is
               // cleared so it is sent only once.
               _cashDeskWindowManager.UpdateUnsecuredDataCarrier(issuing.InformationMessage);
               issuing.InformationMessage = null;
            }
            // A finished item leaves the list. If it was a sale, its quantity is compared with
            // what was actually issued.
            if (issuing.Status == IssuingStatusEnum.Finish)
            {
               if (!string.IsNullOrEmpty(issuing.ProductOperationId))
               {
                  bRefreshScreen = true;
               }
               ProductOperationView productOperationView = ProductOperationServiceManager.MyInstance.GetProductOperation (context.Login, issuing.ProductOperationId);
               if (productOperationView != null)
               {
                  if (productOperationView.Type == ProductOperationTypeEnum.Sales)
                  {
                     // A partial issue cancels the whole sale as undelivered unless the
                     // transaction end screen is showing. Example: quantity 3 with 2 issued
                     // deletes the operation; 3 with 3 keeps it.
                     if (productOperationView.Quantity != issuing.IssuingQuantity && !_cashDeskWindowManager.ShowTransactionEnd)
                     {
                        _cashDeskWindowManager.DeleteProductOperationView (context.Transaction.Id, productOperationView, ProductCancellationModeEnum.Undelivered);
                     }
                  }
               }
               Issuings.Remove(issuing);
            }
            else
            {
               // An unfinished item that issued something since the last pass asks for a screen
               // refresh.
               if (issuing.ProductOperationId != null && issuing.IssuingQuantity != issuanceQuantity)
                  bRefreshScreen = true;
               // Either way the loop stops at the first unfinished item, so later items are
               // neither updated nor shown until that one finishes. Mode None means there is no
               // question to ask.
               if (issuing.MessageManagementMode == IssuingStatusManagementModeEnum.None)
                  break;
               ShowIssuing(context, issuing);
               break;
            }
         }
         _bInsideFollowUp = false;
         // Once the last item has been removed, a refresh is forced and the done flag is set, so
         // the next call on an empty list returns false.
         if (Issuings.Count == 0) // Tous les departs du dictionnaire ont ete traites
         {
            bRefreshScreen = true;
            _IsIssuingDone = true;
         }
         return bRefreshScreen;
      }

      #region Warning
      /// <summary>
      /// Shows the service's warning in an OK-only information box, with the application title as
      /// caption and the message source as header; the button clicked is not read.
      /// </summary>
      private static void ShowWarning(IssuingView issuing)
      {
         // Affiche le message fourni par le manager et renvoie l'action de l'usager a l'issuing Manager
         StandardMessageBoxParameter parameter = new StandardMessageBoxParameter();
         parameter.Caption = ApplicationServiceManager.MyInstance.GetApplicationTitle();
         parameter.Text = issuing.WarningMessage;
         parameter.HeaderMessage = issuing.MessageSource;
         parameter.StandardMessageBoxButtons = StandardMessageBoxButtons.Ok;
         parameter.StandardMessageBoxIcon = StandardMessageBoxIcon.Information;
         StandardMessageBoxEventArgs eargs = new StandardMessageBoxEventArgs(parameter);
         PresentationLayer.PresentationLayerHelper.ShowStandardMessageBox(_cashDeskWindowManager, eargs);
      }
      #endregion Warning

      #region Issuing
      /// <summary>
      /// Turns the item's message mode into a dialog, waits for the user and converts the answer
      /// into the command sent back through ContinueIssuing.
      /// </summary>
      private static void ShowIssuing(Context context, IssuingView issuing)
      {
         // Affiche le message fourni par le manager et renvoie l'action de l'usager a l'issuing Manager
         StandardMessageBoxIcon messageBoxIcon = StandardMessageBoxIcon.Question;
         StandardMessageBoxButtons standardMessageBoxButtons = StandardMessageBoxButtons.Ok;
         // Cases match exact combined flag values. Any other combination, such as BlockCanceler on
         // its own, falls into the default OK-only branch.
         switch (issuing.MessageManagementMode)
         {
            case IssuingStatusManagementModeEnum.ContinueIgnoreNoCanceler:
               messageBoxIcon = StandardMessageBoxIcon.Information;
               standardMessageBoxButtons = StandardMessageBoxButtons.Retry;
               break;
            case IssuingStatusManagementModeEnum.ContinueIgnoreNoCanceler | IssuingStatusManagementModeEnum.ContinueIgnoreCanceler:
            case IssuingStatusManagementModeEnum.ContinueIgnoreNoCanceler | IssuingStatusManagementModeEnum.BlockCanceler:
               messageBoxIcon = StandardMessageBoxIcon.Information;
               standardMessageBoxButtons = StandardMessageBoxButtons.Retry|StandardMessageBoxButtons.Cancel;
               break;
            case IssuingStatusManagementModeEnum.AskForManualFeeding | IssuingStatusManagementModeEnum.IgnoreAskForManualFeeding:
               messageBoxIcon = StandardMessageBoxIcon.Question;
               standardMessageBoxButtons = StandardMessageBoxButtons.Yes | StandardMessageBoxButtons.No;
               break;
            default:
               // In the default branch a failed issue gets the information icon and any other
               // status gets the exclamation icon.
               messageBoxIcon = issuing.Status == IssuingStatusEnum.Failed ? StandardMessageBoxIcon.Information : StandardMessageBoxIcon.Exclamation;
               standardMessageBoxButtons = StandardMessageBoxButtons.Ok;
               break;
         }
         StandardMessageBoxEventArgs eargs;
     
         // Trappe d'emission qui attend que le device
         if (issuing.MessageManagementMode == IssuingStatusManagementModeEnum.WaitForCodingUnitReady)
         {
            _warmingUpFormMessage = issuing.MessageName;
            _warmingUpTask = new AbortableTask();
            // The window manager's OnWaitingFormRequired handler, public or not, is found by
            // reflection with a WaitingFormEventArgs parameter. If no such method exists, no
            // waiting form is shown and the code goes straight to ContinueIssuing.
            MethodInfo method = _cashDeskWindowManager.GetType().GetMethod("OnWaitingFormRequired", BindingFlags.Instance |
             BindingFlags.NonPublic | BindingFlags.Public,
             null, new Type[] { typeof(WaitingFormEventArgs) }, null);
            if (method != null)
            {
               // WaitForDeviceCodingWarmingUp is passed as the task worker, together with a 0 and
               // a true as the remaining WaitingFormEventArgs arguments.
               method.Invoke(_cashDeskWindowManager, new object[] { new WaitingFormEventArgs(_warmingUpTask, new AbortableTask.Worker(WaitForDeviceCodingWarmingUp), 0, true) });
            }
            // After the wait the issue resumes as if Retry had been chosen, with no manual-feeding
            // text, and no message box is shown.
            IssuingServiceManager.MyInstance.ContinueIssuing(context.Login, context.Shift, context.Transaction, issuing, IssuingStatusManagementModeEnum.ContinueIgnoreNoCanceler, string.Empty);
            return;
         }

         eargs = new StandardMessageBoxEventArgs(issuing.MessageName, ApplicationServiceManager.MyInstance.GetApplicationTitle(),
                                                         standardMessageBoxButtons,
                                                         messageBoxIcon, issuing.MessageSource);
         // Bit test on the button flags: Retry becomes the default button whenever it is among the
         // buttons, for example Retry alone or Retry with Cancel.
         if ((int)StandardMessageBoxButtons.Retry == ((int)standardMessageBoxButtons & (int)StandardMessageBoxButtons.Retry))
         {
            eargs.Parameters.StandardDefaultButton = StandardMessageBoxButtons.Retry;
         }
         bool bForceRefresh = true;
         // The dialog repeats only when Cancel was chosen, the operation is missing or is a
         // cancellation, and the right to cancel a sale is refused.
         while (bForceRefresh) // code ajoute pour laisser le temps a ticket vue de se mettre a jour dans le CCU MSL
         {
            PresentationLayer.PresentationLayerHelper.ShowStandardMessageBox(_cashDeskWindowManager, eargs);
            if (eargs.Result == StandardMessageBoxButtons.Cancel)
            {
               ProductOperationView productOperationView = ProductOperationServiceManager.MyInstance.GetProductOperation(context.Login, issuing.ProductOperationId);
               // Canceling an ordinary operation needs no rights check; setting the flag to false
               // and continuing ends the loop.
               if (productOperationView != null && productOperationView.Type != ProductOperationTypeEnum.Cancellation)
               {
                  // le refresh doit se produire pour eviter la boucle infinie d'affichage du warning venant
                  // du LSwin ou AssignmentService sur le stop de validation de transaction suite au message d'erreur MSL
                  bForceRefresh = false;
                  continue;
               }
               // A null ValidationView counts as allowed and ends the loop through the else
               // branch.
               ValidationView validationView = TransactionServiceManager.MyInstance.GetTransactionRight(context.Login, context.Shift, context.Transaction, Torvozo.CashDeskServices.TransactionFunctionEnum.SaleCancellation);
               if (validationView != null && !validationView.Value) // Pas le droit de faire une annulation
               {
                  // When the operator lacks the right, a supervisor login is requested. If that
                  // returns null, the flag stays true and the same dialog appears again.
                  LoginView supervisorLogin = _cashDeskWindowManager.GetSupervisorLogin();
                  if (supervisorLogin != null)
                  {
                     validationView = TransactionServiceManager.MyInstance.GetTransactionRight(supervisorLogin, context.Shift, context.Transaction, Torvozo.CashDeskServices.TransactionFunctionEnum.SaleCancellation);
                     HelperClass.ShowValidationViewMessage(_cashDeskWindowManager, validationView);
                     // The supervisor's result is displayed; if the supervisor is refused as well,
                     // the dialog is shown again.
                     bForceRefresh = validationView != null && !validationView.Value;
                  }
               }
               else
               {
                  bForceRefresh = false; // Annulation autorisee 
                  continue;
               }
            }
            else
            {
               // la rafraichissement doit se produire ici pour eviter la boucle de fin de transaction automatique
               bForceRefresh = false;
            }
         }

      // Trappe de reessai
      string strManualFeedingProductIdResult = "";
      // Only Cancel on a mode that has the BlockCanceler bit asks for a reason text. The text
      // becomes the last ContinueIssuing argument; otherwise that argument stays empty.
      if (eargs.Result == StandardMessageBoxButtons.Cancel &&
          ((issuing.MessageManagementMode & IssuingStatusManagementModeEnum.BlockCanceler) != 0 )
          )
      {
         // The 0 and 32 arguments are passed to InputStringMessage as they stand.
         strManualFeedingProductIdResult = _cashDeskWindowManager.InputStringMessage(FindMessage(LocalizationEnum.CancelIssuingCaption), issuing.MessageSource, _iconCodingUnitCancel, 
            FindMessage(LocalizationEnum.CancelIssuingDefinition), FindMessage(LocalizationEnum.CancelIssuingPrompt), 0, 32);
         // If the input is abandoned, an empty string is sent, so ContinueIssuing never gets null
         // here.
         if (strManualFeedingProductIdResult == null)
         {
            strManualFeedingProductIdResult = "";
         }
      }
      // A result not listed below, if one ever appears, sends None back to the service.
      IssuingStatusManagementModeEnum issuingComandeEnum = IssuingStatusManagementModeEnum.None;
      switch (eargs.Result)
      {
         // Yes and No answer the manual-feeding question that the Yes/No box asks.
         case StandardMessageBoxButtons.Yes:
            issuingComandeEnum = IssuingStatusManagementModeEnum.AskForManualFeeding;
            break;
         case StandardMessageBoxButtons.No:
            issuingComandeEnum = IssuingStatusManagementModeEnum.IgnoreAskForManualFeeding;
            break;
         case StandardMessageBoxButtons.Ok:
            issuingComandeEnum = IssuingStatusManagementModeEnum.Acknowledged;
            break;
            // Retry tells the service to continue.
            case StandardMessageBoxButtons.Retry:
            issuingComandeEnum = IssuingStatusManagementModeEnum.ContinueIgnoreNoCanceler;
            break;
         case StandardMessageBoxButtons.Cancel:
            // The same bit test as for the reason prompt decides whether Cancel blocks the issue
            // or continues while ignoring the cancel.
            if ((issuing.MessageManagementMode & IssuingStatusManagementModeEnum.BlockCanceler) != 0)
            {
               issuingComandeEnum = IssuingStatusManagementModeEnum.BlockCanceler;
            }
            else
            {
               issuingComandeEnum = IssuingStatusManagementModeEnum.ContinueIgnoreCanceler;
            }
            break;
      }
      IssuingServiceManager.MyInstance.ContinueIssuing(context.Login, context.Shift, context.Transaction, issuing, issuingComandeEnum, strManualFeedingProductIdResult);
      }

      #region Annuler 

      /// <summary>
      /// Displays a message box with In Progress and Cancel buttons and calls 
      /// the application logic's background worker which monitors the task to be performed in a second thread.
      /// </summary>
      private static void WaitForDeviceCodingWarmingUp()
      {
         // The starting 100 is overwritten before the loop test is read, so the device is always
         // polled at least once.
         int percentCompleted = 100;
         do
         {
            percentCompleted = IssuingServiceManager.MyInstance.GetCodingDeviceWarmingUpPercent();
            // The form text is the saved message plus the percentage. Example: 40 gives the
            // message followed by " [40%]", and the progress bar is set to 40.
            _warmingUpTask.UpdateWaitingForm(_warmingUpFormMessage + " [" + percentCompleted.ToString() + "%]", percentCompleted);
            // Polls every half second. The loop ends only when the service reports 100 or more;
            // nothing else stops it.
            Thread.Sleep(500);
         }
         while (percentCompleted < 100);
      }

      #endregion Annuler

      #endregion Issuing
      #endregion Issuing Follow Up

      #region IssuingEnabled
      /// <summary>
      /// Reads the flag driven by EnableIssuingFollowUp; no method of this class tests it.
      /// </summary>
      public static bool IsIssuingEnabled
      {
         get
         {
            return _isIssuingEnabled;
         }
      }

      private static bool _isIssuingEnabled = true;
      /// <summary>
      /// Owner token of the current disable. While it is set, only that same object can enable
      /// again.
      /// </summary>
      private static object _whoDisabledFollowUp = null;

      /// <summary>
      /// Example: A disables; B's enable is ignored; A's enable restores the flag. While A holds
      /// it, a disable by C is ignored. A disable with a null owner leaves the token null, so any
      /// later caller can enable, or disable and take ownership.
      /// </summary>
      public static void EnableIssuingFollowUp(bool enable, object objectDoingAction)
      {
         if (enable)
         {
            if (_whoDisabledFollowUp == null || _whoDisabledFollowUp == objectDoingAction)
            {
               _isIssuingEnabled = true;
               _whoDisabledFollowUp = null;
            }
         }
         else
         {
            if (_whoDisabledFollowUp == null)
            {
               _isIssuingEnabled = false;
               _whoDisabledFollowUp = objectDoingAction;
            }
         }
      }
      #endregion IssuingEnabled

      #region IsIssuingDone
      /// <summary>
      /// Retourne true si tous les items sont termines
      /// </summary>
      public static bool IsIssuingDone()
      {
         // Counts the queued items and does not read _IsIssuingDone, so it turns true as soon as
         // DoFollowUp removes the last item.
         return Issuings.Count == 0;
      }
      #endregion

      #region IsIssuingPause
      /// <summary>
      /// Retourne true si au moins un item est en pause
      /// </summary>
      public static bool IsIssuingPaused()
      {
         // Only items visited before the loop stopped can set this, so a paused item queued behind
         // an unfinished one is not seen.
         return _IsIssuingPaused;
      }
      #endregion
      #region IsAutomaticEndOfOperation
      /// <summary>
      /// retourne true si mode automatique
      /// </summary>
      public static bool IsAutomaticEndOfOperation(Context context)
      {
         // Supervisor logins never get automatic issuing; a missing preference also gives false.
         if (context.Login.LoginMode == LoginModeEnum.Supervisor)
         {
            return false;
         }
         IssuingPreferenceView issuingPreferenceView = IssuingServiceManager.MyInstance.GetIssuingPreference(context.Login, context.Shift, context.Transaction);
         if (issuingPreferenceView != null)
         {
            return issuingPreferenceView.IssuingAutomaticMode == IssuingAutomaticModeEnum.Operation; // mode automatique
         }
         return false;
      }
      #endregion IsAutomaticEndOfOperation

      #region IsAutomaticEndOfTransaction
      /// <summary>
      /// retourne true si mode automatique
      /// </summary>
      public static bool IsAutomaticEndOfTransaction(Context context)
      {
         // Same rule as IsAutomaticEndOfOperation, but it tests for the Transaction mode instead
         // of Operation.
         if (context.Login.LoginMode == LoginModeEnum.Supervisor)
         {
            return false;
         }
         IssuingPreferenceView issuingPreferenceView = IssuingServiceManager.MyInstance.GetIssuingPreference(context.Login, context.Shift, context.Transaction);
         if (issuingPreferenceView != null)
         {
            return issuingPreferenceView.IssuingAutomaticMode == IssuingAutomaticModeEnum.Transaction; // mode automatique
         }
         return false;
      }
      #endregion

      #region BeforeNewTransaction
      public static void BeforeNewTransaction()
      {
         // Only the duplicate filter is reset; items still in the issuing queue stay there.
         ProductOperationsAlreadyIssued = new Dictionary<string, ProductOperationView>();
      }
      #endregion

      #region ReEmission
      /// <summary>
      /// Methode appelee par DoOperation pour faire l'emission en mode automatique
      /// </summary>
      /// <param name="context"></param>
      /// <param name="productOperation"></param>
      public static void StartTicketsIssuing(Context context, ProductOperationView productOperation)
      {
         // Skips an operation already started in this transaction.
         if (ProductOperationsAlreadyIssued.ContainsKey(productOperation.Id)) // Emission fait deja
         {
            return;
         }
         // The id is recorded before the service call, so if the service returns null the
         // operation is still treated as issued and is not tried again.
         ProductOperationsAlreadyIssued.Add(productOperation.Id, productOperation);
         IssuingView issuingView = IssuingServiceManager.MyInstance.StartTicketsIssuing(context.Login, context.Shift, context.Transaction, productOperation);
         if (issuingView != null)
         {
            Issuings.Add(issuingView);
         }
      }
      #endregion
      #region IssuingTransaction
      /// <summary>
      /// Methode appelee par FinishTransaction pour faire l'emission en mode automatique
      /// </summary>
      /// <param name="context"></param>
      public static void StartTransactionTicketsIssuing(Context context, bool updateForceManualFeed)
      {
         // Only in transaction-level automatic mode; otherwise the operations are left to
         // per-operation issuing.
         if (!IsAutomaticEndOfTransaction(context))
         {
            return;
         }
         ProductOperationView[] productOperationViews = TransactionServiceManager.MyInstance.GetProductOperations(context.Login, context.Shift, context.Transaction);
         if (productOperationViews == null || productOperationViews.Length == 0)
         {
            return;
         }
         List<ProductOperationView> listProductOperationIssued = new List<ProductOperationView>();
         foreach (ProductOperationView productOperation in productOperationViews)
         {
            // The filter and the add happen in the same pass, so operations already issued one by
            // one are left out of the batch, and each remaining id is recorded once.
            if (!ProductOperationsAlreadyIssued.ContainsKey(productOperation.Id)) // filtrer les emissions faites deja
            {
               // When asked, each new operation takes the ForceManualFeed setting of the context's
               // current operation before the batch is sent.
               if (updateForceManualFeed && context != null && context.ProductOperation != null)
               {
                  productOperation.ForceManualFeed = context.ProductOperation.ForceManualFeed;
               }
               ProductOperationsAlreadyIssued.Add(productOperation.Id, productOperation);
               listProductOperationIssued.Add(productOperation);
            }
         }
         if (listProductOperationIssued.Count > 0) // Appel pour emission avec list
         {
            // One batch call covers all new operations; a null result adds nothing, but the ids
            // stay recorded.
            IssuingView[] issuingViews = IssuingServiceManager.MyInstance.StartBatchTicketsIssuing(context.Login, context.Shift, context.Transaction, listProductOperationIssued.ToArray());
            if (issuingViews != null)
            {
               Issuings.AddRange(issuingViews);
            }
         }
      }
      #endregion
      #region StartReceiptIssuing
      /// <summary>
      /// Appel pour l'impression du recu par le LSwin
      /// </summary>
      /// <param name="login"></param>
      /// <param name="shift"></param>
      /// <param name="transaction"></param>
      public static void StartReceiptIssuing(LoginView login, ShiftView shift, TransactionView transaction)
      {
         // Receipts skip the duplicate filter and the init check; any view the service returns is
         // queued for follow-up.
         IssuingView issuingView = IssuingServiceManager.MyInstance.StartReceiptIssuing(login, shift, transaction);
         if (issuingView != null)
         {
            Issuings.Add(issuingView);
         }
      }
      #endregion
      #region Duplicata

      #region DoDuplicateOfOperation
      /// <summary>
      /// Issues duplicate tickets for one operation. It stops early for a supervisor login, a null
      /// operation, a refused validation or a dialog that does not end with OK.
      /// </summary>
      public static void DoDuplicateOfOperation(Context context, ProductOperationView productOperation)
      {
         if (!_IsInitDone)
         {
            return;
         }
         if (context.Login.LoginMode == LoginModeEnum.Supervisor || productOperation == null)
         {
            return;
         }
         ValidationView validationView = IssuingServiceManager.MyInstance.ValidateDuplicateTicketIssuing(context.Login, context.Shift, context.Transaction, productOperation);
         // The validation result is passed to the helper before it is tested, so a refusal is
         // displayed before the method returns. A null result lets the duplicate go ahead.
         HelperClass.ShowValidationViewMessage(_cashDeskWindowManager, validationView);
         if (validationView != null && !validationView.Value)
         {
            return;
         }
         // Stays null when the service asks for no attributes, and is passed on as null.
         AttributeView[] attributeViews = null;
         AttributeTypeView[] attributeTypeViewCollection = IssuingServiceManager.MyInstance.GetDuplicateTicketAttributeTypes(context.Login, context.Shift, context.Transaction, productOperation);
         if (attributeTypeViewCollection != null && attributeTypeViewCollection.Length > 0)// s'il y a des attributs a demander
         {
            string strMessage = FindMessage(LocalizationEnum.GetDuplicateAttrCaption);
            string strInformation = "";
            string strRemarks = FindMessage(LocalizationEnum.GetDuplicateAttrDefinition);
            ProductView productView = ProductOperationServiceManager.MyInstance.GetProduct(context.Login, productOperation.ProductId);
            if (productView != null)
               strInformation = productView.StringRepresentation;
            using (AdditionalDataWindowManager additionalDataManager = new AdditionalDataWindowManager(context, attributeTypeViewCollection, strMessage, strInformation, _iconDuplicate, strRemarks, false))
            {
               // Either the window is shown to the user, or the entry is finished without it
               // through FinishProcess. In that case the message box handler is attached only for
               // the duration of that call.
               if (additionalDataManager.ShowTheWindow())
               {
                  _cashDeskWindowManager.ShowAdditionalDataWindowManager(additionalDataManager, false);
               }
               else
               {
                  additionalDataManager.StandardMessageBoxRequired += new StandardMessageBoxEventHandler(AdditionalDataWindowManager_StandardMessageBoxRequired);
                  if (additionalDataManager.FinishProcess(false))
                  {
                     // DialogResult is set by hand here so the OK test below works the same for
                     // both paths.
                     additionalDataManager.DialogResult = DialogResult.OK;
                  }
                  else
                  {
                     additionalDataManager.DialogResult = DialogResult.Cancel;
                  }
                  additionalDataManager.StandardMessageBoxRequired -= new StandardMessageBoxEventHandler(AdditionalDataWindowManager_StandardMessageBoxRequired);
               }
               if (additionalDataManager.DialogResult != DialogResult.OK)
               {
                  return;
               }
               // Read before the using block disposes the manager.
               attributeViews = additionalDataManager.AttributeViewResult;
            }
            // corrige bug BT 1373 pour que le dispose soit execute
            // appele dans le using.
            System.GC.Collect();
            // Blocks until pending finalizers have run; the collections before and after reclaim
            // the disposed window objects and what their finalizers released.
            System.GC.WaitForPendingFinalizers();
            System.GC.Collect();
         }
         // The service may return several issuing views; all of them are queued for follow-up.
         IssuingView[] issuingViews = IssuingServiceManager.MyInstance.StartDuplicateTicketIssuing(context.Login, context.Shift, context.Transaction, productOperation, attributeViews);
         if (issuingViews != null)
         {
            Issuings.AddRange(issuingViews);
         }
      }

      /// <summary>
      /// Forwards message boxes requested by the additional data manager to the cash desk window.
      /// </summary>
      private static void AdditionalDataWindowManager_StandardMessageBoxRequired(object sender, StandardMessageBoxEventArgs e)
      {
         PresentationLayer.PresentationLayerHelper.ShowStandardMessageBox(_cashDeskWindowManager, e);
      }
      #endregion

      #endregion duplicata
      #region ArretEmission

      /// <summary>
      /// First of two steps. It pauses issuing, asks the user for a stop text and returns true when
      /// FinishStopIssuing should run next.
      /// </summary>
      public static bool BeginStopIssuing(Context context)
      {
         if (!_IsInitDone)
         {
            return false;
         }
         // Bloquage de l'emission pour qu'il n'y ait pas d'interfernce

         EnableIssuingFollowUp(false, null);

         // Mettre EnPause() sur tous les items en cours
         IssuingServiceManager.MyInstance.PauseIssuing(context.Login, context.Shift, context.Transaction);

         // on met en pause l'emission pour etre en mesure de faires des actions corrective du cote 
         // MSL et LSWIN, sinon en mode automatique l'emission en boucle

         // Demander a l'utilisateur quel type d'operation

         _msgClearIssuing = _cashDeskWindowManager.InputStringMessage(FindMessage(LocalizationEnum.StopIssuingCaption),
            "", _iconCodingUnitStop, FindMessage(LocalizationEnum.StopIssuingDefinition), FindMessage(LocalizationEnum.StopIssuingPrompt), 0, 32);

         // Re-enabled with the same null owner, which always succeeds because the disable above
         // left no owner recorded.
         EnableIssuingFollowUp(true, null);

         // Null means the prompt was abandoned, so issuing resumes unchanged; an empty string is
         // not null and still returns true.
         if (_msgClearIssuing == null)
         {
            // Relancer l'emission en cours en s'assurant de ne pas revenire sur le choix selectionne par l'utilisateur
            IssuingServiceManager.MyInstance.RestartIssuing(context.Login, context.Shift, context.Transaction);
            return false; // Rien a faire
         }

         return true;
      }

      /// <summary>
      /// Must follow a BeginStopIssuing that returned true, because it sends the text stored there;
      /// the waiting queue is cleared before issuing restarts.
      /// </summary>
      public static void FinishStopIssuing(Context context)
      {
         IssuingServiceManager.MyInstance.ClearIssuingWaitingQueue(context.Login, context.Shift, context.Transaction, _msgClearIssuing);

         // Relancer l'emission en cours en s'assurant de ne pas revenire sur le choix selectionne par l'utilisateur
         IssuingServiceManager.MyInstance.RestartIssuing(context.Login, context.Shift, context.Transaction);
      }
      #endregion ArretEmission
   }
   #endregion Issuing manager block
}
