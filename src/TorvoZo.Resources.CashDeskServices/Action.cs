/*
 * Defines fixed text keys for the cash-desk services resources, grouped into three static classes
 * for actions, objects and status entries. Every key is one full string made of a shared prefix, a
 * group segment ending in a dot, and an item name, often two words joined by a hyphen. The classes
 * hold only constants, so they keep no state and need no setup or call order. Because the values
 * are const, the compiler copies them into each assembly that uses them.
 */
namespace TorvoZo.Resources.CashDeskServices
{
    using System;
    using System.Runtime;

    /// <summary>
    /// Keys under the Actions. segment. Inside this namespace the simple name Action binds to this
    /// class rather than System.Action, so delegate code written here has to spell out
    /// System.Action.
    /// </summary>
    public static class Action
    {
        /// <summary>
        /// Holds the common prefix that every constant in this class begins with; the constants
        /// below write that prefix out in full rather than joining it to a suffix.
        /// </summary>
        private const string KEY = "TorvoZo.Resources.CashDeskServices.Actions.";
        /// <summary>
        /// Each value is the literal key text. Since these are const, changing one means rebuilding
        /// every assembly that refers to it, or that assembly keeps the old text.
        /// </summary>
        public const string AddCancel = "TorvoZo.Resources.CashDeskServices.Actions.Add-Cancel";
        public const string AddDelete = "TorvoZo.Resources.CashDeskServices.Actions.Add-Delete";
        public const string AssistanceConfiguration = "TorvoZo.Resources.CashDeskServices.Actions.Assistance-Configuration";
        public const string Assistance = "TorvoZo.Resources.CashDeskServices.Actions.Assistance";
        public const string Break = "TorvoZo.Resources.CashDeskServices.Actions.Break";
        public const string CashDeskAdd = "TorvoZo.Resources.CashDeskServices.Actions.CashDesk-Add";
        public const string CashDeskEdit = "TorvoZo.Resources.CashDeskServices.Actions.CashDesk-Edit";
        public const string CashDeskNew = "TorvoZo.Resources.CashDeskServices.Actions.CashDesk-New";
        /// <summary>
        /// This key has no hyphen between its words, unlike CashDesk-Add, CashDesk-Edit and
        /// CashDesk-New above, so any text compared with it must match exactly as written.
        /// </summary>
        public const string CashDeskPreferences = "TorvoZo.Resources.CashDeskServices.Actions.CashDeskPreferences";
        public const string CashDrawerErase = "TorvoZo.Resources.CashDeskServices.Actions.CashDrawer-Erase";
        /// <summary>
        /// Erase-Minus and Erase-Plus add a third segment after CashDrawer-Erase, but each is its
        /// own complete string and not built from CashDrawerErase.
        /// </summary>
        public const string CashDrawerEraseMinus = "TorvoZo.Resources.CashDeskServices.Actions.CashDrawer-Erase-Minus";
        public const string CashDrawerErasePlus = "TorvoZo.Resources.CashDeskServices.Actions.CashDrawer-Erase-Plus";
        public const string CashDrawerExport = "TorvoZo.Resources.CashDeskServices.Actions.CashDrawer-Export";
        public const string CashDrawerImport = "TorvoZo.Resources.CashDeskServices.Actions.CashDrawer-Import";
        /// <summary>
        /// A separate key from the Import and Export entries above; its value is
        /// CashDrawer-Import-Export, not a combination of those two strings.
        /// </summary>
        public const string CashDrawerImportExport = "TorvoZo.Resources.CashDeskServices.Actions.CashDrawer-Import-Export";
        public const string ClientServerConfiguration = "TorvoZo.Resources.CashDeskServices.Actions.ClientServer-Configuration";
        public const string CodingUnitConfiguration = "TorvoZo.Resources.CashDeskServices.Actions.CodingUnit-Configuration";
        public const string CodingUnitUpload = "TorvoZo.Resources.CashDeskServices.Actions.CodingUnit-Upload";
        public const string CodingUnitMaintenance = "TorvoZo.Resources.CashDeskServices.Actions.CodingUnit-Maintenance";
        public const string LetterLabelConfiguration = "TorvoZo.Resources.CashDeskServices.Actions.LetterLabel-Configuration";
        public const string LoginConfiguration = "TorvoZo.Resources.CashDeskServices.Actions.Login-Configuration";
        public const string PrintSetting = "TorvoZo.Resources.CashDeskServices.Actions.PrintSetting";
        /// <summary>
        /// The field name says Navigation but the key segment is Select-NavigateDown (and
        /// Select-NavigateUp below). Callers receive the value, so renaming the field leaves the
        /// key unchanged.
        /// </summary>
        public const string SelectNavigationDown = "TorvoZo.Resources.CashDeskServices.Actions.Select-NavigateDown";
        public const string SelectNavigationUp = "TorvoZo.Resources.CashDeskServices.Actions.Select-NavigateUp";
        public const string TicketConfiguration = "TorvoZo.Resources.CashDeskServices.Actions.Ticket-Configuration";
        public const string TicketRecycle = "TorvoZo.Resources.CashDeskServices.Actions.Ticket-Recycle";
        public const string TraceView = "TorvoZo.Resources.CashDeskServices.Actions.Trace-View";
        public const string OrderEdit = "TorvoZo.Resources.CashDeskServices.Actions.Order-Edit";
        public const string AtConfiguration = "TorvoZo.Resources.CashDeskServices.Actions.At-Configuration";
		public const string FiscalPrinterConfiguration = "TorvoZo.Resources.CashDeskServices.Actions.FiscalPrinter-Configuration";
        public const string TicketTransaction = "TorvoZo.Resources.CashDeskServices.Actions.Ticket-Transaction";
        public const string TransactionConfiguration = "TorvoZo.Resources.CashDeskServices.Actions.Transaction-Configuration";
        /// <summary>
        /// The key segment is Select-DataCarrier-B2COpen, which is shorter than the field name and
        /// capitalises the C in DataCarrier; the value, not the name, is what is used.
        /// </summary>
        public const string SelectDatacarrierB2CCustomerOpen = "TorvoZo.Resources.CashDeskServices.Actions.Select-DataCarrier-B2COpen";
        public const string DeleteManual = "TorvoZo.Resources.CashDeskServices.Actions.Delete-Manual";
        public const string PaymentTerminalConfiguration = "TorvoZo.Resources.CashDeskServices.Actions.PaymentTerminal-Configuration";
        public const string CustomerDisplayConfiguration = "TorvoZo.Resources.CashDeskServices.Actions.CustomerDisplay-Configuration";
        public const string PayLater = "TorvoZo.Resources.CashDeskServices.Actions.PayLater";
        public const string Reload = "TorvoZo.Resources.CashDeskServices.Actions.Reload";
        public const string Refund = "TorvoZo.Resources.CashDeskServices.Actions.Refund";
    }

    /// <summary>
    /// Keys under the Objects. segment. Inside this namespace the simple name Object binds to this
    /// class instead of System.Object, although the keyword object still means System.Object.
    /// </summary>
    public static class Object
    {
        /// <summary>
        /// Same role as the prefix in Action, with the Objects. segment; the constants below repeat
        /// it in full.
        /// </summary>
        private const string KEY = "TorvoZo.Resources.CashDeskServices.Objects.";
        public const string AttributeFilter = "TorvoZo.Resources.CashDeskServices.Objects.Attribute-Filter";
        public const string B2BCustomerFilter = "TorvoZo.Resources.CashDeskServices.Objects.B2BCustomer-Filter";
        public const string B2CCustomerFilter = "TorvoZo.Resources.CashDeskServices.Objects.B2CCustomer-Filter";
        public const string ShiftFilter = "TorvoZo.Resources.CashDeskServices.Objects.Shift-Filter";
        public const string DateFilter = "TorvoZo.Resources.CashDeskServices.Objects.Date-Filter";
        public const string Cards = "TorvoZo.Resources.CashDeskServices.Objects.Cards";
        /// <summary>
        /// The field is spelled Cashdesk, but its key segment is CashDesk with a capital D.
        /// </summary>
        public const string Cashdesk = "TorvoZo.Resources.CashDeskServices.Objects.CashDesk";
        public const string CashDrawer = "TorvoZo.Resources.CashDeskServices.Objects.CashDrawer";
        public const string CashDrawerCash = "TorvoZo.Resources.CashDeskServices.Objects.CashDrawer-Cash";
        public const string ClientServer = "TorvoZo.Resources.CashDeskServices.Objects.ClientServer";
        public const string DataPresentation = "TorvoZo.Resources.CashDeskServices.Objects.DataPresentation";
        /// <summary>
        /// The field name DataTransfert ends in t, but the key segment is DataTransfer.
        /// </summary>
        public const string DataTransfert = "TorvoZo.Resources.CashDeskServices.Objects.DataTransfer";
        public const string Devices = "TorvoZo.Resources.CashDeskServices.Objects.Devices";
        public const string FreeProduct = "TorvoZo.Resources.CashDeskServices.Objects.FreeProduct";
        public const string InvoiceB2BCustomer = "TorvoZo.Resources.CashDeskServices.Objects.Invoice-B2BCustomer";
        public const string LayoutArea = "TorvoZo.Resources.CashDeskServices.Objects.Layout-Area";
        public const string LayoutDataCarrier = "TorvoZo.Resources.CashDeskServices.Objects.Layout-DataCarrier";
        public const string LetterLabel = "TorvoZo.Resources.CashDeskServices.Objects.LetterLabel";
        public const string Loyalty = "TorvoZo.Resources.CashDeskServices.Objects.Loyalty";
        public const string ObjectPadCashDesk = "TorvoZo.Resources.CashDeskServices.Objects.ObjectPad-CashDesk";
        public const string OrderCashDesk = "TorvoZo.Resources.CashDeskServices.Objects.Order-CashDesk";
        public const string OrderFilter = "TorvoZo.Resources.CashDeskServices.Objects.Order-Filter";
        public const string OrderLetterLabel = "TorvoZo.Resources.CashDeskServices.Objects.Order-LetterLabel";
        public const string OrderTicket = "TorvoZo.Resources.CashDeskServices.Objects.Order-Ticket";
        public const string PaymentFilter = "TorvoZo.Resources.CashDeskServices.Objects.Payment-Filter";
        public const string Rental = "TorvoZo.Resources.CashDeskServices.Objects.Rental";
        public const string ShiftDate = "TorvoZo.Resources.CashDeskServices.Objects.Shift-Date";
        public const string Stock = "TorvoZo.Resources.CashDeskServices.Objects.Stock";
        public const string TicketFilter = "TorvoZo.Resources.CashDeskServices.Objects.Ticket-Filter";
        public const string TicketingInventory = "TorvoZo.Resources.CashDeskServices.Objects.TicketingInventory";
        public const string Topic = "TorvoZo.Resources.CashDeskServices.Objects.Topic";
        public const string Trace = "TorvoZo.Resources.CashDeskServices.Objects.Trace";
        public const string TransactionFilter = "TorvoZo.Resources.CashDeskServices.Objects.Transaction-Filter";
        public const string UnitPrice = "TorvoZo.Resources.CashDeskServices.Objects.UnitPrice";
        public const string Voucher = "TorvoZo.Resources.CashDeskServices.Objects.Voucher";
        /// <summary>
        /// Despite the field name, this key ends in Ticket-B2CCustomer. Action.TicketConfiguration
        /// has the same field name but holds a different key under Actions., so code that uses both
        /// must qualify the class name.
        /// </summary>
        public const string TicketConfiguration = "TorvoZo.Resources.CashDeskServices.Objects.Ticket-B2CCustomer";
        public const string PaymentTerminal = "TorvoZo.Resources.CashDeskServices.Objects.PaymentTerminal";
        public const string CustomerDisplay = "TorvoZo.Resources.CashDeskServices.Objects.CustomerDisplay";
    }

    /// <summary>
    /// Keys under the Status. segment. Eight of the twelve form Success/Error pairs for CashDesk,
    /// Family, FreemotionReader and Stock; DisabledChecked, Waiting, OrderWarning and
    /// CashDeskConnected stand alone.
    /// </summary>
    public static class Status
    {
        /// <summary>
        /// This prefix uses the singular Status. segment, while the other two classes use the
        /// plural Actions. and Objects.
        /// </summary>
        private const string KEY = "TorvoZo.Resources.CashDeskServices.Status.";
        public const string CashDeskSuccess = "TorvoZo.Resources.CashDeskServices.Status.CashDesk-Success";
        public const string CashDeskError = "TorvoZo.Resources.CashDeskServices.Status.CashDesk-Error";
        public const string DisabledChecked = "TorvoZo.Resources.CashDeskServices.Status.DisabledChecked";
        public const string FamilySuccess = "TorvoZo.Resources.CashDeskServices.Status.Family-Success";
        public const string FamilyError = "TorvoZo.Resources.CashDeskServices.Status.Family-Error";
        public const string FreemotionReaderSuccess = "TorvoZo.Resources.CashDeskServices.Status.FreemotionReader-Success";
        public const string FreemotionReaderError = "TorvoZo.Resources.CashDeskServices.Status.FreemotionReader-Error";
        public const string StockSuccess = "TorvoZo.Resources.CashDeskServices.Status.Stock-Success";
        public const string StockError = "TorvoZo.Resources.CashDeskServices.Status.Stock-Error";
        public const string Waiting = "TorvoZo.Resources.CashDeskServices.Status.Waiting";
        public const string OrderWarning = "TorvoZo.Resources.CashDeskServices.Status.Order-Warning";
        /// <summary>
        /// Shares the CashDesk- stem with the pair above, but it is a separate key and not a third
        /// state of that pair.
        /// </summary>
        public const string CashDeskConnected = "TorvoZo.Resources.CashDeskServices.Status.CashDesk-Connected";
    }
}
