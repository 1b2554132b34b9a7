/*
 * Declares the cash desk's serializable view classes, which carry records, settings and validation
 * outcomes, together with base service classes and service managers for tickets, tracing, reports
 * and families, and a base order service. Each ...Service class is a virtual base whose methods
 * report the call when method-call tracking is on and then return null. Each ...ServiceManager is
 * a lazily created singleton that implements the same interface and forwards each interface call
 * to ServicesHelper, passing its RegisteredServices list, the calling method's MethodBase and the
 * arguments. Callers talk to a manager, and implementations are added to its RegisteredServices
 * list. ReportServiceManager also keeps report documents it is handed until they are all closed
 * and disposed together.
 */
namespace Torvozo.CashDeskServices {
    using System;
    using System.Collections.Generic;
    using Torvozo.Helpers;
    using Torvozo.Services;
    
    
    /// <summary>
    /// Outcome of a data-carrier recycle check: an enum Value plus a free-text Message. An instance
    /// built without arguments reports AllIsOK with an empty message.
    /// </summary>
    [System.SerializableAttribute()]
    public class RecycleDataCarrierValidationView : Torvozo.Services.BaseView {
        
        /// <summary>
        /// Chains through the one-argument constructor to the full one, so a default instance ends
        /// with Value AllIsOK and Message string.Empty rather than null.
        /// </summary>
        public RecycleDataCarrierValidationView() : 
                this(RecycleDataCarrierValidationValueEnum.AllIsOK) {
        }
        
        /// <summary>
        /// Supplies string.Empty as the message, so Message only becomes null when a caller passes
        /// or sets null.
        /// </summary>
        public RecycleDataCarrierValidationView(RecycleDataCarrierValidationValueEnum value) : 
                this(value, string.Empty) {
        }
        
        /// <summary>
        /// The only constructor that assigns the properties; the other two reach it by chaining,
        /// and both properties stay settable afterwards.
        /// </summary>
        public RecycleDataCarrierValidationView(RecycleDataCarrierValidationValueEnum value, string message) {
            this.Value = value;
            this.Message = message;
        }
        
        public RecycleDataCarrierValidationValueEnum Value {
            get;
            set;
        }
        
        public string Message {
            get;
            set;
        }
    }
    
    /// <summary>
    /// Serializable notification record with an Id, a severity and a time window from FromTimestamp
    /// to ToTimestamp. It does not derive from BaseView, and its ordering uses FromTimestamp alone.
    /// </summary>
    [System.SerializableAttribute()]
    public class ServerNotificationView : IComparable<ServerNotificationView> {
        
        /// <summary>
        /// Leaves Id at Guid.Empty, Name and Description null, Severity at the enum's zero value
        /// and both timestamps at DateTime.MinValue until they are set.
        /// </summary>
        public ServerNotificationView() {
        }
        
        public Guid Id {
            get;
            set;
        }
        
        public string Name {
            get;
            set;
        }
        
        public Torvozo.CashDeskServices.SeverityTypeEnum Severity {
            get;
            set;
        }
        
        public string Description {
            get;
            set;
        }
        
        public System.DateTime FromTimestamp {
            get;
            set;
        }
        
        public System.DateTime ToTimestamp {
            get;
            set;
        }
        
        /// <summary>
        /// Orders notifications by start time only, so sorting a list puts the earliest
        /// FromTimestamp first. For example, starts of 08:00 and 09:00 give a negative result for
        /// the 08:00 one, and two notifications with the same start compare as 0 whatever their
        /// Name or ToTimestamp.
        /// </summary>
        public int CompareTo(ServerNotificationView other) {
            // Reads other.FromTimestamp directly, so comparing against a null other throws
            // NullReferenceException instead of ordering nulls first.
            return FromTimestamp.CompareTo(other.FromTimestamp);
        }
    }
    
    /// <summary>
    /// Ticket Service
    /// </summary>
    public class TicketService : ITicketService {
        
        /// <summary>
        /// Returns a ticket on file
        /// </summary>
        public virtual TicketView GetTicket(LoginView login, string ticketId) {
            // The call is reported through ServicesHelper only while
            // TraceHelper.UseMethodCallTracking is true. With tracking off, the method has no side
            // effect at all.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // Returns null. The method is virtual, so a derived class can override it to supply a
            // ticket.
            return (TicketView)(null);
        }
        
        /// <summary>
        /// Returns the Ticket ShortView
        /// </summary>
        public virtual ShortView GetTicketShortView(LoginView login, string ticketId) {
            // Same tracking guard as GetTicket: it runs once per call and is skipped entirely when
            // tracking is off.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // Returns a null ShortView, so callers of this base class must handle null.
            return (ShortView)(null);
        }
        
        /// <summary>
        /// Sets (builds) all string representations in ticketView
        /// </summary>
        public virtual ValidationView SetTicketStringRepresentations(LoginView login, TicketView ticketView) {
            // The ticketView argument is not read or modified here; only the tracking call
            // happens.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // Returns a null ValidationView rather than a success result, so a caller cannot treat
            // the absence of errors as success.
            return (ValidationView)(null);
        }
        
        /// <summary>
        /// Returns allowed actions for a ticket according to current user and process context
        /// </summary>
        public virtual TransactionActionView[] GetTicketActions(LoginView login, ShiftView shift, TicketView ticket) {
            // The login, shift and ticket arguments are not used by this base body.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // Returns null rather than an empty array, so callers that iterate the result must
            // check for null first.
            return (TransactionActionView[])(null);
        }
        
        /// <summary>
        /// Gets the Crystal ReportDocument for a ticket
        /// </summary>
        public virtual CrystalDecisions.CrystalReports.Engine.ReportDocument GetTicketReport(LoginView login, ShiftView shift, TransactionView transaction, TicketView ticket) {
            // Only reports the call when tracking is on; no report document is created or opened.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // No ReportDocument is created, so there is nothing here for a caller to close or
            // dispose.
            return (CrystalDecisions.CrystalReports.Engine.ReportDocument)(null);
        }
        
        /// <summary>
        /// Gets a linked Crystal ReportDocument
        /// </summary>
        public virtual CrystalDecisions.CrystalReports.Engine.ReportDocument GetLinkedReportDocument(LoginView login, ShiftView shift, TorvoZo.Windows.Forms.HyperLinkClickEventArgs e) {
            // The hyperlink click arguments e are ignored in this base body.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // Returns null; an override is expected to build the linked document.
            return (CrystalDecisions.CrystalReports.Engine.ReportDocument)(null);
        }
    }

    /// <summary>
    /// Ticket Service Manager
    /// </summary>
    public sealed class TicketServiceManager : ITicketService
    {
        /// <summary>
        /// Static and created on first read of MyInstance, so one manager serves the whole process.
        /// </summary>
        static TicketServiceManager _myInstance;
        /// <summary>
        /// List of implementations handed to every forwarded call. It stays null until
        /// RegisteredServices is first read.
        /// </summary>
        List<ITicketService> _registeredServices;

        /// <summary>
        /// Private, so MyInstance is the only way to obtain a TicketServiceManager.
        /// </summary>
        TicketServiceManager()
        {
        }

        /// <summary>
        /// Returns the TicketServiceManager Singleton Instance
        /// </summary>
        public static TicketServiceManager MyInstance
        {
            get
            {
                // Creates the instance on first access. Later reads return the same object, so
                // services registered through it stay registered.
                if (_myInstance == null)
                {
                    _myInstance = new TicketServiceManager();
                }
                return _myInstance;
            }
        }

        /// <summary>
        /// Returns the Registered Services
        /// </summary>
        public List<ITicketService> RegisteredServices
        {
            get
            {
                // Created on first read, so the getter never returns null. Services are registered
                // by adding them to the returned list, which is the same list the forwarding
                // methods pass on.
                if (_registeredServices == null)
                {
                    _registeredServices = new List<ITicketService>();
                }
                return _registeredServices;
            }
        }

        /// <summary>
        /// Returns a ticket on file
        /// </summary>
        public TicketView GetTicket(LoginView login, string ticketId)
        {
            // Passes the registered services, this method's own MethodBase from GetCurrentMethod
            // and the arguments in declaration order to ServicesHelper.CallMethod. It casts the
            // returned object to TicketView; null passes through the cast, while any other type
            // throws InvalidCastException.
            return (TicketView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), login, ticketId);
        }
        
        /// <summary>
        /// Returns the Ticket ShortView
        /// </summary>
        public ShortView GetTicketShortView(LoginView login, string ticketId)
        {
            // Same forwarding pattern. Here GetCurrentMethod describes GetTicketShortView, so the
            // helper receives this method's name and parameters rather than GetTicket's.
            return (ShortView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), login, ticketId);
        }
        
        /// <summary>
        /// Sets (builds) all string representations in ticketView
        /// </summary>
        public ValidationView SetTicketStringRepresentations(LoginView login, TicketView ticketView)
        {
            // Forwards the ticketView reference itself, so any changes the services make to it are
            // visible to the caller through that same object.
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), login, ticketView);
        }
        
        /// <summary>
        /// Returns allowed actions for a ticket according to current user and process context
        /// </summary>
        public TransactionActionView[] GetTicketActions(LoginView login, ShiftView shift, TicketView ticket)
        {
            // The only ticket call routed through CallMethodWithUnion instead of CallMethod. Its
            // result is cast to a TransactionActionView array.
            return (TransactionActionView[])ServicesHelper.CallMethodWithUnion(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), login, shift, ticket);
        }
        
        /// <summary>
        /// Gets the Crystal ReportDocument for a ticket
        /// </summary>
        public CrystalDecisions.CrystalReports.Engine.ReportDocument GetTicketReport(LoginView login, ShiftView shift, TransactionView transaction, TicketView ticket)
        {
            // Forwards login, shift, transaction and ticket in the same order as the parameter
            // list that GetCurrentMethod describes.
            return (CrystalDecisions.CrystalReports.Engine.ReportDocument)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), login, shift, transaction, ticket);
        }
        
        /// <summary>
        /// Gets a linked Crystal ReportDocument
        /// </summary>
        public CrystalDecisions.CrystalReports.Engine.ReportDocument GetLinkedReportDocument(LoginView login, ShiftView shift, TorvoZo.Windows.Forms.HyperLinkClickEventArgs e)
        {
            // Hands the hyperlink click arguments e to the helper unchanged, after login and
            // shift.
            return (CrystalDecisions.CrystalReports.Engine.ReportDocument)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), login, shift, e);
        }
    }
    
    /// <summary>
    /// Serializable ticket record built on BaseView's Id and StringRepresentation. SaleStatus and
    /// PermissionStatus are nullable, so an unknown status can be told apart from every enum
    /// member.
    /// </summary>
    [System.SerializableAttribute()]
    public class TicketView : Torvozo.Services.BaseView {
        
        /// <summary>
        /// Gives each new ticket a fresh GUID string as Id and an empty string representation.
        /// </summary>
        public TicketView() : 
                this(System.Guid.NewGuid().ToString(), string.Empty) {
        }
        
        /// <summary>
        /// Assigns through base to BaseView's properties. The other fields keep their defaults:
        /// null strings, null statuses and DateTime.MinValue for ValidityStartDate.
        /// </summary>
        public TicketView(string id, string stringRepresentation) {
            base.Id = id;
            base.StringRepresentation = stringRepresentation;
        }
        
        public string B2CCustomerId {
            get;
            set;
        }
        
        public string ConfirmationNumber {
            get;
            set;
        }
        
        public string DataCarrier {
            get;
            set;
        }
        
        public string PermissionSerialNumber {
            get;
            set;
        }
        
        /// <summary>
        /// Null means no sale status is known. Check HasValue before reading Value, which throws
        /// InvalidOperationException when there is no value.
        /// </summary>
        public Nullable<Torvozo.CashDeskServices.SaleStatusEnum> SaleStatus {
            get;
            set;
        }
        
        public Nullable<Torvozo.CashDeskServices.PermissionStatusEnum> PermissionStatus {
            get;
            set;
        }
        
        /// <summary>
        /// Not a nullable type, so an unset start date reads as DateTime.MinValue rather than null.
        /// </summary>
        public System.DateTime ValidityStartDate {
            get;
            set;
        }
    }
    
    /// <summary>
    /// Serializable view holding a single System.Diagnostics.TraceLevel on top of BaseView's Id and
    /// StringRepresentation.
    /// </summary>
    [System.SerializableAttribute()]
    public class TraceConfigurationView : Torvozo.Services.BaseView {
        
        /// <summary>
        /// Generates a GUID string id and an empty representation, then relies on the two-argument
        /// constructor for the level.
        /// </summary>
        public TraceConfigurationView() : 
                this(System.Guid.NewGuid().ToString(), string.Empty) {
        }
        
        /// <summary>
        /// Tracing defaults to TraceLevel.Off when no level is given.
        /// </summary>
        public TraceConfigurationView(string id, string stringRepresentation) : 
                this(id, stringRepresentation, System.Diagnostics.TraceLevel.Off) {
        }
        
        /// <summary>
        /// The full constructor; it writes Id and StringRepresentation through base and stores the
        /// level as given.
        /// </summary>
        public TraceConfigurationView(string id, string stringRepresentation, System.Diagnostics.TraceLevel traceLevel) {
            base.Id = id;
            base.StringRepresentation = stringRepresentation;
            this.TraceLevel = traceLevel;
        }
        
        public System.Diagnostics.TraceLevel TraceLevel {
            get;
            set;
        }
    }

    /// <summary>
    /// Result of validating a trace configuration: an enum Value and a Message. A default instance
    /// means AllIsOK with an empty message.
    /// </summary>
    [System.SerializableAttribute()]
    public class TraceConfigurationValidationView : Torvozo.Services.BaseView {
        
        /// <summary>
        /// Chains to the one-argument constructor, which supplies string.Empty as the message.
        /// </summary>
        public TraceConfigurationValidationView() : 
                this(TraceConfigurationValidationValueEnum.AllIsOK) {
        }
        
        public TraceConfigurationValidationView(TraceConfigurationValidationValueEnum value) : 
                this(value, string.Empty) {
        }
        
        /// <summary>
        /// Assigns both properties; the shorter constructors all end here.
        /// </summary>
        public TraceConfigurationValidationView(TraceConfigurationValidationValueEnum value, string message) {
            this.Value = value;
            this.Message = message;
        }
        
        public TraceConfigurationValidationValueEnum Value {
            get;
            set;
        }
        
        public string Message {
            get;
            set;
        }
    }

    /// <summary>
    /// Trace Service Manager
    /// </summary>
    public sealed class TraceServiceManager : ITraceService
    {
        /// <summary>
        /// Static singleton slot. It is assigned once, on the first read of MyInstance.
        /// </summary>
        static TraceServiceManager _myInstance;
        /// <summary>
        /// Implementations that receive the forwarded trace calls. The field starts null and is
        /// created by RegisteredServices.
        /// </summary>
        List<ITraceService> _registeredServices;

        /// <summary>
        /// Private, so instances only come from MyInstance.
        /// </summary>
        TraceServiceManager()
        {
        }

        /// <summary>
        /// Returns the TraceServiceManager Singleton Instance
        /// </summary>
        public static TraceServiceManager MyInstance
        {
            get
            {
                // First access creates the manager; every later access returns that same instance.
                if (_myInstance == null)
                {
                    _myInstance = new TraceServiceManager();
                }
                return _myInstance;
            }
        }

        /// <summary>
        /// Returns the Registered Services
        /// </summary>
        public List<ITraceService> RegisteredServices
        {
            get
            {
                // Lazily created, so RegisteredServices never returns null, and items added to it
                // are used by every later forwarded call.
                if (_registeredServices == null)
                {
                    _registeredServices = new List<ITraceService>();
                }
                return _registeredServices;
            }
        }

        /// <summary>
        /// Gets the TraceConfigurationView by using the overall configuration
        /// </summary>
        public TraceConfigurationView GetTraceConfiguration()
        {
            // Passes null where the other calls pass their arguments, because this overload has
            // none. The helper still receives the MethodBase of the parameterless overload.
            return (TraceConfigurationView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), null);
        }
        
        /// <summary>
        /// Gets the TraceConfigurationView by using the overall configuration applying settings from persistence to the specified level
        /// </summary>
        public TraceConfigurationView GetTraceConfiguration(SettingsLevelEnum levelToUpdate)
        {
            // GetCurrentMethod here describes the overload that takes SettingsLevelEnum, so the
            // two GetTraceConfiguration overloads reach the helper as different MethodBase
            // objects.
            return (TraceConfigurationView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), levelToUpdate);
        }
        
        /// <summary>
        /// Validates the TraceConfigurationView
        /// </summary>
        public TraceConfigurationValidationView ValidateTraceConfiguration(TraceConfigurationView traceConfigurationView)
        {
            // Returns a TraceConfigurationValidationView rather than the general ValidationView,
            // so the cast target differs from SetTraceConfiguration's.
            return (TraceConfigurationValidationView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), traceConfigurationView);
        }
        
        /// <summary>
        /// Sets the TraceConfigurationView by using the overall configuration
        /// </summary>
        public ValidationView SetTraceConfiguration(TraceConfigurationView traceConfigurationView)
        {
            // Forwards the same view type that ValidateTraceConfiguration takes, but casts the
            // result to the general ValidationView.
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), traceConfigurationView);
        }
        
        /// <summary>
        /// Determines whether the trace configuration modification is allowed
        /// </summary>
        public ValidationView IsTraceConfigurationModificationAllowed(LoginView login)
        {
            // The only trace call routed through CallMethodWithIntersection; every other forwarded
            // trace call uses CallMethod.
            return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), login);
        }
        
        /// <summary>
        /// Returns the trace file
        /// </summary>
        public byte[] GetTraceFileInBytes(LoginView login)
        {
            // The helper's result is cast to a byte array; a null result stays null.
            return (byte[])ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), login);
        }

        /// <summary>
        /// Returns the trace file in html format
        /// </summary>
        public string GetTraceFilePathInHtml(LoginView login)
        {
            // The result is cast to string; a non-string result would throw InvalidCastException.
            return (string)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), login);
        }

        /// <summary>
        /// Gets the full EMail body text for sending the error report
        /// </summary>
        public string GetEMailBody(LoginView login)
        {
            // Forwarded like the other login-only trace calls, with the result cast to string.
            return (string)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), login);
        }

        /// <summary>
        /// Clears all the trace data
        /// </summary>
        public ValidationView ClearTraceData(LoginView login)
        {
            // Forwards only login and returns whatever ValidationView the helper produces.
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), login);
        }
    }
    
    /// <summary>
    /// Trace Service
    /// </summary>
    public class TraceService : ITraceService {
        
        /// <summary>
        /// Gets the TraceConfigurationView by using the overall configuration
        /// </summary>
        public virtual TraceConfigurationView GetTraceConfiguration() {
            // Reports the parameterless overload when tracking is on; nothing else happens.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // Returns null instead of a configuration with default values.
            return (TraceConfigurationView)(null);
        }
        
        /// <summary>
        /// Gets the TraceConfigurationView by using the overall configuration applying settings from persistence to the specified level
        /// </summary>
        public virtual TraceConfigurationView GetTraceConfiguration(SettingsLevelEnum levelToUpdate) {
            // The levelToUpdate argument is not read here.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // Returns null, like the parameterless overload.
            return (TraceConfigurationView)(null);
        }
        
        /// <summary>
        /// Validates the TraceConfigurationView
        /// </summary>
        public virtual TraceConfigurationValidationView ValidateTraceConfiguration(TraceConfigurationView traceConfigurationView) {
            // The view passed in is neither inspected nor changed by this base body.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // Returns null instead of an AllIsOK result, so callers cannot read the absence of
            // errors as validity.
            return (TraceConfigurationValidationView)(null);
        }
        
        /// <summary>
        /// Sets the TraceConfigurationView by using the overall configuration
        /// </summary>
        public virtual ValidationView SetTraceConfiguration(TraceConfigurationView traceConfigurationView) {
            // No settings are stored; the call is only traced when tracking is on.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // Returns null; an override would supply the real outcome.
            return (ValidationView)(null);
        }
        
        /// <summary>
        /// Determines whether the trace configuration modification is allowed
        /// </summary>
        public virtual ValidationView IsTraceConfigurationModificationAllowed(LoginView login) {
            // Tracking guard as in the other methods of this class.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // Returns null rather than a result that allows or forbids the change.
            return (ValidationView)(null);
        }
        
        /// <summary>
        /// Returns the trace file
        /// </summary>
        public virtual byte[] GetTraceFileInBytes(LoginView login) {
            // No file is read here; only the tracking call happens.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // Returns a null array, not an empty one.
            return (byte[])(null);
        }
        
        /// <summary>
        /// Returns the trace file in html format
        /// </summary>
        public virtual string GetTraceFilePathInHtml(LoginView login) {
            // Tracking guard only; no file path is produced.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // Returns a null path string.
            return (string)(null);
        }
        
        /// <summary>
        /// Gets the full EMail body text for sending the error report
        /// </summary>
        public virtual string GetEMailBody(LoginView login) {
            // Tracking guard only; no mail text is built.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // Returns null rather than an empty body.
            return (string)(null);
        }
        
        /// <summary>
        /// Clears all the trace data
        /// </summary>
        public virtual ValidationView ClearTraceData(LoginView login) {
            // No trace data is touched by this base body.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // Returns null rather than a success result.
            return (ValidationView)(null);
        }
    }
    
    /// <summary>
    /// Printer and issuing settings for one SettingsLevelEnum level, stored by ConfigurationView's
    /// base constructor. There is no parameterless constructor, so every instance is created with a
    /// level.
    /// </summary>
    [System.SerializableAttribute()]
    public class IssuingConfigurationView : Torvozo.Services.ConfigurationView {
        
        /// <summary>
        /// Generates a GUID id and an empty representation, then takes the next constructor's
        /// defaults.
        /// </summary>
        public IssuingConfigurationView(Torvozo.Services.SettingsLevelEnum level) : 
                this(System.Guid.NewGuid().ToString(), string.Empty, level) {
        }
        
        /// <summary>
        /// Defaults: local printer on, empty printer type, port and server, intensity 100 for
        /// keycard print, keycard erase and barcode print, and both soft eject and
        /// erase-before-issuing off.
        /// </summary>
        public IssuingConfigurationView(string id, string stringRepresentation, Torvozo.Services.SettingsLevelEnum level) : 
                this(id, stringRepresentation, level, true, string.Empty, string.Empty, string.Empty, 100, 100, 100, false, false) {
        }
        
        /// <summary>
        /// Hands id, representation and level to ConfigurationView before the body runs, then
        /// copies each remaining parameter to its property without range checks on the intensities.
        /// </summary>
        public IssuingConfigurationView(string id, string stringRepresentation, Torvozo.Services.SettingsLevelEnum level, bool useLocalPrinter, string printerTypeId, string printerPortId, string printerServer, int keycardPrintIntensity, int keycardEraseIntensity, int barcodePrintIntensity, bool ticketSoftEject, bool eraseImprintBeforeIssuing) : 
                base(id, stringRepresentation, level) {
            this.UseLocalPrinter = useLocalPrinter;
            this.PrinterTypeId = printerTypeId;
            this.PrinterPortId = printerPortId;
            this.PrinterServer = printerServer;
            this.KeycardPrintIntensity = keycardPrintIntensity;
            this.KeycardEraseIntensity = keycardEraseIntensity;
            this.BarcodePrintIntensity = barcodePrintIntensity;
            this.TicketSoftEject = ticketSoftEject;
            this.EraseImprintBeforeIssuing = eraseImprintBeforeIssuing;
            // Both feed positions are always set to Manual, because no constructor parameter
            // covers them; they can only be changed through the setters afterwards.
            this.FeedPositionsForKeycards = Torvozo.CashDeskServices.FeedPositionEnum.Manual;
            this.FeedPositionsForBarcodes = Torvozo.CashDeskServices.FeedPositionEnum.Manual;
        }
        
        public bool UseLocalPrinter {
            get;
            set;
        }
        
        public string PrinterTypeId {
            get;
            set;
        }
        
        public string PrinterPortId {
            get;
            set;
        }
        
        public string PrinterServer {
            get;
            set;
        }
        
        public int KeycardPrintIntensity {
            get;
            set;
        }
        
        public int KeycardEraseIntensity {
            get;
            set;
        }
        
        public int BarcodePrintIntensity {
            get;
            set;
        }
        
        public bool TicketSoftEject {
            get;
            set;
        }
        
        /// <summary>
        /// No constructor assigns this, so it starts false.
        /// </summary>
        public bool ReadSerialNumberOnly {
            get;
            set;
        }
        
        public bool EraseImprintBeforeIssuing {
            get;
            set;
        }
        
        public Torvozo.CashDeskServices.FeedPositionEnum FeedPositionsForKeycards {
            get;
            set;
        }
        
        public Torvozo.CashDeskServices.FeedPositionEnum FeedPositionsForBarcodes {
            get;
            set;
        }
        
        /// <summary>
        /// Both configuration arrays start null, not empty, so code reading them must handle null.
        /// </summary>
        public IssuingMediaConfigurationView[] IssuingMediaConfigurations {
            get;
            set;
        }
        
        public IssuingMediaPrintConfigurationView[] IssuingMediaPrintConfigurations {
            get;
            set;
        }
        
        /// <summary>
        /// BatchPrintCut, BarcodeInfraredRead and BarcodeVerification are also left at their
        /// defaults: the enum's zero value and false.
        /// </summary>
        public Torvozo.CashDeskServices.BatchPrintCutEnum BatchPrintCut {
            get;
            set;
        }
        
        public bool BarcodeInfraredRead {
            get;
            set;
        }
        
        public bool BarcodeVerification {
            get;
            set;
        }
    }

    /// <summary>
    /// Result of validating an issuing configuration: an enum Value and a Message, with AllIsOK and
    /// an empty message as the default.
    /// </summary>
    [System.SerializableAttribute()]
    public class IssuingConfigurationValidationView : Torvozo.Services.BaseView {
        
        /// <summary>
        /// Chains through the one-argument constructor to the assigning one.
        /// </summary>
        public IssuingConfigurationValidationView() : 
                this(IssuingConfigurationValidationValueEnum.AllIsOK) {
        }
        
        public IssuingConfigurationValidationView(IssuingConfigurationValidationValueEnum value) : 
                this(value, string.Empty) {
        }
        
        /// <summary>
        /// Stores the value and message as given; a null message is kept.
        /// </summary>
        public IssuingConfigurationValidationView(IssuingConfigurationValidationValueEnum value, string message) {
            this.Value = value;
            this.Message = message;
        }
        
        public IssuingConfigurationValidationValueEnum Value {
            get;
            set;
        }
        
        public string Message {
            get;
            set;
        }
    }
    
    /// <summary>
    /// Outcome of a login check, built the same way as the other validation views here: a default
    /// instance is AllIsOK with an empty message.
    /// </summary>
    [System.SerializableAttribute()]
    public class LoginValidationView : Torvozo.Services.BaseView {
        
        public LoginValidationView() : 
                this(LoginValidationValueEnum.AllIsOK) {
        }
        
        /// <summary>
        /// Supplies string.Empty as the message.
        /// </summary>
        public LoginValidationView(LoginValidationValueEnum value) : 
                this(value, string.Empty) {
        }
        
        /// <summary>
        /// The only constructor that sets Value and Message.
        /// </summary>
        public LoginValidationView(LoginValidationValueEnum value, string message) {
            this.Value = value;
            this.Message = message;
        }
        
        public LoginValidationValueEnum Value {
            get;
            set;
        }
        
        public string Message {
            get;
            set;
        }
    }

    /// <summary>
    /// Connection settings for one online service: type, server, port, whether to use a secured
    /// protocol, service address and timeout.
    /// </summary>
    [System.SerializableAttribute()]
    public class OnLineServiceView : Torvozo.Services.BaseView {
        
        /// <summary>
        /// Passes null for both id and stringRepresentation, unlike TicketView and
        /// InvoiceReportView, which generate a GUID id by default.
        /// </summary>
        public OnLineServiceView() : 
                this(null, null) {
        }
        
        /// <summary>
        /// Defaults to type Standard, an empty server and service address, port 0, no secured
        /// protocol and a timeout of 0 seconds.
        /// </summary>
        public OnLineServiceView(string id, string stringRepresentation) : 
                this(id, stringRepresentation, OnLineServiceTypeEnum.Standard, string.Empty, 0, false, string.Empty, 0) {
        }
        
        /// <summary>
        /// Stores each argument as given without range checks, so a port outside 0 to 65535 or a
        /// negative timeout is kept unchanged.
        /// </summary>
        public OnLineServiceView(string id, string stringRepresentation, OnLineServiceTypeEnum type, string server, int portNumber, bool useSecuredProtocol, string serviceAddress, int timeoutInSeconds) {
            base.Id = id;
            base.StringRepresentation = stringRepresentation;
            this.Type = type;
            this.Server = server;
            this.PortNumber = portNumber;
            this.UseSecuredProtocol = useSecuredProtocol;
            this.ServiceAddress = serviceAddress;
            this.TimeoutInSeconds = timeoutInSeconds;
        }
        
        public OnLineServiceTypeEnum Type {
            get;
            set;
        }
        
        public string Server {
            get;
            set;
        }
        
        public int PortNumber {
            get;
            set;
        }
        
        public bool UseSecuredProtocol {
            get;
            set;
        }
        
        public string ServiceAddress {
            get;
            set;
        }
        
        public int TimeoutInSeconds {
            get;
            set;
        }
    }

    /// <summary>
    /// Describes one firmware update for a device: the device and sub-device ids, the current and
    /// new version strings, and a file name.
    /// </summary>
    [System.SerializableAttribute()]
    public class FirmwareUpdateView : Torvozo.Services.BaseView {
        
        /// <summary>
        /// Sets nothing, so DeviceId is 0 and every string is null until assigned.
        /// </summary>
        public FirmwareUpdateView() {
        }
        
        public int DeviceId {
            get;
            set;
        }
        
        public string SubDeviceId {
            get;
            set;
        }
        
        public string CurrentVersion {
            get;
            set;
        }
        
        public string NewVersion {
            get;
            set;
        }
        
        public string Filename {
            get;
            set;
        }
    }

    /// <summary>
    /// Invoice report options: production mode, number of copies, and flags for addressee capture,
    /// keycard serial number display and confirmation.
    /// </summary>
    [System.SerializableAttribute()]
    public class InvoiceReportView : Torvozo.Services.BaseView {
        
        /// <summary>
        /// Generates a GUID string id and an empty representation.
        /// </summary>
        public InvoiceReportView() : 
                this(System.Guid.NewGuid().ToString(), string.Empty) {
        }
        
        /// <summary>
        /// Defaults: production mode None, zero copies and all three flags off.
        /// </summary>
        public InvoiceReportView(string id, string stringRepresentation) : 
                this(id, stringRepresentation, InvoiceProductionModeEnum.None, 0, false, false, false) {
        }
        
        /// <summary>
        /// Copies each argument to its property; CopiesQuantity is taken as given, including zero
        /// or negative values.
        /// </summary>
        public InvoiceReportView(string id, string stringRepresentation, InvoiceProductionModeEnum productionMode, int copiesQuantity, bool addresseeCapture, bool keycardSerialNumberDisplay, bool withConfirmation) {
            base.Id = id;
            base.StringRepresentation = stringRepresentation;
            this.ProductionMode = productionMode;
            this.CopiesQuantity = copiesQuantity;
            this.AddresseeCapture = addresseeCapture;
            this.KeycardSerialNumberDisplay = keycardSerialNumberDisplay;
            this.ProductionMode = productionMode;
            this.WithConfirmation = withConfirmation;
        }
        
        public InvoiceProductionModeEnum ProductionMode {
            get;
            set;
        }
        
        public int CopiesQuantity {
            get;
            set;
        }
        
        public bool AddresseeCapture {
            get;
            set;
        }
        
        public bool KeycardSerialNumberDisplay {
            get;
            set;
        }
        
        public bool WithConfirmation {
            get;
            set;
        }
    }

    /// <summary>
    /// Outcome of validating the online configuration: an enum Value and a Message, AllIsOK with an
    /// empty message by default.
    /// </summary>
    [System.SerializableAttribute()]
    public class OnLineConfigurationValidationView : Torvozo.Services.BaseView {
        
        /// <summary>
        /// Chains through the one-argument constructor, which adds string.Empty as the message.
        /// </summary>
        public OnLineConfigurationValidationView() : 
                this(OnLineConfigurationValidationValueEnum.AllIsOK) {
        }
        
        public OnLineConfigurationValidationView(OnLineConfigurationValidationValueEnum value) : 
                this(value, string.Empty) {
        }
        
        /// <summary>
        /// Assigns both properties; the other constructors end here.
        /// </summary>
        public OnLineConfigurationValidationView(OnLineConfigurationValidationValueEnum value, string message) {
            this.Value = value;
            this.Message = message;
        }
        
        public OnLineConfigurationValidationValueEnum Value {
            get;
            set;
        }
        
        public string Message {
            get;
            set;
        }
    }

    /// <summary>
    /// Report Service
    /// </summary>
    public class ReportService : IReportService {
        
        /// <summary>
        /// Returns a list of ReportView by specified reportType.
        /// </summary>
        public virtual ReportView[] GetReports(LoginView login, ShiftView shift, Torvozo.Services.ReportTypeEnum reportType) {
            // Tracking guard: the call is reported only while TraceHelper.UseMethodCallTracking is
            // true.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // Returns null rather than an empty list of reports.
            return (ReportView[])(null);
        }
        
        /// <summary>
        /// Gets a list of ReportAttributeTypes
        /// </summary>
        public virtual AttributeTypeView[] GetReportAttributeTypes(LoginView login, ShiftView shift, ReportView report) {
            // The report argument is not inspected here.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // Returns a null array of attribute types.
            return (AttributeTypeView[])(null);
        }
        
        /// <summary>
        /// Gets the Crystal ReportDocument for a report
        /// </summary>
        public virtual CrystalDecisions.CrystalReports.Engine.ReportDocument GetReportDocument(LoginView login, ShiftView shift, ReportView report, Torvozo.Services.AttributeView[] attributes, Torvozo.Services.AttributeView[] addressee) {
            // Neither attributes nor addressee is read by this base body.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // No document is created, so the manager has nothing to keep for later disposal.
            return (CrystalDecisions.CrystalReports.Engine.ReportDocument)(null);
        }
        
        /// <summary>
        /// Gets the EMailView for a report with attachment
        /// </summary>
        public virtual Torvozo.Services.EMailView GetReportEMail(LoginView login, ShiftView shift, ReportView report, Torvozo.Services.AttributeView[] attributes, Torvozo.Services.AttributeView[] addressee) {
            // Tracking guard only; no mail or attachment is built.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // Returns a null EMailView.
            return (Torvozo.Services.EMailView)(null);
        }
    }
    
    /// <summary>
    /// Report Service Manager
    /// </summary>
    public sealed class ReportServiceManager : IReportService
    {
        /// <summary>
        /// Singleton slot, assigned on the first read of MyInstance.
        /// </summary>
        static ReportServiceManager _myInstance;
        /// <summary>
        /// Report implementations that receive the forwarded calls; created lazily by
        /// RegisteredServices.
        /// </summary>
        List<IReportService> _registeredServices;

        /// <summary>
        /// Private, so MyInstance is the only source of a ReportServiceManager.
        /// </summary>
        ReportServiceManager()
        {
        }

        /// <summary>
        /// Returns the ReportServiceManager Singleton Instance
        /// </summary>
        public static ReportServiceManager MyInstance
        {
            get
            {
                // Creates the manager on first access. Because there is only one, the used-report
                // list below is shared by every caller.
                if (_myInstance == null)
                {
                    _myInstance = new ReportServiceManager();
                }
                return _myInstance;
            }
        }

        /// <summary>
        /// Returns the Registered Services
        /// </summary>
        public List<IReportService> RegisteredServices
        {
            get
            {
                // Created on first read, so it is never null when returned, and services added to
                // it are seen by each forwarded call.
                if (_registeredServices == null)
                {
                    _registeredServices = new List<IReportService>();
                }
                return _registeredServices;
            }
        }

        /// <summary>
        /// Returns the ReportView
        /// </summary>
        public ReportView[] GetReports(LoginView login, ShiftView shift, Torvozo.Services.ReportTypeEnum reportType)
        {
            // Forwards login, shift and reportType and casts the result to a ReportView array.
            return (ReportView[])ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), login, shift, reportType);
        }
        
        /// <summary>
        /// Returns the ReportAttributeTypeView
        /// </summary>
        public AttributeTypeView[] GetReportAttributeTypes(LoginView login, ShiftView shift, ReportView report)
        {
            // Forwards the chosen report with login and shift, and casts the result to an
            // AttributeTypeView array.
            return (AttributeTypeView[])ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), login, shift, report);
        }
        
        /// <summary>
        /// Gets the Crystal ReportDocument for a report
        /// </summary>
        public CrystalDecisions.CrystalReports.Engine.ReportDocument GetReportDocument(LoginView login, ShiftView shift, ReportView report, Torvozo.Services.AttributeView[] attributes, Torvozo.Services.AttributeView[] addressee)
        {
            // Returns the helper's document as is. Callers can pass it to UseReport so that
            // DontUseAnyMoreReports later closes and disposes it.
            return (CrystalDecisions.CrystalReports.Engine.ReportDocument)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), login, shift, report, attributes, addressee);
        }
        
        /// <summary>
        /// Gets the EMailView for a report with attachment
        /// </summary>
        public Torvozo.Services.EMailView GetReportEMail(LoginView login, ShiftView shift, ReportView report, Torvozo.Services.AttributeView[] attributes, Torvozo.Services.AttributeView[] addressee)
        {
            // Forwards the same five arguments as GetReportDocument but casts the result to
            // EMailView.
            return (Torvozo.Services.EMailView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), login, shift, report, attributes, addressee);
        }
        
        /// <summary>
        /// Report documents handed out to a window, kept until DontUseAnyMoreReports releases them.
        /// </summary>
        List<CrystalDecisions.CrystalReports.Engine.ReportDocument> _usedReports = new List<CrystalDecisions.CrystalReports.Engine.ReportDocument>();
        
        /// <summary>
        /// Keeps a report document in use (a null one, when no service gave any, is not kept).
        /// </summary>
        public void UseReport(CrystalDecisions.CrystalReports.Engine.ReportDocument report)
        {
            // Skips null and any document already in the list, as judged by Contains, so handing
            // over the same document twice still leads to one Close and Dispose.
            if (report != null && !_usedReports.Contains(report))
            {
                _usedReports.Add(report);
            }
        }
        
        /// <summary>
        /// Closes and disposes every report document kept by UseReport.
        /// </summary>
        public void DontUseAnyMoreReports()
        {
            // Closes and then disposes each document, in the order the documents were added.
            foreach (CrystalDecisions.CrystalReports.Engine.ReportDocument report in _usedReports)
            {
                report.Close();
                report.Dispose();
            }
            // Emptying the list means a second call finds nothing to release. If Close or Dispose
            // throws, the loop stops before this line, and the list keeps every document,
            // including those already released.
            _usedReports.Clear();
        }
    }

    /// <summary>
    /// Family Service Manager
    /// </summary>
    public sealed class FamilyServiceManager : IFamilyService
    {
        /// <summary>
        /// Static singleton slot, filled on the first read of MyInstance.
        /// </summary>
        static FamilyServiceManager _myInstance;
        /// <summary>
        /// Family implementations that receive forwarded calls; the list stays null until
        /// RegisteredServices is read.
        /// </summary>
        List<IFamilyService> _registeredServices;

        /// <summary>
        /// Private, so MyInstance is the only way to get the manager.
        /// </summary>
        FamilyServiceManager()
        {
        }

        /// <summary>
        /// Returns the FamilyServiceManager Singleton Instance
        /// </summary>
        public static FamilyServiceManager MyInstance
        {
            get
            {
                // Creates the manager once; later reads return the same instance and its
                // registrations.
                if (_myInstance == null)
                {
                    _myInstance = new FamilyServiceManager();
                }
                return _myInstance;
            }
        }

        /// <summary>
        /// Returns the Registered Services
        /// </summary>
        public List<IFamilyService> RegisteredServices
        {
            get
            {
                // Created on first read so the getter never returns null; services are registered
                // by adding them to this list.
                if (_registeredServices == null)
                {
                    _registeredServices = new List<IFamilyService>();
                }
                return _registeredServices;
            }
        }

        /// <summary>
        /// Returns a family on file
        /// </summary>
        public FamilyView GetFamily(LoginView login, string familyId)
        {
            // Passes the registered services, this method's MethodBase, login and familyId to
            // ServicesHelper.CallMethod, and casts the result to FamilyView.
            return (FamilyView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), login, familyId);
        }
    }
    
    /// <summary>
    /// Family Service
    /// </summary>
    public class FamilyService : IFamilyService {
        
        /// <summary>
        /// Returns a family on file
        /// </summary>
        public virtual FamilyView GetFamily(LoginView login, string familyId) {
            // Reports the call only when tracking is on.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // Returns null; the virtual method can be overridden to look up the family.
            return (FamilyView)(null);
        }
    }
    
    /// <summary>
    /// Order Service
    /// </summary>
    public class OrderService : IOrderService {
        
        /// <summary>
        /// Returns an order on file
        /// </summary>
        public virtual OrderView GetOrder(LoginView login, string orderId) {
            // Tracking guard, the same as in every method of this class.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // Returns null rather than an empty order.
            return (OrderView)(null);
        }
        
        /// <summary>
        /// Returns the Order ShortView
        /// </summary>
        public virtual ShortView GetOrderShortView(LoginView login, string orderId) {
            // The orderId argument is not used by this base body.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // Returns a null ShortView.
            return (ShortView)(null);
        }
        
        /// <summary>
        /// Returns an OrderPayment on file
        /// </summary>
        public virtual OrderPaymentView GetOrderPayment(LoginView login, string orderPaymentId) {
            // Tracking guard only; no payment is looked up.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // Returns null for the payment.
            return (OrderPaymentView)(null);
        }
        
        /// <summary>
        /// Returns the OrderPayment ShortView
        /// </summary>
        public virtual ShortView GetOrderPaymentShortView(LoginView login, string orderPaymentId) {
            // Tracking guard only.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // Returns a null ShortView for the payment.
            return (ShortView)(null);
        }
        
        /// <summary>
        /// Updates order attributes from shift transaction
        /// </summary>
        public virtual ValidationView UpdateOrderFromShift(LoginView login, ShiftView shift, TransactionView transaction, OrderView order) {
            // The order, shift and transaction are left untouched here.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // Returns null rather than a success result.
            return (ValidationView)(null);
        }
        
        /// <summary>
        /// Updates shift attributes from order
        /// </summary>
        public virtual ValidationView UpdateShiftFromOrder(LoginView login, ShiftView shift, TransactionView transaction, OrderView order) {
            // Tracking guard only; the shift is not updated.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // Returns null, the same as the order update above.
            return (ValidationView)(null);
        }
        
        /// <summary>
        /// Updates shift attributes from order payment
        /// </summary>
        public virtual ValidationView UpdateShiftFromOrderPayment(LoginView login, ShiftView shift, TransactionView transaction, OrderPaymentView orderPayment) {
            // The orderPayment argument is not read in this base body.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // Returns null instead of a validation outcome.
            return (ValidationView)(null);
        }
        
        /// <summary>
        /// Determines whether an order is a quote and has a mailable print media
        /// </summary>
        public virtual ValidationView IsQuoteAndMailable(LoginView login, OrderView order) {
            // Tracking guard only; the order is not inspected.
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodBase.GetCurrentMethod());
            // Returns null rather than a positive or negative answer, so callers must treat null
            // as a separate case.
            return (ValidationView)(null);
        }
    }
}
