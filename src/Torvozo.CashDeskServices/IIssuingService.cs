/*
 * Declares the contract for issuing tickets and receipts. It covers configuration lookups and
 * saving, rights and preferences, starting single, batch, duplicate and receipt jobs, and driving
 * jobs through update, continue, pause, restart and queue clearing. It also covers firmware
 * updates and device maintenance. The Start members return IssuingView values, and UpdateIssuing
 * and ContinueIssuing take an IssuingView back with the login, shift and transaction, so a job's
 * view passes from the start call into the later ones. The configuration getters, validator and
 * setter take no login, while IsIssuingConfigurationModificationAllowed does.
 */
namespace Torvozo.CashDeskServices {
    using Torvozo.Services;
    public interface IIssuingService {
        
        /// <summary>
        /// Returns a plain int whose range the signature does not bound.
        /// </summary>
        int GetCodingDeviceWarmingUpPercent();
        
        /// <summary>
        /// The parameterless overload and the SettingsLevelEnum overload below return the same view
        /// type. The second names the settings level to be updated.
        /// </summary>
        Torvozo.CashDeskServices.IssuingConfigurationView GetIssuingConfiguration();
        Torvozo.CashDeskServices.IssuingConfigurationView GetIssuingConfiguration(Torvozo.Services.SettingsLevelEnum levelToUpdate);
        
        /// <summary>
        /// Printer types, ports, chips, feed positions and media are all offered as ListItemView
        /// arrays for building choice lists.
        /// </summary>
        Torvozo.Services.ListItemView[] GetIssuingConfigurationPrinterTypes();
        
        /// <summary>
        /// The chosen printer type is passed as a string id, so the ports listed depend on that id.
        /// </summary>
        Torvozo.Services.ListItemView[] GetIssuingConfigurationPrinterPorts(string printerTypeId);
        
        /// <summary>
        /// Chips, feed positions and available media are each derived from a whole
        /// IssuingConfigurationView, so their lists can differ as the caller edits that view before
        /// saving it.
        /// </summary>
        Torvozo.Services.ListItemView[] GetIssuingConfigurationChips(Torvozo.CashDeskServices.IssuingConfigurationView issuingConfigurationView);
        
        Torvozo.Services.ListItemView[] GetIssuingConfigurationFeedPositions(Torvozo.CashDeskServices.IssuingConfigurationView issuingConfigurationView);

        Torvozo.Services.ListItemView[] GetAvailableIssuingMedias(Torvozo.CashDeskServices.IssuingConfigurationView issuingConfigurationView);

        /// <summary>
        /// Returns IssuingConfigurationValidationView, a type specific to this configuration, for a
        /// view that has not been saved.
        /// </summary>
        Torvozo.CashDeskServices.IssuingConfigurationValidationView ValidateIssuingConfiguration(Torvozo.CashDeskServices.IssuingConfigurationView issuingConfigurationView);

        /// <summary>
        /// Unlike the other configuration setters, this one returns a CashDeskLoadingValidationView
        /// rather than a plain ValidationView.
        /// </summary>
        Torvozo.CashDeskServices.CashDeskLoadingValidationView SetIssuingConfiguration(Torvozo.CashDeskServices.IssuingConfigurationView issuingConfigurationView);

        /// <summary>
        /// Takes no arguments and answers through a ValidationView.
        /// </summary>
        Torvozo.Services.ValidationView IsRestartNeededAfterSetIssuingConfiguration();
        
        Torvozo.Services.ValidationView IsIssuingConfigurationModificationAllowed(Torvozo.CashDeskServices.LoginView login);
        
        /// <summary>
        /// Checks one IssuingFunctionEnum against the login, shift and transaction.
        /// </summary>
        Torvozo.Services.ValidationView GetIssuingRight(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.IssuingFunctionEnum function);
        
        /// <summary>
        /// Returns the issuing preference for the context, with no product operation involved.
        /// </summary>
        Torvozo.CashDeskServices.IssuingPreferenceView GetIssuingPreference(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction);

        /// <summary>
        /// Starts a job for one product operation and returns one IssuingView.
        /// </summary>
        Torvozo.CashDeskServices.IssuingView StartTicketsIssuing(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation);

        /// <summary>
        /// The batch form takes an array of product operations and returns an array of IssuingView
        /// values.
        /// </summary>
        Torvozo.CashDeskServices.IssuingView[] StartBatchTicketsIssuing(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView[] productOperations);
        
        /// <summary>
        /// Duplicate issuing has its own check. It takes the product operation but not the
        /// attribute values that StartDuplicateTicketIssuing needs.
        /// </summary>
        Torvozo.Services.ValidationView ValidateDuplicateTicketIssuing(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation);

        /// <summary>
        /// Returns an array of IssuingView values. Its attribute values are described by
        /// GetDuplicateTicketAttributeTypes.
        /// </summary>
        Torvozo.CashDeskServices.IssuingView[] StartDuplicateTicketIssuing(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.Services.AttributeView[] attributes);

        /// <summary>
        /// Receipt issuing works on the transaction alone and takes no product operation.
        /// </summary>
        Torvozo.Services.ValidationView ValidateReceiptIssuing(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction);

        Torvozo.CashDeskServices.IssuingView StartReceiptIssuing(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction);
        
        /// <summary>
        /// The only member of this interface with no return value, so it reports nothing back to
        /// the caller.
        /// </summary>
        void UpdateIssuing(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.IssuingView issuing);
        
        /// <summary>
        /// Takes the IssuingView of the job, an IssuingStatusManagementModeEnum and a free-text
        /// message string.
        /// </summary>
        Torvozo.Services.ValidationView ContinueIssuing(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.IssuingView issuing, Torvozo.CashDeskServices.IssuingStatusManagementModeEnum mode, string message);
        
        /// <summary>
        /// Takes a message but no IssuingView, so it is not aimed at one job.
        /// </summary>
        Torvozo.Services.ValidationView ClearIssuingWaitingQueue(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, string message);
        
        /// <summary>
        /// Reports the issuing status of one product operation as a
        /// ProductOperationIssuingStatusView.
        /// </summary>
        Torvozo.CashDeskServices.ProductOperationIssuingStatusView GetProductOperationIssuingStatus(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation);
        
        /// <summary>
        /// PauseIssuing and RestartIssuing take the same context. RestartIssuing writes the types
        /// without the namespace prefix, but they are the same types.
        /// </summary>
        Torvozo.Services.ValidationView PauseIssuing(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction);

        Torvozo.Services.ValidationView RestartIssuing(LoginView login, ShiftView shift, TransactionView transaction);

        /// <summary>
        /// Describes the attribute values that StartDuplicateTicketIssuing takes for a product
        /// operation.
        /// </summary>
        Torvozo.Services.AttributeTypeView[] GetDuplicateTicketAttributeTypes(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation);
        
        /// <summary>
        /// The firmware members all take a login. UpdateFirmware and GetFirmwareUpdateProgress both
        /// take a FirmwareUpdateView, such as one of those returned by GetFirmwareUpdates.
        /// </summary>
        Torvozo.Services.ValidationView IsFirmwareUpdateAllowed(Torvozo.CashDeskServices.LoginView login);
        
        Torvozo.CashDeskServices.FirmwareUpdateView[] GetFirmwareUpdates(Torvozo.CashDeskServices.LoginView login);
        
        Torvozo.Services.ValidationView UpdateFirmware(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.FirmwareUpdateView update);
        
        /// <summary>
        /// Returns progress as a plain int for the same FirmwareUpdateView that was passed to
        /// UpdateFirmware.
        /// </summary>
        int GetFirmwareUpdateProgress(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.FirmwareUpdateView update);        

        /// <summary>
        /// The getter returns a MultilineStringAttributeTypeView, and SetIssuingVariableText takes
        /// a value of that same type.
        /// </summary>
        Torvozo.Services.MultilineStringAttributeTypeView GetIssuingVariableText();

        Torvozo.Services.ValidationView SetIssuingVariableText(Torvozo.Services.MultilineStringAttributeTypeView multilineString);                

        /// <summary>
        /// Returns one IssuingDeviceCapabilityEnum value and takes no context.
        /// </summary>
        Torvozo.CashDeskServices.IssuingDeviceCapabilityEnum GetIssuingDeviceCapabilities();
        
        Torvozo.CashDeskServices.IssuingDeviceInformationView GetIssuingDeviceInformations();

        /// <summary>
        /// CleanThermoHead and TestThermoHead take no arguments and answer with a ValidationView.
        /// </summary>
        Torvozo.Services.ValidationView CleanThermoHead();

        Torvozo.Services.ValidationView TestThermoHead();
    }
}
