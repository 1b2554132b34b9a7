/*
 * Exposes the cash desk's issuing operations through one shared dispatcher object, which holds a
 * list of IIssuingService implementations and hands every call to ServicesHelper. Each dispatcher
 * method packs its arguments into an object array in signature order. It passes that array, the
 * registered list and its own MethodBase to a helper, then casts the returned object to its
 * declared return type. IssuingService is a base implementation whose virtual methods return fixed
 * defaults and can trace the call, so a subclass overrides only the operations it handles.
 * Whatever RegisteredServices holds at the moment of a call is what the helper receives.
 */
using System.Reflection;
using System.Collections.Generic;
using Torvozo.Helpers;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
	/// <summary>
	/// Implements IIssuingService itself, so code that holds the interface can use the dispatcher
	/// the same way as a single service. Sealed, and its private constructor leaves MyInstance as
	/// the only way to get an instance.
	/// </summary>
	public sealed class IssuingServiceManager : IIssuingService
	{
		/// <summary>
		/// Created on the first read of MyInstance and never reset afterwards.
		/// </summary>
		private static IssuingServiceManager _myInstance;
		/// <summary>
		/// Stays null until RegisteredServices is first read. Every dispatching method reads the
		/// property rather than this field, so none of them sees null.
		/// </summary>
		private List<IIssuingService> _registeredServices;

		/// <summary>
		/// Private, so no code outside the class can create a second dispatcher with its own
		/// separate list.
		/// </summary>
		private IssuingServiceManager() { }

		public static IssuingServiceManager MyInstance
		{
			get
			{
				// The first read builds the object, and every later read returns the same
				// reference, so all callers share one RegisteredServices list.
				if (_myInstance == null) {
					_myInstance = new IssuingServiceManager();
				}
				return _myInstance;
			}
		}

		/// <summary>
		/// Returns the live list, not a copy. Adding or removing a service here changes what every
		/// later dispatched call is given.
		/// </summary>
		public List<IIssuingService> RegisteredServices
		{
			get
			{
				// Built on first access, so reading this property never yields null, even before
				// any service is registered.
				if (_registeredServices == null) {
					_registeredServices = new List<IIssuingService>();
				}
				return _registeredServices;
			}
		}
		
		/// <summary>
		/// The (int) cast unboxes the helper's result, so it needs a boxed int back. A null result
		/// would throw NullReferenceException here instead of producing a number.
		/// </summary>
		public int GetCodingDeviceWarmingUpPercent( )
		{
			// A null array stands for no arguments throughout this class. The last four methods
			// pass null inline to the same effect.
			object[] parameters = null;
			// MethodBase.GetCurrentMethod() yields the metadata of this very method, which is how
			// the helper is told which operation to forward; no method name string is passed.
			return (int)(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public IssuingConfigurationView GetIssuingConfiguration( )
		{
			object[] parameters = null;
			// A reference cast: a null result passes through as null, but an object of any other
			// type would throw InvalidCastException.
			return (IssuingConfigurationView)(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		/// <summary>
		/// GetCurrentMethod returns this overload's own MethodBase, with its one SettingsLevelEnum
		/// parameter. That lets it be told apart from the parameterless GetIssuingConfiguration
		/// above, which has the same name.
		/// </summary>
		public IssuingConfigurationView GetIssuingConfiguration( SettingsLevelEnum levelToUpdate )
		{
			// The enum value is boxed into the array. Its index must match the parameter's
			// position in the signature.
			object[] parameters = new object[] { levelToUpdate };
			return (IssuingConfigurationView)(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public ListItemView[] GetIssuingConfigurationPrinterTypes( )
		{
			object[] parameters = null;
			return (ListItemView[])(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public ListItemView[] GetIssuingConfigurationPrinterPorts( string printerTypeId )
		{
			// A single-element array; a null printerTypeId is still stored as that element rather
			// than shortening the array.
			object[] parameters = new object[] { printerTypeId };
			return (ListItemView[])(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public ListItemView[] GetIssuingConfigurationChips( IssuingConfigurationView issuingConfigurationView )
		{
			object[] parameters = new object[] { issuingConfigurationView };
			return (ListItemView[])(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public ListItemView[] GetIssuingConfigurationFeedPositions( IssuingConfigurationView issuingConfigurationView )
		{
			object[] parameters = new object[] { issuingConfigurationView };
			return (ListItemView[])(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public ListItemView[] GetAvailableIssuingMedias( IssuingConfigurationView issuingConfigurationView )
		{
			object[] parameters = new object[] { issuingConfigurationView };
			return (ListItemView[])(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public IssuingConfigurationValidationView ValidateIssuingConfiguration( IssuingConfigurationView issuingConfigurationView )
		{
			object[] parameters = new object[] { issuingConfigurationView };
			return (IssuingConfigurationValidationView)(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public CashDeskLoadingValidationView SetIssuingConfiguration( IssuingConfigurationView issuingConfigurationView )
		{
			object[] parameters = new object[] { issuingConfigurationView };
			return (CashDeskLoadingValidationView)(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public ValidationView IsRestartNeededAfterSetIssuingConfiguration( )
		{
			object[] parameters = null;
			// Goes through CallMethodWithUnion rather than CallMethod. This method and the two
			// permission checks that use CallMethodWithIntersection are the only three in this
			// class that do not call CallMethod.
			return (ValidationView)(ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public ValidationView IsIssuingConfigurationModificationAllowed( LoginView login )
		{
			object[] parameters = new object[] { login };
			// One of the two calls routed through CallMethodWithIntersection;
			// IsFirmwareUpdateAllowed is the other.
			return (ValidationView)(ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public ValidationView GetIssuingRight( LoginView login, ShiftView shift, TransactionView transaction, IssuingFunctionEnum function )
		{
			// Four entries in signature order, with the enum boxed. A parameter added to the
			// interface method must also be added here at the same index.
			object[] parameters = new object[] { login, shift, transaction, function };
			return (ValidationView)(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public IssuingPreferenceView GetIssuingPreference( LoginView login, ShiftView shift, TransactionView transaction )
		{
			object[] parameters = new object[] { login, shift, transaction };
			return (IssuingPreferenceView)(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public IssuingView StartTicketsIssuing( LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation )
		{
			object[] parameters = new object[] { login, shift, transaction, productOperation };
			return (IssuingView)(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public IssuingView[] StartBatchTicketsIssuing( LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView[] productOperations )
		{
			// The whole productOperations array is stored as one element, not spread out, so this
			// array has four entries matching the four parameters.
			object[] parameters = new object[] { login, shift, transaction, productOperations };
			return (IssuingView[])(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public ValidationView ValidateDuplicateTicketIssuing( LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation )
		{
			object[] parameters = new object[] { login, shift, transaction, productOperation };
			return (ValidationView)(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public IssuingView[] StartDuplicateTicketIssuing( LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, AttributeView[] attributes )
		{
			// Five entries, and the attributes array counts as a single one of them.
			object[] parameters = new object[] { login, shift, transaction, productOperation, attributes };
			return (IssuingView[])(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public ValidationView ValidateReceiptIssuing( LoginView login, ShiftView shift, TransactionView transaction )
		{
			object[] parameters = new object[] { login, shift, transaction };
			return (ValidationView)(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public IssuingView StartReceiptIssuing( LoginView login, ShiftView shift, TransactionView transaction )
		{
			object[] parameters = new object[] { login, shift, transaction };
			return (IssuingView)(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public void UpdateIssuing( LoginView login, ShiftView shift, TransactionView transaction, IssuingView issuing )
		{
			object[] parameters = new object[] { login, shift, transaction, issuing };
            // The helper's return value is discarded because UpdateIssuing returns nothing.
            ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters);
		}
		
		public ValidationView ContinueIssuing( LoginView login, ShiftView shift, TransactionView transaction, IssuingView issuing, IssuingStatusManagementModeEnum mode, string message )
		{
			// mode and message follow the issuing object, so the forwarded call receives all six
			// values in declaration order.
			object[] parameters = new object[] { login, shift, transaction, issuing, mode, message };
			return (ValidationView)(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}

		public ValidationView ClearIssuingWaitingQueue(LoginView login, ShiftView shift, TransactionView transaction, string message)
		{
            object[] parameters = new object[] { login, shift, transaction, message };
            return (ValidationView)(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public ProductOperationIssuingStatusView GetProductOperationIssuingStatus( LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation )
		{
			object[] parameters = new object[] { login, shift, transaction, productOperation };
			return (ProductOperationIssuingStatusView)(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public ValidationView PauseIssuing( LoginView login, ShiftView shift, TransactionView transaction )
		{
			object[] parameters = new object[] { login, shift, transaction };
			return (ValidationView)(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public ValidationView RestartIssuing( LoginView login, ShiftView shift, TransactionView transaction )
		{
			object[] parameters = new object[] { login, shift, transaction };
			return (ValidationView)(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public AttributeTypeView[] GetDuplicateTicketAttributeTypes( LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation )
		{
			object[] parameters = new object[] { login, shift, transaction, productOperation };
			return (AttributeTypeView[])(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public ValidationView IsFirmwareUpdateAllowed( LoginView login )
		{
			object[] parameters = new object[] { login };
			return (ValidationView)(ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public FirmwareUpdateView[] GetFirmwareUpdates( LoginView login )
		{
			object[] parameters = new object[] { login };
			return (FirmwareUpdateView[])(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public ValidationView UpdateFirmware( LoginView login, FirmwareUpdateView update )
		{
			object[] parameters = new object[] { login, update };
			return (ValidationView)(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public int GetFirmwareUpdateProgress( LoginView login, FirmwareUpdateView update )
		{
			object[] parameters = new object[] { login, update };
			// Unboxed to int like the warming-up percent above, with the same need for a non-null
			// boxed int.
			return (int)(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public MultilineStringAttributeTypeView GetIssuingVariableText( )
		{
			object[] parameters = null;
			return (MultilineStringAttributeTypeView)(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public ValidationView SetIssuingVariableText( MultilineStringAttributeTypeView multilineString )
		{
			object[] parameters = new object[] { multilineString };
			return (ValidationView)(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameters));
		}
		
		public IssuingDeviceCapabilityEnum GetIssuingDeviceCapabilities()
		{
			// Passes null straight to the helper instead of a local array. The cast to the enum
			// unboxes, so a null result would throw here as it would in the int-returning methods.
			return (IssuingDeviceCapabilityEnum)(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), null));
		}

		public IssuingDeviceInformationView GetIssuingDeviceInformations()
		{
			// Like the two thermo-head calls below, it builds no local array and passes null
			// inline for the empty argument list.
			return (IssuingDeviceInformationView)(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), null));
        }

		public ValidationView CleanThermoHead()
		{
            return (ValidationView)(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), null));
        }

		public ValidationView TestThermoHead()
		{
            return (ValidationView)(ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), null));
        }
    }

	/// <summary>
	/// Base implementation of IIssuingService in which every method is virtual and returns a fixed
	/// default. A concrete service can override only the operations it supports and inherit these
	/// answers for the rest.
	/// </summary>
	public class IssuingService : IIssuingService
	{
		public virtual int GetCodingDeviceWarmingUpPercent( )
		{
            // The trace is written only while TraceHelper.UseMethodCallTracking is on. The default
            // is returned either way, so switching tracking off changes nothing but the trace.
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			// Defaults to 100 when not overridden, because an int return cannot be null.
			return 100;
		}
		
		public virtual IssuingConfigurationView GetIssuingConfiguration( )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			// Reference-type results default to null, so a caller of a method that is not
			// overridden gets no view object.
			return null;
		}
		
		public virtual IssuingConfigurationView GetIssuingConfiguration( SettingsLevelEnum levelToUpdate )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual ListItemView[] GetIssuingConfigurationPrinterTypes( )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual ListItemView[] GetIssuingConfigurationPrinterPorts( string printerTypeId )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual ListItemView[] GetIssuingConfigurationChips( IssuingConfigurationView issuingConfigurationView )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual ListItemView[] GetIssuingConfigurationFeedPositions( IssuingConfigurationView issuingConfigurationView )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual ListItemView[] GetAvailableIssuingMedias( IssuingConfigurationView issuingConfigurationView )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual IssuingConfigurationValidationView ValidateIssuingConfiguration( IssuingConfigurationView issuingConfigurationView )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual CashDeskLoadingValidationView SetIssuingConfiguration( IssuingConfigurationView issuingConfigurationView )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual ValidationView IsRestartNeededAfterSetIssuingConfiguration( )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual ValidationView IsIssuingConfigurationModificationAllowed( LoginView login )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual ValidationView GetIssuingRight( LoginView login, ShiftView shift, TransactionView transaction, IssuingFunctionEnum function )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual IssuingPreferenceView GetIssuingPreference( LoginView login, ShiftView shift, TransactionView transaction )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual IssuingView StartTicketsIssuing( LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual IssuingView[] StartBatchTicketsIssuing( LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView[] productOperations )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual ValidationView ValidateDuplicateTicketIssuing( LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual IssuingView[] StartDuplicateTicketIssuing( LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, AttributeView[] attributes )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual ValidationView ValidateReceiptIssuing( LoginView login, ShiftView shift, TransactionView transaction )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual IssuingView StartReceiptIssuing( LoginView login, ShiftView shift, TransactionView transaction )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual void UpdateIssuing( LoginView login, ShiftView shift, TransactionView transaction, IssuingView issuing )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			// The one void operation: its default does nothing beyond the optional trace.
			return;
		}
		
		public virtual ValidationView ContinueIssuing( LoginView login, ShiftView shift, TransactionView transaction, IssuingView issuing, IssuingStatusManagementModeEnum mode, string message )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual ValidationView ClearIssuingWaitingQueue(LoginView login, ShiftView shift, TransactionView transaction, string message)
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}

		public virtual ProductOperationIssuingStatusView GetProductOperationIssuingStatus( LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual ValidationView PauseIssuing( LoginView login, ShiftView shift, TransactionView transaction )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual ValidationView RestartIssuing( LoginView login, ShiftView shift, TransactionView transaction )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual AttributeTypeView[] GetDuplicateTicketAttributeTypes( LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual ValidationView IsFirmwareUpdateAllowed( LoginView login )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual FirmwareUpdateView[] GetFirmwareUpdates( LoginView login )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual ValidationView UpdateFirmware( LoginView login, FirmwareUpdateView update )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual int GetFirmwareUpdateProgress( LoginView login, FirmwareUpdateView update )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			// Returns int.MinValue rather than 0, so this default cannot be confused with a
			// reported progress of 0.
			return int.MinValue;
		}

		public virtual MultilineStringAttributeTypeView GetIssuingVariableText( )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}
		
		public virtual ValidationView SetIssuingVariableText( MultilineStringAttributeTypeView multilineString )
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
			return null;
		}   
 
		public virtual IssuingDeviceCapabilityEnum GetIssuingDeviceCapabilities()
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
            // The return type is an enum and cannot be null, so the default is
            // IssuingDeviceCapabilityEnum.None.
            return IssuingDeviceCapabilityEnum.None;
		}

		public virtual IssuingDeviceInformationView GetIssuingDeviceInformations()
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
            return null;
		}

		public virtual ValidationView CleanThermoHead()
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
            return null;
		}

		public virtual ValidationView TestThermoHead()
		{
            if (TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); 
            }
            return null;
		}
    }
}
